Imports System.IO
Imports System.Text
Imports System.Xml
Imports Renvaren.IO.Zip

Public Class plm_clsLiveUpdateProtocol
    ''' <summary>
    ''' Set by getProductLicense, mostly copied from license.lastCode; getLastCodeDescription maps
    ''' it to a symbolic name.
    ''' </summary>
    Public lastCode As Integer = 0

    ''' <summary>
    ''' Base address returned by getLiveUpdateServer; every request appends a path and query string
    ''' to it.
    ''' </summary>
    Const LIVEUPDATE_URL As String = ("http://www.liveupdate.example:31000") 'WRITE HERE THE DEFAULT LIVEUPDATE SERVER URL
    ''' <summary>
    ''' Product name sent to activateProduct during first-time registration in checkInstall.
    ''' </summary>
    Const DORVELOR_PRODUCT_NAME As String = "DorveLor_V1.0.zip"

    Public Const PRODUCT_NAME As String = "MoneyPalm"

    Const PROV_DSS_DH As Integer = 13
    ''' <summary>
    ''' Provider type used by both generateKeys and signData; both must use the same type and
    ''' container name to open the same key pair.
    ''' </summary>
    Const PROV_RSA_FULL As Integer = 1

    Dim debugLog As Boolean = False
    Dim logWriter As System.IO.StreamWriter
    ''' <summary>
    ''' generateKeys and signData both open this named, persisted key container, so signData signs
    ''' with the private half of the key pair whose public half generateKeys exported to public.xml.
    ''' </summary>
    Dim keyStoreContainerName As String = "PalmLiveUpdateKeyStore"
    Public license As New md_clsLicenza
    ''' <summary>
    ''' LUStatus and LULicense are filled by activateProduct or parseXmlCustomer; LUPNR and
    ''' LUProductLicense come from the license object or customer.xml and are sent as
    ''' customername/customercode in every server request.
    ''' </summary>
    Dim LUStatus As String
    Dim LULicense As String
    Dim LUPNR As String
    Dim LUProductLicense As String
    ''' <summary>
    ''' Both UI references are optional; they are set by setUIObjects, and
    ''' setStatusLabel/setProgressValue only log while they are Nothing.
    ''' </summary>
    Dim progressbar As ProgressBar = Nothing
    Dim statusLabel As Label = Nothing
    ''' <summary>
    ''' Customer code supplied through setNewPNRValue; checkInstall uses it only when customer.xml
    ''' is missing, and an empty value there yields result 2.
    ''' </summary>
    Dim newPNR As String = ""

    ''' <summary>
    ''' Grows through addError, with entries separated by CRLF; checkInstall and upgradeProduct
    ''' reset it at their start.
    ''' </summary>
    Public lastError As String = ""

    Public Sub setNewPNRValue(ByVal newPNRValue As String)
        newPNR = newPNRValue
    End Sub

    Private Function getLiveUpdateServer() As String
        'Modify to get the url of the live update server
        Return LIVEUPDATE_URL
    End Function

    ''' <summary>
    ''' Queries the getAvailableProducts endpoint and scans every element named product whose name
    ''' attribute equals whichProduct, keeping the one with the highest Val(version); for example
    ''' versions "1.2" and "1.10" give 1.2 and 1.1, so "1.2" wins. Returns "name|version|date|size",
    ''' or "name|||0" when nothing matches.
    ''' </summary>
    Public Function getProductLastVersion(ByVal whichProduct As String) As String
        outLog("Getting last version of: " & whichProduct)

        Dim lastVersionNumber As Double
        Dim lastVersion As String = ""
        Dim lastVersionString As String = ""
        Dim std As String
        ' The default "0" keeps the fourth field non-empty when no product matches.
        Dim lastSize As String = "0"
        lastVersionNumber = 0

        'Read last LiveUpdate client XML: this is replaced by php parser returning the available version
        Dim url As String = getLiveUpdateServer()
        url = url & "/LUClient?action=getAvailableProducts"

        Dim MyXmlTextReader As New XmlTextReader(url) 'XML document.
        MyXmlTextReader.WhitespaceHandling = WhitespaceHandling.None
        ' The reader fetches the URL itself; MoveToContent skips the declaration and any leading
        ' non-content nodes.
        MyXmlTextReader.MoveToContent()

        'Log errors.
        Dim intError As Integer
        Dim strError As String
        Dim strProduct As String
        Dim strVersion As String
        intError = Err.Number
        strError = Err.Description

        If intError = 0 Then
            ' Parse each of the nodes.
            While MyXmlTextReader.Read()
                std = MyXmlTextReader.Name
                Select Case std
                    Case "product"
                        strProduct = MyXmlTextReader.GetAttribute("name")
                        If strProduct = whichProduct Then
                            strVersion = MyXmlTextReader.GetAttribute("version")
                            ' Val reads the leading numeric part of the string, so the comparison
                            ' is numeric; only a strictly greater value replaces the current best,
                            ' so among equal versions the first one seen is kept.
                            If Val(strVersion) > lastVersionNumber Then
                                lastVersionNumber = Val(strVersion)
                                lastVersion = strVersion
                                lastVersionString = MyXmlTextReader.GetAttribute("date")
                                ' A missing attribute makes GetAttribute return Nothing, which
                                ' becomes an empty field in the joined string.
                                lastSize = MyXmlTextReader.GetAttribute("size")
                            End If
                        End If
                End Select
            End While

            MyXmlTextReader.Close()
        Else
            outLog("Errore: " & strError)
        End If

        ' upgradeProduct splits this on "|": index 1 is the version it compares and index 3 is the
        ' size it assigns to the progress bar.
        Dim outProductInfo As String = whichProduct & "|" & lastVersion & "|" & lastVersionString & "|" & lastSize
        outLog("Last version is: " & lastVersion)
        Return outProductInfo
    End Function

    ''' <summary>
    ''' Opens an appending log file beside the assembly only when debugLog is True; closeLog mirrors
    ''' that check.
    ''' </summary>
    Private Sub openLog()
        If debugLog = True Then
            Dim applPath As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
            logWriter = New System.IO.StreamWriter(applPath & "\plm_clsLiveUpdateProtocol_log.txt", True)
        End If
    End Sub

    Private Sub outLog(ByVal text As String)
        Dim vers As System.Version = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version
        ' Writes through MyLocalSettings.Logger rather than logWriter; Revision is printed before
        ' Build in the version prefix.
        MyLocalSettings.Logger.WriteLog("V " & vers.Major & "." & vers.Minor & "." & vers.Revision & "." & vers.Build & " - " & text)
    End Sub
    Private Sub closeLog()
        If debugLog = True Then
            logWriter.Close()
        End If
    End Sub

    ''' <summary>
    ''' Opens or creates the persisted RSA key pair in the named container and writes only its
    ''' public modulus and exponent as hex into public.xml beside the assembly; checkInstall uploads
    ''' that file next. Exceptions propagate, otherwise it returns True.
    ''' </summary>
    Public Function generateKeys() As Boolean
        Dim applPath As String
        Dim cspParams As New System.Security.Cryptography.CspParameters

        'Setup file format
        cspParams.KeyContainerName = keyStoreContainerName
        cspParams.ProviderType = PROV_RSA_FULL
        Dim rsaProvider As New System.Security.Cryptography.RSACryptoServiceProvider(cspParams)

        'save public key
        Dim dwKey As System.Security.Cryptography.RSAParameters = rsaProvider.ExportParameters(False)
        Dim publicKeyXML As String = ""
        publicKeyXML = publicKeyXML & "<RSAKeyValue>" & vbCrLf
        publicKeyXML = publicKeyXML & byteArrayToXml("modulus", dwKey.Modulus) & vbCrLf
        publicKeyXML = publicKeyXML & byteArrayToXml("exponent", dwKey.Exponent) & vbCrLf
        publicKeyXML = publicKeyXML & "</RSAKeyValue>"

        applPath = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
        Dim pubwriter As New System.IO.StreamWriter(applPath & "\public.xml")
        pubwriter.Write(publicKeyXML)
        pubwriter.Close()

        Return True
    End Function
    ''' <summary>
    ''' Turns each byte into two uppercase hex digits; Right("00" &amp; Hex(b), 2) pads them, so 10
    ''' gives Hex "A", then "00A", then "0A". An empty tag returns the bare hex string, which is how
    ''' signData uses it.
    ''' </summary>
    Private Function byteArrayToXml(ByVal tag As String, ByVal bytes() As Byte) As String
        'Convert a byteArray in a stringXML
        Dim valueInString As String = ""
        'Copy every byte to a string in hex format
        Dim idbyte As Integer
        For idbyte = 0 To UBound(bytes)
            valueInString = valueInString & Right("00" & Hex(bytes(idbyte)), 2)
        Next idbyte

        If tag <> "" Then
            valueInString = "<" & tag & ">" & valueInString & "</" & tag & ">"
        End If

        Return valueInString
    End Function

    ''' <summary>
    ''' ASCII-encodes the text, signs it with SHA-1 using the private key in the container, and
    ''' returns the signature as hex; getProduct sends it as the sign parameter. The key must be the
    ''' one generateKeys exported and uploaded, or the signature will not match that public key.
    ''' </summary>
    Public Function signData(ByVal data As String) As String
        'Read the private key of PNR as hexstring
        Dim cspParams As New System.Security.Cryptography.CspParameters

        'Setup file format
        cspParams.KeyContainerName = keyStoreContainerName
        cspParams.ProviderType = PROV_RSA_FULL
        Dim rsaProvider As New System.Security.Cryptography.RSACryptoServiceProvider(cspParams)


        Dim bytesToEncrypt() As Byte
        Dim encrytedBytes() As Byte
        Dim Encoder As New System.Text.ASCIIEncoding()
        bytesToEncrypt = Encoder.GetBytes(data)
        encrytedBytes = rsaProvider.SignData(bytesToEncrypt, New System.Security.Cryptography.SHA1CryptoServiceProvider())

        Return byteArrayToXml("", encrytedBytes)

    End Function

    ''' <summary>
    ''' Loads the local license, fetches one from the server if it is missing, then validates it;
    ''' when the status is pending and a renewal PNR exists, it fetches and validates once more with
    ''' the internet check forced. It returns True only when no error text remains, and otherwise
    ''' appends that text to lastError.
    ''' </summary>
    Public Function getProductLicense(ByVal PNR As String, ByVal productName As String, Optional ByVal internetCheck As Boolean = True) As Boolean
        lastCode = 0
        Dim esito As Boolean = False
        Dim outError As String
        outError = ""
        ' init must run before licenseExists is read, so the check reflects the current local
        ' state.
        license.init()
        outLog("getProductLicense(): verifico se manca la licenza...")

        If license.licenseExists = False Then
            lastCode = 1
            outLog("getProductLicense(): manca la licenza, la richiedo al LicenseServer...")
            ' The server result codes map to error messages; a return value outside 0–4 leaves
            ' outError empty and goes on to validation.
            Select Case license.getLicenseFromServer(PNR, productName)
                Case 0 'unknow error
                    outError = "Si e' verificato un errore sconosciuto nella richiesta della licenza dal server!"
                Case 1 'license ok
                    lastCode = 2
                Case 2 'license request error
                    outError = "Errore ! Il server non ha fornito una licenza!"
                Case 3 'connection error
                    outError = "Si e' verificato un errore di connessione con il server!"
                Case 4 'problem in decoding response
                    outError = "Si e' verificato un errore di decodifica della licenza!"
            End Select
        Else
            outLog("getProductLicense(): Il file di licenza c'e' !")
        End If
        If outError = "" Then
            lastCode = 1
            ' isLicenseValid returns error text, and an empty string means the license is valid.
            outError = license.isLicenseValid(internetCheck)

            lastCode = license.lastCode
            If license.status = 5 Then '5=license not yet confirmed...
                ' The retry sends the same PNR argument; renewPNR only decides whether the retry
                ' happens.
                If license.renewPNR <> "" Then
                    Select Case license.getLicenseFromServer(PNR, productName)
                        Case 0  'unknow error
                            outError = "Si e' verificato un errore sconosciuto nella richiesta della licenza dal server!"
                        Case 1    'license ok
                            outError = license.isLicenseValid(True)
                            lastCode = license.lastCode
                        Case 2  'license request error
                            outError = "Errore ! Il server non ha fornito una licenza!"
                        Case 3 'connection error
                            outError = "Si e' verificato un errore di connessione con il server!"
                        Case 4 'problem in decoding response
                            outError = "Si e' verificato un errore di decodifica della licenza!"
                    End Select
                End If
            End If
        End If
        If outError <> "" Then
            addError(outError)
        Else
            esito = True
        End If

        Return esito
    End Function
    ''' <summary>
    ''' Appends rather than replaces, so several failures in one run all remain in lastError.
    ''' </summary>
    Private Sub addError(ByVal text As String)
        If lastError <> "" Then lastError = lastError & vbCrLf
        lastError = lastError & text
        outLog(text)
    End Sub

    ''' <summary>
    ''' With no customer.xml and a non-empty newPNR, runs the registration chain license, keys,
    ''' activation, upload, customer file, where each step gates the next; with no newPNR it returns
    ''' 2. With customer.xml present it fetches a license if needed and loads the stored customer
    ''' values.
    ''' </summary>
    Public Function checkInstall() As Integer
        'Return 0 se il dispositivo non e' registrato
        'Return 1 se il dispositivo e' registrato
        'Return 2 se il dispositivo e' registrato, ma dev'essere aggiornato il codice PNR del cliente
        Dim applPath As String
        Dim esito As Integer = 0
        lastError = ""

        applPath = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)

        If File.Exists(applPath & "\customer.xml") = False Then
            'gestione mancata presenza del codice cliente
            If newPNR <> "" Then
                ' The code is upper-cased before it is sent to the license server.
                newPNR = UCase(newPNR)
                setStatusLabel("Controllo licenza d'uso in corso...")
                If getProductLicense(newPNR, PRODUCT_NAME) = True Then
                    ' LUPNR and LUProductLicense must be set before activateProduct and
                    ' uploadFile, which send them as customername and customercode.
                    LUPNR = license.PNR
                    LUProductLicense = license.licenseCode
                    setStatusLabel("Generazione chiavi digitali in corso...")
                    If generateKeys() = True Then
                        setStatusLabel("Attivazione Live Update in corso...")
                        If activateProduct(DORVELOR_PRODUCT_NAME) = True Then
                            ' activateProduct returning True only means the response was read; the
                            ' status and license values are checked separately.
                            If LUStatus = "OK" Then
                                If LULicense <> "" Then
                                    setStatusLabel("Upload chiave pubblica in corso...")
                                    If uploadFile(applPath & "\public.xml", "public.xml") = True Then
                                        setStatusLabel("Registrazione cliente in corso...")
                                        ' customer.xml is written only after every earlier step
                                        ' succeeds, so a partial registration leaves it absent and
                                        ' the next run starts registration again.
                                        writeCustomerXML()
                                        esito = 1
                                    Else
                                        addError("Errore di upload chiave pubblica!")
                                    End If
                                Else
                                    addError("Errore, codice licenza LiveUpdate non registrato, contattare BelteTro !")
                                End If
                            Else
                                addError("Errore (2) di registrazione prodotto DorveLor_V1.0.zip ! Status: " & LUStatus)
                            End If
                        Else
                            addError("Errore (1) di registrazione prodotto DorveLor_V1.0.zip !")
                        End If
                    Else
                        addError("Errore di generazione chiavi !")
                    End If
                Else
                End If
            Else
                esito = 2
            End If
        Else
            outLog("Il dispositivo e' registrato!")
            If license.licenseExists = False Then
                outLog("Sul dispositivo manca la licenza!")
                ' newPNR may be empty here, since this path does not check it.
                If getProductLicense(newPNR, PRODUCT_NAME) = True Then
                    outLog("Nuova licenza ottenuta: " & license.licenseCode)
                    LUPNR = license.PNR
                    LUProductLicense = license.licenseCode
                    setStatusLabel("Lettura dati cliente in corso...")
                    ' parseXmlCustomer then overwrites LUPNR and LUProductLicense with any name
                    ' and code attributes stored in customer.xml.
                    parseXmlCustomer()
                    esito = 1

                    outLog("name:" & LUPNR & ", code:" & LUProductLicense & ", license:" & LULicense)
                Else
                    esito = 0
                End If
            Else
                setStatusLabel("Lettura dati cliente in corso...")
                parseXmlCustomer()
                esito = 1
                outLog("name:" & LUPNR & ", code:" & LUProductLicense & ", license:" & LULicense)
            End If
        End If

        Return esito
    End Function

    ''' <summary>
    ''' Resets LUStatus to "ER" and LULicense to empty so no earlier values survive, sends the
    ''' activation request, then fills both from the response; it returns True once the response has
    ''' been read, whatever the status.
    ''' </summary>
    Private Function activateProduct(ByVal productName As String) As Boolean
        Dim esito As Boolean = False
        LUStatus = "ER"
        LULicense = ""
        Dim url As String = getLiveUpdateServer()
        url = url & "/LUServer?action=activateProduct"
        url = url & "&product=" & productName
        url = url & "&customername=" & LUPNR
        url = url & "&customercode=" & LUProductLicense

        Dim MyXmlTextReader As New XmlTextReader(url) 'XML document.
        MyXmlTextReader.WhitespaceHandling = WhitespaceHandling.None
        MyXmlTextReader.MoveToContent()

        'Log errors.
        Dim intError As Integer
        Dim strError As String
        intError = Err.Number
        strError = Err.Description

        If intError = 0 Then
            Dim nodeValue As String = ""

            ' Parse each of the nodes.
            While MyXmlTextReader.Read()
                ' The loop collects text between a start tag and its end tag. For
                ' <status>OK</status>, the start tag clears nodeValue, the text node appends "OK",
                ' and the end tag assigns it; a self-closing <status/> has no end tag, so the
                ' value is never assigned.
                If MyXmlTextReader.IsStartElement() Then
                    nodeValue = ""
                Else
                    ' Text nodes have an empty Name, while end tags carry the element name; end
                    ' tags other than status and license are ignored.
                    If MyXmlTextReader.Name = "" Then
                        nodeValue = nodeValue & MyXmlTextReader.Value
                    Else
                        Select Case MyXmlTextReader.Name
                            Case "status" : LUStatus = nodeValue
                            Case "license" : LULicense = nodeValue
                        End Select
                    End If
                End If
            End While

            MyXmlTextReader.Close()
            esito = True
        End If


        Return esito
    End Function

    ''' <summary>
    ''' Overwrites customer.xml with a single customer element whose attribute values are written
    ''' verbatim; parseXmlCustomer reads it back.
    ''' </summary>
    Private Sub writeCustomerXML()
        'scrive il file customer.xml
        Dim applPath As String
        applPath = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
        Dim customerWriter As New System.IO.StreamWriter(applPath & "\customer.xml")
        customerWriter.Write("<?xml version='1.0' encoding='UTF-8'?>")
        customerWriter.Write("<customer")
        customerWriter.Write(" name=" & Chr(34) & LUPNR & Chr(34))
        customerWriter.Write(" code=" & Chr(34) & LUProductLicense & Chr(34))
        customerWriter.Write(" license=" & Chr(34) & LULicense & Chr(34))
        customerWriter.Write("></customer>")
        customerWriter.Close()
    End Sub
    ''' <summary>
    ''' Splits the "name|version|date|size" string from getProductLastVersion and writes the first
    ''' three fields to version.xml, which getActualProductInfo reads; the input needs at least
    ''' three fields or indexing fails.
    ''' </summary>
    Private Sub writeVersionXML(ByVal productInfo As String)
        Dim applPath As String
        Dim customerWriter As System.IO.StreamWriter
        Dim infoParts() As String
        applPath = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
        infoParts = Split(productInfo, "|")

        customerWriter = New System.IO.StreamWriter(applPath & "\version.xml")
        customerWriter.Write("<?xml version='1.0' encoding='UTF-8'?>")
        customerWriter.Write("<product")
        customerWriter.Write(" name=" & Chr(34) & infoParts(0) & Chr(34))
        customerWriter.Write(" version=" & Chr(34) & infoParts(1) & Chr(34))
        customerWriter.Write(" date=" & Chr(34) & infoParts(2) & Chr(34))
        customerWriter.Write("></product>")
        customerWriter.Close()

    End Sub

    ''' <summary>
    ''' Builds the whole multipart/form-data body as one string (two text fields, then the file
    ''' part, then the closing delimiter) and POSTs it. The result becomes True once GetResponse
    ''' returns; network exceptions propagate to the caller.
    ''' </summary>
    Private Function uploadFile(ByVal filePath As String, ByVal fileName As String) As Boolean
        'La funzione riceve in input il pathFile e carica il file sul server
        'ritorna true se va tutto bene
        Dim esito As Boolean = False
        Dim url As String
        url = getLiveUpdateServer() & "/LUServer?action=uploadProduct"
        ' The boundary wraps the hex tick count, so 255 ticks gives "===ff===".
        Dim boundary As String = "===" & DateTime.Now.Ticks.ToString("x") & "==="
        Dim text As String = ""
        text = text & addFormField(boundary, "customername", LUPNR)
        text = text & addFormField(boundary, "customercode", LUProductLicense)
        text = text & addFormFile(boundary, "filename", fileName, filePath)
        text = text & addFormEnd(boundary)

        Dim request As Net.HttpWebRequest = Net.WebRequest.Create(url)
        ' Headers must be set before GetRequestStream, because they cannot change once the request
        ' stream is open.
        request.ContentLength = Len(text)
        request.ContentType = "multipart/form-data; boundary=" & boundary
        request.Method = "POST"
        request.KeepAlive = False
        request.Credentials = System.Net.CredentialCache.DefaultCredentials

        Dim requestStream As System.IO.Stream = request.GetRequestStream()
        Dim writer As New StreamWriter(requestStream)
        writer.Write(text)
        writer.Close()

        Dim response As Net.HttpWebResponse = request.GetResponse()

        esito = True

        Return esito
    End Function

    ''' <summary>
    ''' Each part is a delimiter line, headers, a blank line, then the value followed by CRLF, so
    ''' the next "--boundary" starts on its own line.
    ''' </summary>
    Private Function addFormField(ByVal boundary As String, ByVal name As String, ByVal value As String) As String
        ' creates a form field
        Dim text As String = ""
        text = text & "--" & boundary & vbCrLf
        text = text & "Content-Disposition: form-data; name=" & Chr(34) & name & Chr(34) & vbCrLf
        text = text & "Content-Type: text/plain; charset=UTF-8" & vbCrLf
        text = text & vbCrLf
        text = text & value & vbCrLf

        Return text
    End Function
    ''' <summary>
    ''' The closing delimiter has two trailing hyphens, which ends the multipart body.
    ''' </summary>
    Private Function addFormEnd(ByVal boundary As String) As String
        Dim text As String = ""

        text = text & vbCrLf
        text = text & "--" & boundary & "--" & vbCrLf

        Return text
    End Function
    ''' <summary>
    ''' Reads the whole file as text and inlines it into the part, so the file must be text content.
    ''' </summary>
    Private Function addFormFile(ByVal boundary As String, ByVal name As String, ByVal fileName As String, ByVal filePath As String) As String
        ' creates a form file field
        Dim text As String = ""
        Dim fileContent As String
        text = text & "--" & boundary & vbCrLf
        text = text & "Content-Disposition: form-data; name=" & Chr(34) & name & Chr(34) & "; filename=" & Chr(34) & fileName & Chr(34) & vbCrLf
        text = text & "Content-Type: text/plain; charset=UTF-8" & vbCrLf
        text = text & "Content-Transfer-Encoding: binary" & vbCrLf
        text = text & vbCrLf

        Dim sr As New StreamReader(filePath)
        fileContent = sr.ReadToEnd

        text = text & fileContent
        sr.Close()
        text = text & vbCrLf
        Return text
    End Function

    ''' <summary>
    ''' Positions the reader on the first customer element and copies its name, code and license
    ''' attributes; unknown attributes are ignored and missing ones leave the fields unchanged. The
    ''' return value stays False, and the callers shown discard it.
    ''' </summary>
    Private Function parseXmlCustomer() As Boolean
        Dim esito As Boolean = False
        Dim std As String
        Dim applPath As String
        applPath = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
        'Parse the customer.xml file
        Dim lastVersion As String = ""
        Dim MyXmlTextReader As New XmlTextReader(applPath & "\customer.xml") 'XML document.
        MyXmlTextReader.WhitespaceHandling = WhitespaceHandling.None
        MyXmlTextReader.ReadToFollowing("customer")
        If MyXmlTextReader.HasAttributes Then
            While MyXmlTextReader.MoveToNextAttribute()
                std = MyXmlTextReader.Name
                Select Case std
                    Case "name" : LUPNR = MyXmlTextReader.Value
                    Case "code" : LUProductLicense = MyXmlTextReader.Value
                    Case "license" : LULicense = MyXmlTextReader.Value
                End Select
            End While
        End If
        MyXmlTextReader.Close()

        Return esito
    End Function

    ''' <summary>
    ''' Requests the package with customer fields, the stored license and a signature over it,
    ''' downloads it beside the assembly, extracts it there with progress reporting, then deletes
    ''' the zip and info.xml. Any failed step records an error and sets the result to False.
    ''' </summary>
    Public Function getProduct(ByVal productName As String) As Boolean
        Dim applPath As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)

        Dim url As String = getLiveUpdateServer()
        url = url & "/LUServer?action=getProduct"
        url = url & "&product=" & productName
        url = url & "&customername=" & LUPNR
        url = url & "&customercode=" & LUProductLicense
        url = url & "&lic=" & LULicense
        url = url & "&sign=" & signData(LULicense)
        outLog("url:" & url)

        getProduct = downloadFile(url, applPath & "\" & productName)

        ' Errors no longer throw from here; each branch runs only while Err.Number is still 0, so
        ' a non-zero value at the next check comes from the steps in between.
        On Error Resume Next
        Dim myzip As New ZipArchive(applPath & "\" & productName, ZipArchiveMode.Open, FileShare.None)
        If Err.Number = 0 Then
            setStatusLabel("Estrazione pacchetto in corso...")
            ' Extraction progress reaches the progress bar through ProgressDelegate.
            myzip.Extract("\", applPath, AddressOf Me.ProgressDelegate)
            outLog("Pacchetto estratto!")
            If Err.Number = 0 Then
                outLog("Chiusura zip!")
                myzip.Close()
                outLog("Pulizia file temporanei!")
                File.Delete(applPath & "\" & productName)
                If Err.Number = 0 Then
                    File.Delete(applPath & "\info.xml")
                    If Err.Number = 0 Then
                    Else
                        addError(" Delete error " & Err.Description & " file: " & applPath & "\info.xml")
                        getProduct = False
                    End If
                Else
                    addError(" Delete error " & Err.Description & " file: " & applPath & "\" & productName)
                    getProduct = False
                End If
            Else
                addError(" Extract error " & Err.Description)
                getProduct = False
            End If
        Else
            addError(" Unzip Error " & Err.Description)
            getProduct = False
        End If
        ' Restores normal exception propagation before returning.
        On Error GoTo 0

        Return getProduct
    End Function
    ''' <summary>
    ''' Streams the response to the file in 10000-byte chunks and reports percent done when the
    ''' length is known; on any error it jumps to L0, which logs the error, closes the writer if it
    ''' was opened, and returns False.
    ''' </summary>
    Public Function downloadFile(ByVal Url As String, ByVal filePathName As String) As Boolean
        Dim downloadDone As Boolean = False
        Dim bwStreamWriter As System.IO.BinaryWriter
        downloadFile = False
        On Error GoTo L0
        Dim request As System.Net.HttpWebRequest = System.Net.WebRequest.Create(Url)
        request.KeepAlive = True
        request.Credentials = System.Net.CredentialCache.DefaultCredentials
        Dim response As System.Net.HttpWebResponse = request.GetResponse
        Dim strmRdr As System.IO.Stream = response.GetResponseStream()
        Dim brStreamReader As System.IO.BinaryReader = New BinaryReader(strmRdr)
        Dim totalLength As System.Int64 = response.ContentLength
        ' The array bound is the upper index, so this has 10001 elements, of which reads use
        ' 10000.
        Dim byteBuffer() As Byte = New Byte(10000) {}
        Dim bytesRead As Integer
        Dim percentDone As Long
        bwStreamWriter = New System.IO.BinaryWriter(File.Open(filePathName, FileMode.Create))
        ' Set right after the writer opens, so the handler knows whether there is a writer to
        ' close.
        downloadDone = True
        Dim totalBytesRead As Long = 0
        Do
            bytesRead = brStreamReader.Read(byteBuffer, 0, 10000)
            ' Read returns 0 at the end of the stream.
            If bytesRead <= 0 Then Exit Do
            totalBytesRead = totalBytesRead + bytesRead
            bwStreamWriter.Write(byteBuffer, 0, bytesRead)
            If totalLength > 0 Then
                ' For example, 25000 of 100000 bytes gives Round(25) = 25; the clamp keeps the
                ' value within the bar's 0–100 range.
                percentDone = System.Math.Round(totalBytesRead * 100 / totalLength)
                If percentDone > 100 Then percentDone = 100
                setProgressValue(percentDone)
            End If
        Loop
        brStreamReader.Close()
        response.Close()
        bwStreamWriter.Close()
        outLog("read " & totalBytesRead & " bytes")
        downloadFile = True
        On Error GoTo 0
        ' Returning here keeps normal flow from falling into the handler below.
        Return downloadFile
L0:
        addError("Download error: " & Err.Description)
        If downloadDone = True Then
            bwStreamWriter.Close()
        End If
        On Error GoTo 0
        Return downloadFile
    End Function

    ''' <summary>
    ''' Runs checkInstall first; only a registered device goes on to compare the installed version
    ''' with the server's and, when the server version is newer, downloads, records and activates
    ''' the update.
    ''' </summary>
    Public Function upgradeProduct(ByVal productName As String) As Integer
        'Return 0 se il dispositivo non e' registrato
        'Return 1 se l'aggiornamento va bene
        'Return 2 se il prodotto e' gia' aggiornato
        'Return 3 se il dispositivo e' gia' registrato, ma dev'essere aggiornato il codice PNR del cliente
        Dim esito As Integer = 0
        lastError = ""

        Dim actVersion As Double = 0
        Dim lastVersion As Double = 0

        Select Case checkInstall()

            Case 0 : 'il client non possiede il prodotto live update

            Case 1 : '=il client possiede il prodotto live update
                outLog("OK installazione DorveLor!")
                setStatusLabel("Lettura versione attuale in corso...")
                Dim actProductInfo As String = getActualProductInfo()
                outLog("actProductInfo: " & actProductInfo)
                Dim actParts() As String
                actParts = Split(actProductInfo, "|")
                ' getActualProductInfo always yields three fields, and its default version "0.0"
                ' gives 0, so any positive server version triggers a download.
                If UBound(actParts) >= 2 Then actVersion = Val(actParts(1))
                outLog("act version=" & actVersion)
                setStatusLabel("Controllo se esiste una nuova versione...")
                Dim lastProductInfo As String = getProductLastVersion(productName)
                outLog("info: " & lastProductInfo)
                Dim lastParts() As String
                lastParts = Split(lastProductInfo, "|")
                Dim productToDownload As String
                ' getProductLastVersion always yields four fields; when no product matched, the
                ' empty version gives 0, which is not greater than an installed 0.
                If UBound(lastParts) >= 3 Then
                    lastVersion = Val(lastParts(1))
                    outLog("Prodotto: " & lastParts(0) & ", versione: " & lastParts(1))
                    If lastVersion > actVersion Then
                        ' For name "X" and version "1.3" the file name is "X_V1.3.zip".
                        productToDownload = lastParts(0) & "_V" & lastParts(1) & ".zip"
                        outLog("prodotto da scaricare: " & productToDownload)
                        ' progressbar must already be set through setUIObjects; setProgressValue
                        ' resets Maximum to 100 at each update.
                        progressbar.Maximum = CInt(CLng(lastParts(3)))
                        setStatusLabel("Download aggiornamento in corso...")
                        If getProduct(productToDownload) = True Then
                            setStatusLabel("Registrazione aggiornamento in corso...")
                            ' version.xml is written before activation, so it already names the
                            ' new version if activateProduct then fails.
                            writeVersionXML(lastProductInfo)
                            If activateProduct(productToDownload) = True Then
                                esito = 1
                                outLog("getproduct OK!")
                                setStatusLabel("Aggiornamento terminato!")
                            Else
                                addError("activateProduct() error!")
                            End If
                        Else
                            addError("getProduct() download error!")
                        End If
                    Else
                        outLog("Il prodotto e' gia' aggiornato !")
                        esito = 2
                    End If
                End If
            Case 2 : '=il client possiede il prodotto live update, ma il prodotto non e' registrato
                setStatusLabel("E' necessario registrarsi...")
                esito = 3
            Case Else
        End Select

        Return esito
    End Function
    ''' <summary>
    ''' Matches the extraction callback signature; only the percent is used.
    ''' </summary>
    Public Sub ProgressDelegate(ByVal sender As Object, ByVal name As String, ByVal percent As Integer)
        setProgressValue(percent)
    End Sub

    ''' <summary>
    ''' Reads name, version and date from version.xml and joins them with "|"; without the file it
    ''' returns "|0.0|".
    ''' </summary>
    Public Function getActualProductInfo() As String
        Dim applPath As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
        Dim productName As String = ""
        Dim productVersion As String = "0.0"
        Dim productDate As String = ""

        If File.Exists(applPath & "\version.xml") Then
            Dim std As String
            Dim MyXmlTextReader As New XmlTextReader(applPath & "\version.xml") 'XML document.
            MyXmlTextReader.WhitespaceHandling = WhitespaceHandling.None
            MyXmlTextReader.ReadToFollowing("product")
            If MyXmlTextReader.HasAttributes Then
                While MyXmlTextReader.MoveToNextAttribute()
                    std = MyXmlTextReader.Name
                    Select Case std
                        Case "name" : productName = MyXmlTextReader.Value
                        Case "version" : productVersion = MyXmlTextReader.Value
                        Case "date" : productDate = MyXmlTextReader.Value
                    End Select
                End While
            End If
            MyXmlTextReader.Close()
        End If

        Return productName & "|" & productVersion & "|" & productDate
    End Function

    ''' <summary>
    ''' Both arguments are dereferenced at once, so they must not be Nothing; the bar is reset to
    ''' the range 0–100.
    ''' </summary>
    Public Sub setUIObjects(ByRef label As Label, ByRef progress As ProgressBar)
        statusLabel = label
        progressbar = progress
        statusLabel.Text = "Verifica aggiornamenti in corso..."
        statusLabel.Update()
        progressbar.Minimum = 0
        progressbar.Maximum = 100
        progressbar.Value = 0
        progressbar.Update()
    End Sub

    Private Sub setStatusLabel(ByVal text As String)
        If statusLabel IsNot Nothing Then
            statusLabel.Text = text
            statusLabel.Update()
        End If
        outLog(text)
    End Sub

    ''' <summary>
    ''' Forces the range 0–100 on every call, so the value passed must lie within it.
    ''' </summary>
    Private Sub setProgressValue(ByVal value As Long)
        If progressbar IsNot Nothing Then
            progressbar.Minimum = 0
            progressbar.Maximum = 100
            progressbar.Value = CInt(value)
            progressbar.Update()
        End If
        outLog("Progress: " & value)
    End Sub

    ''' <summary>
    ''' Resolves the device's own host name and returns False only when its first address is the
    ''' loopback address; an empty address list leaves "undefined", which returns True, and DNS
    ''' exceptions propagate.
    ''' </summary>
    Public Function isInternetAvailable() As Boolean
        Dim esito As Boolean = True
        'GET LOCAL HOST NAME
        Dim HostHentry As System.Net.IPHostEntry
        Dim HostName As String
        HostName = System.Net.Dns.GetHostName()

        'GET HOST ADDRESS
        HostHentry = System.Net.Dns.GetHostEntry(HostName)

        Dim HostHIP As String = "undefined"
        If HostHentry.AddressList.Length > 0 Then
            HostHIP = HostHentry.AddressList(0).ToString()
        End If

        'GET LOOPBACK IP ADDRESS
        Dim localhost As String = System.Net.IPAddress.Parse("127.0.0.1").ToString()

        If HostHIP = localhost Then
            esito = False
        End If

        Return esito
    End Function
    ''' <summary>
    ''' Values of lastCode outside 0–6 map to "n.d.".
    ''' </summary>
    Public Function getLastCodeDescription() As String
        Dim outcode As String = "n.d."
        Select Case lastCode
            Case 2 : outcode = "CHKCODE_LICENSE_OK"
            Case 0 : outcode = "CHKCODE_LICENSE_NONE"
            Case 1 : outcode = "CHKCODE_LICENSE_KO"
            Case 5 : outcode = "CHKCODE_LICENSE_PENDING"
            Case 3 : outcode = "CHKCODE_LICENSE_EXPIRED_OK"
            Case 4 : outcode = "CHKCODE_LICENSE_EXPIRED_KO"
            Case 6 : outcode = "CHKCODE_LICENSE_CORRUPTED"
        End Select

        Return outcode
    End Function
End Class
