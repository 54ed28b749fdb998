Imports Renvaren.IO.Zip
Imports System.Net
Imports System.IO
Imports System.Xml
Imports System.Security
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates
Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' Registers this device with the Live Update server, then keeps one product up to date from it.
''' upgradeProduct first calls checkInstall. On a first run, checkInstall obtains a product license,
''' creates an RSA key pair in a named key container, activates the Live Update package, uploads the
''' public key and writes customer.xml. On later runs it reloads the customer identity from that
''' file. upgradeProduct then compares the version in version.xml with the highest version the
''' server lists, downloads that zip with a signed request, extracts it next to the assembly,
''' rewrites version.xml and activates the new package. The fields LUPNR, LUProductLicense,
''' LULicense and LUStatus are filled by one step and read by later ones, so registration or
''' customer.xml loading must come before getProduct or uploadFile; progress and status go to the
''' controls passed to setUIObjects, and errors pile up in lastError.
''' </summary>
Public Class plm_clsLiveUpdateProtocol

    ''' <summary>
    ''' Base address of the server; every request URL is built by appending a path and query string
    ''' to what getLiveUpdateServer returns.
    ''' </summary>
    Const LIVEUPDATE_URL = "http://liveupdate.example:31000"
    ''' <summary>
    ''' Package activated during first registration; the error texts in checkInstall repeat this
    ''' name literally, so both must change together.
    ''' </summary>
    Const ALOLU_PRODUCT_NAME = "BriretecLU_V1.0.zip"

    ''' <summary>
    ''' Product name checkInstall passes to getProductLicense when requesting or renewing the
    ''' license.
    ''' </summary>
    Public Const PRODUCT_NAME = "MoneyPalm"

    Const PROV_DSS_DH = 13
    ''' <summary>
    ''' Full RSA provider type, used by both generateKeys and signData so that both open the same
    ''' kind of container.
    ''' </summary>
    Const PROV_RSA_FULL = 1

    ''' <summary>
    ''' While False, openLog creates no writer and closeLog does nothing.
    ''' </summary>
    Private debugLog As Boolean = False
    Private logWriter As StreamWriter

    ''' <summary>
    ''' Shared by generateKeys and signData; the RSA provider persists keys under this container
    ''' name, so the key pair made at registration is the one that later signs download requests.
    ''' </summary>
    Private keyStoreContainerName As String = "PalmLiveUpdateKeyStore"

    ''' <summary>
    ''' License helper whose init, licenseExists, PNR, licenseCode, status and renewPNR drive
    ''' getProductLicense and checkInstall.
    ''' </summary>
    Private license As New md_clsLicenza

    ''' <summary>
    ''' Status text taken from the status element in activateProduct; reset to "ER" at the start of
    ''' every activation and compared with "OK" in checkInstall.
    ''' </summary>
    Private LUStatus As String
    ''' <summary>
    ''' License returned by activateProduct or read from customer.xml; getProduct sends it in the
    ''' query string and also signs it.
    ''' </summary>
    Private LULicense As String

    ''' <summary>
    ''' Customer name sent to the server, taken from license.PNR at registration or from the name
    ''' attribute of customer.xml.
    ''' </summary>
    Private LUPNR As String
    ''' <summary>
    ''' Customer code sent alongside LUPNR, taken from license.licenseCode or from the code
    ''' attribute of customer.xml.
    ''' </summary>
    Private LUProductLicense As String

    Private progressbar As ProgressBar = Nothing
    Private statusLabel As Label = Nothing

    ''' <summary>
    ''' PNR supplied by the host; when customer.xml is missing and this is empty, checkInstall
    ''' returns 2 instead of registering.
    ''' </summary>
    Private newPNR As String = ""
    ''' <summary>
    ''' Messages appended by addError, separated by CR LF; checkInstall and upgradeProduct clear it
    ''' at the start.
    ''' </summary>
    Public lastError As String = ""

    Public Sub setNewPNRValue(ByVal newPNRValue As String)
        newPNR = newPNRValue
    End Sub

    ''' <summary>
    ''' Single place that supplies the base address to getProductLastVersion, activateProduct,
    ''' uploadFile and getProduct.
    ''' </summary>
    Private Function getLiveUpdateServer() As String
        getLiveUpdateServer = LIVEUPDATE_URL
    End Function


    ' ----------------------------------------------------------------------------
    ' Name: getProductLastVersion
    ' Date: venerdì 19 marzo 2010
    ' ----------------------------------------------------------------------------
    ' Description: 
    ' ----------------------------------------------------------------------------
    '
    ' ----------------------------------------------------------------------------
    Public Function getProductLastVersion(ByVal whichProduct As String) As String
        outLog("Getting last version of: " + whichProduct)

        Dim errorNum As Integer
        Dim errorDesc As String
        Dim returnString As String
        Dim version As String = ""
        Dim date_ As String = ""
        Dim versionCurrent As String
        Dim product As String
        Dim size As String = "0"

        Dim versionLast As Double = 0

        ' Asks the server for its product list; the XmlTextReader downloads the URL itself as it
        ' reads.
        Dim urlString As String = getLiveUpdateServer()
        urlString = urlString + "/LUClient?action=getAvailableProducts"

        Dim reader As XmlTextReader = New XmlTextReader(urlString)
        reader.WhitespaceHandling = WhitespaceHandling.None
        reader.MoveToContent()

        errorNum = Err.Number
        errorDesc = Err.Description

        If errorNum = 0 Then
            ' Every element named product is checked; only entries whose name attribute equals
            ' whichProduct are compared, and the one with the highest numeric version wins.
            Do While (reader.Read())

                Select Case reader.Name

                    Case "product"
                        product = reader.GetAttribute("name")

                        If product = whichProduct Then
                            versionCurrent = reader.GetAttribute("version")

                            ' Val reads the leading number, so "1.2" gives 1.2 and "1.10" gives
                            ' 1.1, and "1.2" is kept. The comparison is strict, so of two equal
                            ' versions the first one listed keeps its date and size. Since
                            ' versionLast starts at 0, an entry whose version parses to 0 is never
                            ' chosen.
                            If Val(versionCurrent) > versionLast Then
                                versionLast = Val(versionCurrent)

                                version = versionCurrent
                                date_ = reader.GetAttribute("date")
                                size = reader.GetAttribute("size")
                            End If
                        End If
                End Select
            Loop

            reader.Close()
        Else
            outLog("Errore: " + errorDesc)
        End If

        ' Always yields four pipe-separated fields. With no match it is for example "X|||0", so
        ' upgradeProduct reads an empty version as 0 and reports nothing to update.
        returnString = whichProduct + "|" + version + "|" + date_ + "|" + size

        outLog("Last version is: " + version)

        getProductLastVersion = returnString

    End Function

    ''' <summary>
    ''' When debugLog is set, opens an append-mode log next to the executing assembly; closeLog
    ''' closes that same writer.
    ''' </summary>
    Private Sub openLog()
        Dim localdir As String

        If debugLog Then
            localdir = Path.GetDirectoryName(Assembly.GetExecutingAssembly.Location)
            logWriter = New StreamWriter(localdir & "\plm_clsLiveUpdateProtocol_log.txt", True)
        End If

    End Sub

    Private Sub outLog(ByVal text As String)
        Dim version As Version
        version = Assembly.GetExecutingAssembly().GetName().Version
    End Sub

    Private Sub closeLog()
        If debugLog Then
            logWriter.Close()
        End If
    End Sub


    ' ----------------------------------------------------------------------------
    ' Name: generateKeys
    ' Date: giovedì 18 marzo 2010
    ' ----------------------------------------------------------------------------
    ' Description: generate RSA keys
    ' ----------------------------------------------------------------------------
    '
    ' ----------------------------------------------------------------------------
    Public Function generateKeys() As Boolean
        Dim RSA As RSACryptoServiceProvider
        Dim cspParams As New CspParameters
        Dim param As RSAParameters
        Dim xmlKey As String
        Dim fStream As StreamWriter
        Dim fileName As String
        Dim localdir As String

        cspParams.KeyContainerName = keyStoreContainerName
        cspParams.ProviderType = PROV_RSA_FULL

        ' Constructing the provider on the named container creates a persisted key pair on first
        ' use and reopens it afterwards, so repeated calls export the same public key.
        RSA = New RSACryptoServiceProvider(cspParams)

        ' False exports only the public part, modulus and exponent, so no private material reaches
        ' the file.
        param = RSA.ExportParameters(False)

        xmlKey = ""
        ' The key is written as hex text, two digits per byte, inside modulus and exponent
        ' elements on CR LF separated lines, not as base64.
        xmlKey = xmlKey & "<RSAKeyValue>" & Chr(13) + Chr(10)
        xmlKey = xmlKey & byteArrayToXml("modulus", param.Modulus) & Chr(13) + Chr(10)
        xmlKey = xmlKey & byteArrayToXml("exponent", param.Exponent) & Chr(13) + Chr(10)
        xmlKey = xmlKey & "</RSAKeyValue>"

        localdir = Path.GetDirectoryName(Assembly.GetExecutingAssembly.Location)

        ' Overwrites public.xml in the assembly directory; checkInstall uploads this same path
        ' right after this method returns.
        fileName = localdir + "\public.xml"


        fStream = New StreamWriter(fileName)
        fStream.Write(xmlKey)
        fStream.Close()

        ' Once the file is written the result is True; any failure surfaces as an exception rather
        ' than False.
        generateKeys = True

    End Function

    ' ----------------------------------------------------------------------------
    ' Name: byteArrayToXml
    ' Date: giovedì 18 marzo 2010
    ' ----------------------------------------------------------------------------
    ' Description: convert a byte array to XML
    ' ----------------------------------------------------------------------------
    '
    ' ----------------------------------------------------------------------------
    Private Function byteArrayToXml(ByVal tag As String, ByVal bytes() As Byte) As String
        ' Each byte becomes two uppercase hex digits: Hex(10) gives "A", which is padded to "0A".
        ' For example {1, 255} gives "01FF", wrapped in tag elements unless tag is empty, which is
        ' how signData gets bare hex. An empty array has UBound -1, so the loop does not run.
        Dim xmlString As String
        Dim i As Integer

        xmlString = ""
        For i = 0 To UBound(bytes)
            xmlString = xmlString & Right("00" & Hex(bytes(i)), 2)
        Next

        If tag <> "" Then
            xmlString = "<" & tag & ">" & xmlString & "</" & tag & ">"
        End If

        byteArrayToXml = xmlString

    End Function

    ' ----------------------------------------------------------------------------
    ' Name: signData
    ' Date: giovedì 18 marzo 2010
    ' ----------------------------------------------------------------------------
    ' Description: 
    ' ----------------------------------------------------------------------------
    '
    ' ----------------------------------------------------------------------------
    Public Function signData(ByVal data As String) As String
        ' Signs with the private key held in the shared container. If generateKeys never ran on
        ' this machine, opening the container creates a new key whose public half was never
        ' uploaded.
        Dim RSA As RSACryptoServiceProvider
        Dim cspParams As New CspParameters

        cspParams.KeyContainerName = keyStoreContainerName
        cspParams.ProviderType = PROV_RSA_FULL

        RSA = New RSACryptoServiceProvider(cspParams)

        ' ASCII encoding turns any non-ASCII character into '?' before hashing.
        Dim byteConverter As New System.Text.ASCIIEncoding()
        Dim dataBytes As Byte() = byteConverter.GetBytes(data)

        ' Hashes the bytes with SHA-1 and signs them with the container key; the hex result has
        ' two characters per signature byte, so its length is twice the key size in bytes.
        Dim signature As Byte() = RSA.SignData(dataBytes, New SHA1CryptoServiceProvider())
        signData = byteArrayToXml("", signature)

    End Function

    ' ----------------------------------------------------------------------------
    ' Name: getProductLicense
    ' Date: giovedì 18 marzo 2010
    ' ----------------------------------------------------------------------------
    ' Description: 
    ' ----------------------------------------------------------------------------
    '
    ' ----------------------------------------------------------------------------
    Public Function getProductLicense(ByVal PNR As String, ByVal productName As String, Optional ByVal internetCheck As Boolean = True) As Boolean
        Dim ret As Boolean
        Dim error_ As String

        ret = False
        error_ = ""

        ' init must run before licenseExists and the other license members are read.
        license.init()

        outLog("getProductLicense(): verifico se manca la licenza...")

        If Not license.licenseExists Then

            outLog("getProductLicense(): manca la licenza, la richiedo al LicenseServer...")

            ' Codes 0, 2, 3 and 4 set a message. Code 1, and any value not listed, leaves error_
            ' empty, so the flow continues to validation.
            Select Case license.getLicenseFromServer(PNR, productName)
                Case 0 '"Errore sconosciuto"
                    error_ = "Si e' verificato un errore sconosciuto nella richiesta della licenza dal server!"
                Case 1 '"Licenza ricevuta correttamente"
                    ' nop
                Case 2 '"Il server licenze non ha fornito una licenzia"
                    error_ = "Errore ! Il server non ha fornito una licenza!"
                Case 3 '"Errore di connessione"
                    error_ = "Si e' verificato un errore di connessione con il server!"
                Case 4 '"Errore di decodifica della licenza sul palmare"
                    error_ = "Si e' verificato un errore di decodifica della licenza!"
            End Select
        Else
            outLog("getProductLicense(): Il file di licenza c'e' !")
        End If

        If error_ = "" Then

            ' isLicenseValid returns an error text, empty meaning valid; internetCheck is passed
            ' straight through.
            error_ = license.isLicenseValid(internetCheck)

            ' A status of 5 together with a non-empty renewPNR triggers a second request with the
            ' same PNR argument. When that request returns 1, the license is revalidated with the
            ' internet check forced on.
            If license.status = 5 Then
                If license.renewPNR <> "" Then
                    Select Case license.getLicenseFromServer(PNR, productName)
                        Case 0 '"Errore sconosciuto"
                            error_ = "Si e' verificato un errore sconosciuto nella richiesta della licenza dal server!"
                        Case 1 '"Licenza ricevuta correttamente"
                            error_ = license.isLicenseValid(True)
                        Case 2 '"Il server licenze non ha fornito una licenzia"
                            error_ = "Errore ! Il server non ha fornito una licenza!"
                        Case 3 '"Errore di connessione"
                            error_ = "Si e' verificato un errore di connessione con il server!"
                        Case 4 '"Errore di decodifica della licenza sul palmare"
                            error_ = "Si e' verificato un errore di decodifica della licenza!"
                    End Select
                End If
            End If

        End If

        ' Any non-empty message is appended to lastError and the method returns False; only an
        ' empty error_ gives True.
        If error_ <> "" Then
            addError(error_)
        Else
            ret = True
        End If

        getProductLicense = ret
    End Function

    ''' <summary>
    ''' Appends with a CR LF separator only between entries: "A" followed by "B" becomes "A", CR LF,
    ''' "B".
    ''' </summary>
    Private Sub addError(ByVal text As String)
        If lastError <> "" Then
            lastError = lastError + Chr(13) + Chr(10)
        End If

        lastError = lastError + text
        outLog(text)
    End Sub

    ' ----------------------------------------------------------------------------
    ' Name: checkInstall
    ' Date: giovedì 18 marzo 2010
    ' ----------------------------------------------------------------------------
    ' Description: 
    ' ----------------------------------------------------------------------------
    ' return:
    '       0   ->  errore
    '       1   ->  ok installazione
    '       2   ->  occorre la registrazione
    ' ----------------------------------------------------------------------------
    Public Function checkInstall() As Integer
        Dim ret As Integer
        Dim localdir As String

        ret = 0
        ' Clearing here makes lastError describe only this check, even when checkInstall is called
        ' on its own.
        lastError = ""

        localdir = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location)

        'controllo se e' presente il file customer.xml
        If Not File.Exists(localdir & "\customer.xml") Then

            If newPNR <> "" Then

                newPNR = UCase(newPNR)

                'controllo la licenza del prodotto
                setStatusLabel("Controllo licenza d'uso in corso...")

                ' A successful license call fills license.PNR and license.licenseCode. These must
                ' be copied into LUPNR and LUProductLicense before activateProduct and uploadFile,
                ' which send them.
                If getProductLicense(newPNR, PRODUCT_NAME) Then
                    LUPNR = license.PNR
                    LUProductLicense = license.licenseCode

                    setStatusLabel("Generazione chiavi digitali in corso...")

                    If generateKeys() Then

                        setStatusLabel("Attivazione Live Update in corso...")

                        ' activateProduct returning True only means the response was read;
                        ' registration also needs the status "OK" and a non-empty LULicense, each
                        ' failing with its own message.
                        If activateProduct(ALOLU_PRODUCT_NAME) Then
                            If LUStatus = "OK" Then
                                If LULicense <> "" Then
                                    setStatusLabel("Upload chiave pubblica in corso...")
                                    ' invio la chiave pubblica
                                    If uploadFile(localdir & "\public.xml", "public.xml") Then
                                        setStatusLabel("Registrazione cliente in corso...")
                                        ' posso scrivere customer.xml
                                        writeCustomerXML()
                                        ' installazione OK
                                        ret = 1
                                    Else
                                        addError("Errore di upload chiave pubblica!")
                                    End If
                                Else
                                    addError("Errore, codice licenza LiveUpdate non registrato, contattare BrireTecSoftware !")
                                End If
                            Else
                                addError("Errore (2) di registrazione prodotto BriretecLU_V1.0.zip ! Status: " & LUStatus)
                            End If
                        Else
                            addError("Errore (1) di registrazione prodotto BriretecLU_V1.0.zip !")
                        End If

                    Else
                        addError("Errore di generazione chiavi !")
                    End If

                Else
                    'Il PNR  impostato non ha piu'  una licenza valida    
                End If

            Else
                ' manca il parametro newPNR: necessita la gestione del dialo delle PNR 
                ret = 2
            End If

        Else
            ' il customer.xml c'e' !

            ' controllo se ha la licenza del prodotto 
            outLog("Il dispositivo e' registrato!")

            ' In the registered branch a missing license is requested again with newPNR as it
            ' stands, without the uppercasing done in the first-run branch.
            If Not license.licenseExists Then
                outLog("Sul dispositivo manca la licenza!")

                ' non ho la licenza del prodotto
                If getProductLicense(newPNR, PRODUCT_NAME) Then
                    outLog("Nuova licenza ottenuta: " & license.licenseCode)

                    LUPNR = license.PNR
                    LUProductLicense = license.licenseCode

                    setStatusLabel("Lettura dati cliente in corso...")
                    ' parseXmlCustomer overwrites LUPNR, LUProductLicense and LULicense with any
                    ' matching attributes in customer.xml, so the file's values win over those
                    ' just taken from the license.
                    parseXmlCustomer()
                    ' l'installazione e'  OK !
                    ret = 1

                    outLog("name:" & LUPNR & ", code:" & LUProductLicense & ", license:" & LULicense)

                Else
                    ' On failure, getProductLicense has already put the reason in lastError.
                    ret = 0
                End If

            Else
                setStatusLabel("Lettura dati cliente in corso...")
                parseXmlCustomer()
                ' l'installazione e'  OK !
                ret = 1

                outLog("name:" & LUPNR & ", code:" & LUProductLicense & ", license:" & LULicense)

            End If
        End If

        checkInstall = ret
    End Function

    ' ----------------------------------------------------------------------------
    ' Name: activateProduct
    ' Date: venerdì 19 marzo 2010
    ' ----------------------------------------------------------------------------
    ' Description: 
    ' ----------------------------------------------------------------------------
    '
    ' ----------------------------------------------------------------------------
    Private Function activateProduct(ByVal productName As String) As Boolean
        Dim ret As Boolean
        Dim errorNum As Integer
        Dim errorDesc As String

        ' setto i default per le mie variabili globali statuse license
        ' da qui le rivado solo con quelle ricevute dal server
        LUStatus = "ER"
        LULicense = ""

        ret = False

        Dim urlString As String = getLiveUpdateServer()
        urlString = urlString + "/LUServer?action=activateProduct"
        urlString = urlString + "&product=" + productName
        urlString = urlString + "&customername=" + LUPNR
        urlString = urlString + "&customercode=" + LUProductLicense

        Dim reader As XmlTextReader = New XmlTextReader(urlString)
        reader.WhitespaceHandling = WhitespaceHandling.None
        reader.MoveToContent()

        errorNum = Err.Number
        errorDesc = Err.Description

        If errorNum = 0 Then

            Dim value As String = ""
            Dim name As String

            ' A start element empties the text buffer, text nodes (empty Name) append to it, and a
            ' closing status or license element stores it. So status OK followed by license abc
            ' sets LUStatus "OK" and LULicense "abc". An empty element such as an empty license
            ' tag has no closing node, so it leaves the default in place.
            Do While (reader.Read())

                If reader.IsStartElement() Then
                    ' Reset content string when a new element is found
                    value = ""
                Else
                    name = reader.Name
                    If name = "" Then
                        ' Get the value of the element
                        value = value & reader.Value
                    Else
                        Select Case name
                            Case "status"
                                LUStatus = value

                            Case "license"
                                LULicense = value
                        End Select
                    End If
                End If

            Loop

            reader.Close()

            ' True means the response was parsed without an exception; callers must still check
            ' LUStatus and LULicense.
            ret = True
        End If

        activateProduct = ret
    End Function

    ' ----------------------------------------------------------------------------
    ' Name: writeCustomerXML
    ' Date: giovedì 18 marzo 2010
    ' ----------------------------------------------------------------------------
    ' Description: 
    ' ----------------------------------------------------------------------------
    '
    ' ----------------------------------------------------------------------------
    Private Sub writeCustomerXML()
        ' Overwrites customer.xml with one customer element whose name, code and license
        ' attributes parseXmlCustomer reads back by name.
        Dim fStream As StreamWriter
        Dim fileName As String
        Dim localdir As String

        localdir = Path.GetDirectoryName(Assembly.GetExecutingAssembly.Location)

        fileName = localdir & "\customer.xml"

        fStream = New StreamWriter(fileName)

        fStream.Write("<?xml version='1.0' encoding='UTF-8'?>")
        fStream.Write("<customer")
        fStream.Write(" name=" & Chr(34) & LUPNR & Chr(34) & "")
        fStream.Write(" code=" & Chr(34) & LUProductLicense & Chr(34) & "")
        fStream.Write(" license=" & Chr(34) & LULicense & Chr(34))
        fStream.Write("></customer>")

        fStream.Close()

    End Sub

    ' ----------------------------------------------------------------------------
    ' Name: writeVersionXML
    ' Date: venerdì 19 marzo 2010
    ' ----------------------------------------------------------------------------
    ' Description: 
    ' ----------------------------------------------------------------------------
    '
    ' ----------------------------------------------------------------------------
    Private Sub writeVersionXML(ByVal productInfo As String)
        ' Expects the "name|version|date|size" string from getProductLastVersion; writes the first
        ' three fields and drops the size. At least three fields must be present or the indexing
        ' fails. getActualProductInfo reads this file back.
        Dim fStream As StreamWriter
        Dim fileName As String
        Dim localdir As String

        Dim values() As String

        localdir = Path.GetDirectoryName(Assembly.GetExecutingAssembly.Location)

        fileName = localdir & "\version.xml"

        values = Split(productInfo, "|")

        fStream = New StreamWriter(fileName)

        fStream.Write("<?xml version='1.0' encoding='UTF-8'?>")
        fStream.Write("<product")
        fStream.Write(" name=" & Chr(34) & values(0) & Chr(34) & "")
        fStream.Write(" version=" & Chr(34) & values(1) & Chr(34) & "")
        fStream.Write(" date=" & Chr(34) & values(2) & Chr(34))
        fStream.Write("></product>")

        fStream.Close()

    End Sub

    ' ----------------------------------------------------------------------------
    ' Name: uploadFile
    ' Date: giovedì 18 marzo 2010
    ' ----------------------------------------------------------------------------
    ' Description: 
    ' ----------------------------------------------------------------------------
    '
    ' ----------------------------------------------------------------------------
    Private Function uploadFile(ByVal filePath As String, ByVal fileName As String) As Boolean
        ' Builds the whole multipart body as one string and sends it with POST to the upload
        ' action.
        Dim ret As Boolean
        Dim boundary As String
        Dim urlString As String
        Dim nPost As String

        Dim webRequest As HttpWebRequest
        Dim requestStream As Stream

        ret = False

        urlString = getLiveUpdateServer() + "/LUServer?action=uploadProduct"
        ' Boundary made from the current tick count in lowercase hex between "===" markers; a tick
        ' value of 255 would give "===ff===".
        boundary = "===" & DateTime.Now.Ticks.ToString("x") & "==="
        nPost = ""

        ' Parts go in this order: customername, customercode, then the file under the field name
        ' "filename", then the closing boundary.
        nPost = nPost & addFormField(boundary, "customername", LUPNR)
        nPost = nPost & addFormField(boundary, "customercode", LUProductLicense)
        nPost = nPost & addFormFile(boundary, "filename", fileName, filePath)
        nPost = nPost & addFormEnd(boundary)

        webRequest = HttpWebRequest.Create(urlString)
        webRequest.ContentLength = Len(nPost)
        webRequest.ContentType = "multipart/form-data; boundary=" + boundary
        webRequest.Method = "POST"
        webRequest.KeepAlive = False
        webRequest.Credentials = CredentialCache.DefaultCredentials

        ' The body must be written and the writer closed before GetResponse, which sends the
        ' request and waits for the reply.
        requestStream = webRequest.GetRequestStream()

        Dim writer As New StreamWriter(requestStream)
        writer.Write(nPost)
        writer.Close()

        ' GetResponse throws a WebException for an HTTP error status, so reaching the next line
        ' means the server answered with success; the response body is not read.
        webRequest.GetResponse()

        ret = True

        uploadFile = ret
    End Function

    ''' <summary>
    ''' Produces "--boundary", a Content-Disposition line with the field name, a text/plain UTF-8
    ''' Content-Type line, a blank line and the value, each ending with CR LF.
    ''' </summary>
    Private Function addFormField(ByVal boundary As String, ByVal name As String, ByVal value As String) As String
        Dim ret As String
        ret = ""
        ret = ret & "--" & boundary & Chr(13) & Chr(10)
        ret = ret & "Content-Disposition: form-data; name=" & Chr(34) & name & Chr(34) & Chr(13) & Chr(10)
        ret = ret & "Content-Type: text/plain; charset=UTF-8" & Chr(13) & Chr(10)
        ret = ret & Chr(13) & Chr(10)
        ret = ret & value & Chr(13) & Chr(10)

        addFormField = ret
    End Function

    ''' <summary>
    ''' Adds a CR LF and then the closing "--boundary--" line; each part built by the other helpers
    ''' already ends with CR LF.
    ''' </summary>
    Private Function addFormEnd(ByVal boundary As String) As String
        Dim ret As String
        ret = ""
        ret = ret & Chr(13) & Chr(10)
        ret = ret & "--" & boundary & "--" & Chr(13) & Chr(10)

        addFormEnd = ret
    End Function

    ''' <summary>
    ''' Reads the whole file as text with StreamReader and puts it inline after the part headers,
    ''' followed by a CR LF.
    ''' </summary>
    Private Function addFormFile(ByVal boundary As String, ByVal name As String, ByVal fileName As String, ByVal filePath As String) As String
        Dim ret As String
        Dim readStream As StreamReader
        Dim fileContent As String

        ret = ""
        ret = ret & "--" & boundary & Chr(13) & Chr(10)
        ret = ret & "Content-Disposition: form-data; name=" & Chr(34) & name & Chr(34) & "; filename=" & Chr(34) & fileName & Chr(34) & Chr(13) & Chr(10)
        ret = ret & "Content-Type: text/plain; charset=UTF-8" & Chr(13) & Chr(10)
        ret = ret & "Content-Transfer-Encoding: binary" & Chr(13) & Chr(10)
        ret = ret & Chr(13) & Chr(10)

        readStream = New StreamReader(filePath)
        fileContent = readStream.ReadToEnd()
        ret = ret & fileContent
        readStream.Close()

        ret = ret & Chr(13) & Chr(10)

        addFormFile = ret
    End Function

    ' ----------------------------------------------------------------------------
    ' Name: parseXmlCustomer
    ' Date: giovedì 18 marzo 2010
    ' ----------------------------------------------------------------------------
    ' Description: 
    ' ----------------------------------------------------------------------------
    '
    ' ----------------------------------------------------------------------------
    Private Function parseXmlCustomer() As Boolean
        ' ReadToFollowing moves to the first customer element. Its attributes are then walked one
        ' by one: name, code and license are stored, others are ignored, and missing ones leave
        ' the fields as they were.
        Dim ret As Boolean
        Dim localDir As String

        ret = False

        localDir = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location)

        Dim customer As String = ""

        Dim reader As XmlTextReader = New XmlTextReader(localDir & "\customer.xml")
        reader.WhitespaceHandling = WhitespaceHandling.None

        reader.ReadToFollowing("customer")

        If reader.HasAttributes Then

            Do While reader.MoveToNextAttribute()

                If reader.Name = "name" Then
                    LUPNR = reader.Value
                ElseIf reader.Name = "code" Then
                    LUProductLicense = reader.Value
                ElseIf reader.Name = "license" Then
                    LULicense = reader.Value
                End If

            Loop

        End If

        reader.Close()

        parseXmlCustomer = ret
    End Function

    ' ----------------------------------------------------------------------------
    ' Name: getProduct
    ' Date: giovedì 18 marzo 2010
    ' ----------------------------------------------------------------------------
    ' Description: 
    ' ----------------------------------------------------------------------------
    '
    ' ----------------------------------------------------------------------------
    Public Function getProduct(ByVal productName As String) As Boolean
        Dim localdir As String
        localdir = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location)

        Dim ret As Boolean
        Dim errorNum As Integer
        Dim errorDesc As String
        Dim urlString As String

        ret = False
        ' creo la URL per il download del file
        urlString = getLiveUpdateServer()
        urlString = urlString + "/LUServer?action=getProduct"
        urlString = urlString + "&product=" + productName
        urlString = urlString + "&customername=" + LUPNR
        urlString = urlString + "&customercode=" + LUProductLicense
        urlString = urlString + "&lic=" + LULicense
        urlString = urlString + "&sign=" + signData(LULicense)

        outLog("url:" + urlString)

        '
        ' eseguo il download del file
        '
        ret = downloadFile(urlString, localdir + "\" + productName)

        '
        ' de-zippiamo
        '
        On Error Resume Next

        Dim zip As New ZipArchive(localdir & "\" & productName, ZipArchiveMode.Open, FileShare.None)

        errorNum = Err.Number
        errorDesc = Err.Description

        If errorNum = 0 Then
            setStatusLabel("Estrazione pacchetto in corso...")
            ' Extracts into the assembly directory and passes ProgressDelegate as the progress
            ' callback, so progress goes to the shared bar.
            zip.Extract("\", localdir, AddressOf ProgressDelegate)

            outLog("Pacchetto estratto!")
            errorNum = Err.Number
            errorDesc = Err.Description

            If errorNum = 0 Then
                outLog("Chiusura zip!")
                ' The archive was opened with FileShare.None, so it is closed before its file is
                ' deleted.
                zip.Close()
                outLog("Pulizia file temporanei!")
                File.Delete(localdir & "\" & productName)

                errorNum = Err.Number
                errorDesc = Err.Description

                If errorNum = 0 Then
                    ' Also removes info.xml from the assembly directory; File.Delete raises no
                    ' error when the file is absent.
                    File.Delete(localdir & "\info.xml")

                    errorNum = Err.Number
                    errorDesc = Err.Description

                    If errorNum = 0 Then

                    Else
                        addError(" Delete error " + errorDesc + " file: " + localdir + "\info.xml")
                        ret = False
                    End If
                Else
                    addError(" Delete error " + errorDesc + " file: " + localdir + "\" + productName)
                    ret = False
                End If

            Else
                addError(" Extract error " + errorDesc)
                ret = False
            End If
        Else
            addError(" Unzip Error " + errorDesc)
            ret = False
        End If

        ' Restores normal exception behaviour before returning.
        On Error GoTo 0

        getProduct = ret
    End Function

    ' ----------------------------------------------------------------------------
    ' Name: downloadFile
    ' Date: giovedì 18 marzo 2010
    ' ----------------------------------------------------------------------------
    ' Description: 
    ' ----------------------------------------------------------------------------
    '
    ' ----------------------------------------------------------------------------
    Public Function downloadFile(ByVal Url As String, ByVal filePathName As String) As Boolean
        Dim Buf() As Byte
        Dim X As Integer
        Dim length As Long
        Dim stream As Stream
        Dim bw As BinaryWriter
        Dim percent As Long
        Dim breader As BinaryReader
        Dim request As HttpWebRequest
        Dim response As HttpWebResponse
        Dim readTotLen As Long

        Dim cRaise As Boolean = False

        downloadFile = False

        ' Any exception jumps to ErrorHandling, which logs the error to lastError and leaves the
        ' result False.
        On Error GoTo ErrorHandling

        request = WebRequest.Create(Url)
        request.KeepAlive = True
        request.Credentials = CredentialCache.DefaultCredentials

        response = request.GetResponse

        stream = response.GetResponseStream()

        breader = New BinaryReader(stream)

        length = response.ContentLength

        ' ReDim with upper bound 10000 allocates 10001 bytes; each read asks for at most 10000.
        ReDim Buf(10000)

        ' FileMode.Create truncates any existing file of the same name, so a failed earlier
        ' download leaves no stale tail.
        bw = New BinaryWriter(File.Open(filePathName, FileMode.Create))

        ' Set only after bw exists, so the handler closes the writer only when it was opened.
        cRaise = True
        readTotLen = 0

        Do

            X = breader.Read(Buf, 0, 10000)

            If X <= 0 Then
                Exit Do
            End If

            readTotLen += X

            bw.Write(Buf, 0, X)

            ' ContentLength is -1 when the server does not send a length; in that case no progress
            ' is reported. With 25000 of 100000 bytes read, percent is 25; the result is capped at
            ' 100.
            If length > 0 Then

                percent = CLng(readTotLen * 100 / length)

                If percent > 100 Then
                    percent = 100
                End If

                setProgressValue(percent)

            End If

        Loop

        ' Runs only after a read returns 0 or less, which marks the end of the stream.
        breader.Close()
        response.Close()
        bw.Close()

        outLog("read " + CStr(readTotLen) + " bytes")
        downloadFile = True

        On Error GoTo 0

        Exit Function

ErrorHandling:
        addError("Download error: " & Err.Description)
        If cRaise Then
            bw.Close()
        End If
        On Error GoTo 0
        Exit Function
    End Function

    ' ----------------------------------------------------------------------------
    ' Name: upgradeProduct
    ' Date: venerdì 19 marzo 2010
    ' ----------------------------------------------------------------------------
    ' Description: ritorna 0 se ha problemi, 1 se ha scaricato la nuova versione, 2 se
    ' non ho niente da aggiornare, 3 se e' necessario effettuare la registrazione del
    ' dispositivo
    ' ----------------------------------------------------------------------------
    '
    ' ----------------------------------------------------------------------------
    Public Function upgradeProduct(ByVal productName As String) As Integer
        Dim ret As Integer
        Dim actProductInfo As String
        Dim productInfo As String
        Dim infos() As String
        Dim actVer, newVer As Double
        Dim versionValue() As String

        ret = 0
        lastError = ""

        '
        ' imposto "versione appena registrata" alla versione 0
        '
        actVer = 0
        newVer = 0

        ' Maps the checkInstall result 0 to 0 (error), 1 to the update path, and 2 to 3
        ' (registration needed).
        Select Case checkInstall()
            Case 0 'errore

            Case 1
                outLog("OK installazione BriretecLU!")

                '
                ' mi carico la versione
                '
                setStatusLabel("Lettura versione attuale in corso...")
                actProductInfo = getActualProductInfo()
                outLog("actProductInfo: " & actProductInfo)

                ' getActualProductInfo gives three fields, so UBound is 2. Without version.xml the
                ' version is "0.0", actVer is 0, and any server version above 0 triggers a
                ' download.
                infos = Split(actProductInfo, "|")

                If UBound(infos) >= 2 Then
                    actVer = Val(infos(1))
                End If

                outLog("act version=" & actVer)

                setStatusLabel("Controllo se esiste una nuova versione...")
                productInfo = getProductLastVersion(productName)
                outLog("info: " & productInfo)

                '
                ' installo la versione piu' recente
                '
                versionValue = Split(productInfo, "|")
                ' getProductLastVersion always returns four fields unless the product name itself
                ' contains a pipe.
                If UBound(versionValue) >= 3 Then
                    newVer = Val(versionValue(1))

                    outLog("Prodotto: " & versionValue(0) & ", versione: " & versionValue(1))

                    '
                    ' versionValue(3) contiene la dimensione del file come stima della progress bar
                    '

                    If newVer > actVer Then
                        Dim productNameWithVersion As String = versionValue(0) & "_V" & versionValue(1) & ".zip"

                        outLog("prodotto da scaricare: " & productNameWithVersion)

                        ' progressbar is used here without a Nothing check, so setUIObjects must
                        ' be called first. The first setProgressValue call resets Maximum to 100,
                        ' so the bar ends up showing percentages.
                        progressbar.Maximum = CLng(versionValue(3))
                        setStatusLabel("Download aggiornamento in corso...")
                        If getProduct(productNameWithVersion) Then

                            setStatusLabel("Registrazione aggiornamento in corso...")

                            '
                            ' salvo versioine prodotto appena scaricata
                            '
                            writeVersionXML(productInfo)

                            If activateProduct(productNameWithVersion) Then
                                ret = 1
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
                        ret = 2

                    End If
                End If

            Case 2
                setStatusLabel("E' necessario registrarsi...")
                ret = 3
        End Select


        upgradeProduct = ret
    End Function

    ''' <summary>
    ''' Matches the callback shape used by the zip extraction: sender, entry name and percent. Only
    ''' the percent is forwarded to the bar.
    ''' </summary>
    Public Sub ProgressDelegate(ByVal sender As Object, ByVal name As String, ByVal percent As Integer)
        setProgressValue(percent)
    End Sub

    ' ----------------------------------------------------------------------------
    ' Name: getActualProductInfo
    ' Date: venerdì 19 marzo 2010
    ' ----------------------------------------------------------------------------
    ' Description: restituisce nome, versione, data del prodotto attualmente
    ' scaricato
    ' ----------------------------------------------------------------------------
    '
    ' ----------------------------------------------------------------------------
    Public Function getActualProductInfo() As String
        ' Returns "name|version|date" from version.xml, or "|0.0|" when the file is absent, so
        ' upgradeProduct always gets a parsable version.
        Dim ret As String
        Dim localdir As String

        Dim name As String = ""
        Dim version As String = "0.0"
        Dim date_ As String = ""

        localdir = Path.GetDirectoryName(Assembly.GetExecutingAssembly.Location)

        If File.Exists(localdir & "\version.xml") Then

            Dim reader As XmlTextReader = New XmlTextReader(localdir & "\version.xml")
            reader.WhitespaceHandling = WhitespaceHandling.None

            ' cerco il tag product
            reader.ReadToFollowing("product")

            If reader.HasAttributes Then

                Do While reader.MoveToNextAttribute()

                    If reader.Name = "name" Then
                        name = reader.Value
                    ElseIf reader.Name = "version" Then
                        version = reader.Value
                    ElseIf reader.Name = "date" Then
                        date_ = reader.Value
                    End If

                Loop

            End If

            reader.Close()
        End If

        ret = name + "|" + version + "|" + date_

        getActualProductInfo = ret

    End Function

    ''' <summary>
    ''' Keeps both controls for later status and progress updates, shows the starting message, and
    ''' sets the bar to 0 on a 0 to 100 range.
    ''' </summary>
    Public Sub setUIObjects(ByRef label As Label, ByRef progress As ProgressBar)
        ' visualizza prima relativa label 
        statusLabel = label
        progressbar = progress

        statusLabel.Text = "Verifica aggiornamenti in corso..."
        statusLabel.Update()

        progressbar.Minimum = 0
        progressbar.Maximum = 100
        progressbar.Value = 0
        progressbar.Update()

    End Sub

    ''' <summary>
    ''' Without a label the text only goes to outLog. Update repaints at once, so the message shows
    ''' before the caller's next blocking step.
    ''' </summary>
    Private Sub setStatusLabel(ByVal text As String)
        If statusLabel IsNot Nothing Then
            statusLabel.Text = text
            statusLabel.Update()
        End If
        outLog(text)
    End Sub

    ''' <summary>
    ''' The bar's range is forced back to 0 to 100, so value must lie in that range; downloadFile
    ''' caps its percent for this reason.
    ''' </summary>
    Private Sub setProgressValue(ByVal value As Long)
        If progressbar IsNot Nothing Then
            progressbar.Minimum = 0
            progressbar.Maximum = 100
            progressbar.Value = value
            progressbar.Update()
        End If
        outLog("Progress: " & value)
    End Sub


    Public Function isInternetAvailable() As Boolean
        Dim ret As Boolean
        Dim addr As IPHostEntry
        Dim hostName As String
        Dim myIPAddress As String

        Dim hostIPAddress As String

        ret = True

        hostName = Dns.GetHostName()
        addr = Dns.GetHostEntry(hostName)

        hostIPAddress = "undefined"

        If addr.AddressList.Length > 0 Then
            hostIPAddress = addr.AddressList(0).ToString()
        End If

        myIPAddress = IPAddress.Parse("127.0.0.1").ToString()

        If hostIPAddress = myIPAddress Then
            ret = False
        End If

        isInternetAvailable = ret

    End Function


End Class
