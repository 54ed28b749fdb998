Option Strict Off
Option Explicit On
Imports System.Xml
Imports System.Security.Cryptography
Imports System.Text
Imports System.IO

Public Class md_clsLicenza


    ''' <summary>
    ''' The CHKCODE values are the codes isLicenseValid leaves in lastCode next to its message
    ''' string. getExpireCode is the only place that chooses between the two EXPIRED codes.
    ''' </summary>
    Public Const CHKCODE_LICENSE_NONE As Integer = 0
    Public Const CHKCODE_LICENSE_KO As Integer = 1
    Public Const CHKCODE_LICENSE_OK As Integer = 2
    Public Const CHKCODE_LICENSE_EXPIRED_OK As Integer = 3
    Public Const CHKCODE_LICENSE_EXPIRED_KO As Integer = 4
    Public Const CHKCODE_LICENSE_PENDING As Integer = 5
    Public Const CHKCODE_LICENSE_CORRUPTED As Integer = 6
    ''' <summary>
    ''' Each isLicenseValid call first sets this to KO and then overwrites it on the path taken, so
    ''' it reflects only the most recent check.
    ''' </summary>
    Public lastCode As Integer = 0

    ''' <summary>
    ''' Grace days past toDate during which getExpireCode still reports EXPIRED_OK. With 15 and a
    ''' toDate 10 days past, the message offers 15 - 10 = 5 more days; at 20 days past the result is
    ''' EXPIRED_KO.
    ''' </summary>
    Public expireTolerance As Integer = 15

    Private logWriter As StreamWriter
    Private Const debugLog As Boolean = False
    Private Const LIVEUPDATE_URL As String = "http://www.licenseserver.example:31000"

    ''' <summary>
    ''' TYPE, TIMING and STATUS values are the integers stored as text in the license XML's type,
    ''' timing and status elements. parseXmlLicense assigns that text straight to the Integer
    ''' fields, relying on Option Strict Off to convert it, so non-numeric text raises an exception.
    ''' </summary>
    Public Const TYPE_NONE As Integer = 0
    Public Const TYPE_LICENSE_GROUP As Integer = 1
    Public Const TYPE_LICENSE_NORMAL As Integer = 2
    Public Const TYPE_LICENSE_EXTRA As Integer = 3

    Public Const TIMING_NONE As Integer = 0
    Public Const TIMING_TRIAL As Integer = 1
    Public Const TIMING_LIMITED As Integer = 2
    Public Const TIMING_UNLIMITED As Integer = 3

    Public Const STATUS_NONE As Integer = 0
    Public Const STATUS_TO_BE_ACTIVATED As Integer = 1
    Public Const STATUS_ACTIVATED As Integer = 2
    Public Const STATUS_DISABLED As Integer = 3
    Public Const STATUS_PENDING As Integer = 4
    Public Const STATUS_EXPIRED As Integer = 5

    ''' <summary>
    ''' CHK values are returned only by isValid, the offline check. isLicenseValid maps them onto
    ''' CHKCODE values when the server check is skipped or fails.
    ''' </summary>
    Public Const CHK_NONE As Integer = 0
    Public Const CHK_OK As Integer = 1
    Public Const CHK_INVALID As Integer = 2
    Public Const CHK_AUTH_PENDING As Integer = 3
    Public Const CHK_EXPIRED As Integer = 4

    'Campi della classe che andranno a creare l'oggetto Licenza

    Public [type] As Integer 'Type of license -> see Type constants
    ''' <summary>
    ''' These fields match the XML elements that parseXmlLicense reads and getXmlLicense writes.
    ''' renewPNR and md5 are not among those elements, so they are never saved to the license file.
    ''' </summary>
    Public licenseCode As String
    Public licenseMain As String
    Public numberOfLicenses As Integer
    Public token As String
    Public companyID As Integer
    Public company As String
    Public PNR As String
    Public product As String
    Public timing As Integer
    Public fromDate As String
    Public toDate As String
    Public status As Integer 'Status of license -> see Status constants
    Public lastVerifiedDate As String
    Public renewPNR As String = ""
    Public md5 As String

    'Inizializzazione dell'oggetto Licenza.
    Public Sub init()
        Me.type = TYPE_NONE
        Me.licenseCode = ""
        Me.licenseMain = ""
        Me.numberOfLicenses = 1
        Me.token = ""
        Me.companyID = 0
        Me.PNR = ""
        Me.product = ""
        Me.timing = TIMING_UNLIMITED
        Me.fromDate = ""
        Me.toDate = ""
        Me.status = STATUS_NONE
        Me.lastVerifiedDate = ""
        Me.md5 = ""
    End Sub

    ''' <summary>
    ''' Every read and write of the license XML uses this fixed path. It has no drive letter, so it
    ''' resolves against the root of the current drive.
    ''' </summary>
    Private Function getLicensePathFileName() As String
        Dim path As String = "\Windows"
        Return path & "\" & "mdDesktop.mda"
    End Function

    ''' <summary>
    ''' Tests only that the file is present; its content is checked later by parseXmlLicense.
    ''' </summary>
    Public Function licenseExists() As Boolean
        Return File.Exists(getLicensePathFileName())
    End Function

    ''' <summary>
    ''' Deletes the license XML and asks md_clsGarveDex to remove key.dat. codicelicenza.txt is left
    ''' in place, so the next getLicenseFromServer still sends the last license code as oldLicCode.
    ''' </summary>
    Public Sub removeLicense()
        File.Delete(getLicensePathFileName())

        Dim ac As New md_clsGarveDex()
        ac.removeCryptedFile("key.dat")

    End Sub

    ''' <summary>
    ''' Every LUServer request URL starts from this one constant address.
    ''' </summary>
    Private Function getLiveUpdateServer() As String
        Return LIVEUPDATE_URL
    End Function

    ''' <summary>
    ''' Builds the same request as getLicenseFromServer but without oldLicCode. The reply is only
    ''' saved to txtResponse.txt by downloadFile and is not parsed into the fields.
    ''' </summary>
    Private Function requestLicense(ByVal PNR As String, ByVal product As String) As Boolean
        Dim licRequested As Boolean = False
        init()
        Dim url As String = getLiveUpdateServer() & "/LUServer?action=requestNewLicense"
        url &= "&PNR=" & PNR
        url &= "&product=" & product
        licRequested = downloadFile(url)
        Return licRequested
    End Function

    ''' <summary>
    ''' Has no error handling, so web or file exceptions reach the caller. It returns True whenever
    ''' the request and the file write finish without throwing.
    ''' </summary>
    Private Function downloadFile(ByVal Url As String) As Boolean
        Dim success As Boolean = False

        Dim request As System.Net.WebRequest = _
                    System.Net.WebRequest.Create(Url)
        request.Credentials = System.Net.CredentialCache.DefaultCredentials
        Dim response As System.Net.WebResponse = request.GetResponse()
        Dim dataStream As System.IO.Stream = response.GetResponseStream()
        Dim reader As New System.IO.StreamReader(dataStream)
        Dim responseFromServer As String = reader.ReadToEnd()
        reader.Close()
        response.Close()


        Dim stringa As String
        stringa = responseFromServer
        Dim appPath As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
        Dim logWriter As New System.IO.StreamWriter(appPath & "\txtResponse.txt")
        logWriter.Write(stringa)
        logWriter.Close()
        success = True
        Return success

    End Function

    ''' <summary>
    ''' codicelicenza.txt, next to the assembly, keeps the licenseCode of the last successful
    ''' download so that readLicenseCode can send it with the next request.
    ''' </summary>
    Private Sub writeLicenseCode()

        Dim appPath As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
        Dim fn As String = appPath & "\codicelicenza.txt"
        Dim logWriter As New System.IO.StreamWriter(fn)
        logWriter.Write(licenseCode)
        logWriter.Close()

    End Sub

    ''' <summary>
    ''' Returns an empty string when the file is missing, which leaves the oldLicCode parameter
    ''' empty in the request URL.
    ''' </summary>
    Private Function readLicenseCode() As String
        readLicenseCode = ""

        Dim appPath As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
        Dim fn As String = appPath & "\codicelicenza.txt"
        If File.Exists(fn) Then
            Dim logReader As New System.IO.StreamReader(fn)
            readLicenseCode = logReader.ReadToEnd()
            logReader.Close()
        End If

        Return readLicenseCode

    End Function

    'Richiede dal server licenze la nuova licenza in formato XML tramite HTTP
    'restituisce 1 se ha successo,
    'restituisce 2 se il server non ha trovato licenze
    'restituisce 3 se si è verificato un errore nella connessione
    'restituisce 4 se si è verificato un errore di decodifica della licenza
    Public Function getLicenseFromServer(ByVal PNR As String, ByVal product As String) As Integer
        ' The 0 assigned below is only an initial value: every branch later sets 1 to 4. Errors
        ' raised inside the Read loop, the file write or parseXmlLicense are not trapped and
        ' propagate to the caller.
        Dim errNum As Integer
        Dim url As String
        Dim xmlLic As String = ""
        Dim newToken As String = ""
        Dim renewPNR As String = ""
        Dim xmlStartTagFound As Boolean = False

        getLicenseFromServer = 0

        init()

        url = getLiveUpdateServer() & "/LUServer?action=requestNewLicense"
        url &= "&PNR=" & PNR
        url &= "&product=" & product
        ' Parameters are concatenated into the URL as given.
        url &= "&oldLicCode=" & readLicenseCode()


        outLog("url: " & url)

        ' The error trap below covers only MoveToContent, the first read from the URL. A failure
        ' there sets errNum and leads to return code 3.
        Dim reader As New XmlTextReader(url)
        reader.WhitespaceHandling = WhitespaceHandling.None
        'provo a scaricare il file xml da url, se va male esco.
        On Error Resume Next

        reader.MoveToContent()
        errNum = Err.Number()
        On Error GoTo 0

        If errNum = 0 Then
            ' Any CDATA node's value becomes xmlLic, and the last one wins. An element named
            ' response marks the reply as recognized even without CDATA, which yields 2 instead of
            ' 3.
            Do While (reader.Read())
                Select Case reader.NodeType
                    Case XmlNodeType.CDATA
                        xmlStartTagFound = True
                        xmlLic = reader.Value
                End Select

                Select Case reader.Name
                    Case "response"
                        xmlStartTagFound = True
                End Select
            Loop
            reader.Close()

            If (xmlStartTagFound) Then
                'checks if an existing licence file has been returned
                If Not xmlLic = "" Then
                    ' The raw CDATA overwrites the license file before it is parsed, so a reply
                    ' that fails to parse (code 4) still replaces the previous license on disk.
                    Dim logWriter As New StreamWriter(getLicensePathFileName())
                    logWriter.Write(xmlLic)
                    logWriter.Close()
                    outLog("Ricevuta licenza: " & xmlLic)
                    'returns 1 if the new licence file has been parsed
                    If parseXmlLicense() Then
                        'here we update the encryption key for the licence
                        Dim ac As New md_clsGarveDex()
                        ' The new licenseCode is handed to md_clsGarveDex for key.dat.
                        ' isLicenseValid later compares decryptFileToString("key.dat") with
                        ' licenseCode, so this step keeps the two in agreement.
                        ac.cryptStringToFile(licenseCode, "key.dat")

                        writeLicenseCode()
                        getLicenseFromServer = 1
                        'returns 4 if the licence file could not be parsed
                    Else
                        getLicenseFromServer = 4
                    End If
                    '2 if server did not find licences
                Else
                    getLicenseFromServer = 2
                End If
                '2 if server did not send licences
            Else
                getLicenseFromServer = 2
            End If
            '3 connecting error
        Else
            getLicenseFromServer = 3
        End If
    End Function

    'Ricava una licenza da file in formato XML
    Public Function parseXmlLicense() As Boolean
        Dim licValid As Boolean = False
        Dim paramVal As String = ""
        Dim reader As New XmlTextReader(getLicensePathFileName())
        reader.WhitespaceHandling = WhitespaceHandling.None
        reader.MoveToContent()
        Do While (reader.Read())

            If (reader.IsStartElement()) Then
                paramVal = ""
            Else
                If reader.Name() = "" Then
                    paramVal &= reader.Value()
                Else
                    Select Case reader.Name()
                        Case "type"
                            Me.type = paramVal
                        Case "licenseCode"
                            Me.licenseCode = paramVal
                            ' Validity means only that a licenseCode end element was found, even
                            ' if its text is empty.
                            licValid = True
                        Case "licenseMain"
                            Me.licenseMain = paramVal
                        Case "PNR"
                            Me.PNR = paramVal
                        Case "numberOfLicenses"
                            Me.numberOfLicenses = paramVal
                        Case "token"
                            Me.token = paramVal
                        Case "companyID"
                            Me.companyID = paramVal
                        Case "company"
                            Me.company = paramVal
                        Case "product"
                            Me.product = paramVal
                        Case "timing"
                            Me.timing = paramVal
                        Case "fromDate"
                            Me.fromDate = paramVal
                        Case "toDate"
                            Me.toDate = paramVal
                        Case "status"
                            Me.status = paramVal
                        Case "lastVerifiedDate"
                            Me.lastVerifiedDate = paramVal
                    End Select
                End If
            End If
        Loop
        reader.Close()
        Return licValid
    End Function

    ''' <summary>
    ''' The ampersand is replaced first so that the entities added by the later replacements are not
    ''' escaped again. For example, a&lt;b&amp;c becomes a&amp;lt;b&amp;amp;c.
    ''' </summary>
    Private Function encodeEntry(ByVal entry As String) As String
        Dim newEntry As String = entry
        newEntry = newEntry.Replace("&", "&amp;")
        newEntry = newEntry.Replace("""", "&quot;")
        newEntry = newEntry.Replace("'", "&apos;")
        newEntry = newEntry.Replace("<", "&lt;")
        newEntry = newEntry.Replace(">", "&gt;")
        Return newEntry
    End Function

    Private Function getTag(ByVal tag As String, ByVal value As String) As String
        ' Integer arguments arrive here converted to strings by Option Strict Off.
        Return "<" & tag & ">" & encodeEntry(value) & "</" & tag & ">"
    End Function

    ''' <summary>
    ''' Produces the same element names that parseXmlLicense reads. checkLicenseFromServer hashes
    ''' this exact text, so changing the element order, the spacing or the declaration changes the
    ''' MD5 sent to the server.
    ''' </summary>
    Public Function getXmlLicense() As String
        Dim xml As String
        xml = "<?xml version='1.0' encoding='UTF-8'?>"
        xml &= "<license>"
        xml &= getTag("type", [type])
        xml &= getTag("licenseCode", licenseCode)
        xml &= getTag("licenseMain", licenseMain)
        xml &= getTag("PNR", PNR)
        xml &= getTag("numberOfLicenses", numberOfLicenses)
        xml &= getTag("token", token)
        xml &= getTag("companyID", companyID)
        xml &= getTag("company", company)
        xml &= getTag("product", product)
        xml &= getTag("timing", timing)
        xml &= getTag("fromDate", fromDate)
        xml &= getTag("toDate", toDate)
        xml &= getTag("status", status)
        xml &= getTag("lastVerifiedDate", lastVerifiedDate)
        xml &= "</license>"
        Return xml
    End Function

    Public Function getMd5Hash(ByVal input As String) As String
        ' A fixed comment string is appended before hashing, so the hash differs from the plain
        ' MD5 of the XML.
        input &= "<!-- (c) BelteTro s.r.l. 2013 -->"
        Dim md5Hasher As System.Security.Cryptography.MD5 = System.Security.Cryptography.MD5.Create()
        ' Encoding.Default uses the system ANSI code page, so non-ASCII field text can yield
        ' different bytes, and a different hash, on machines with different code pages.
        Dim data As Byte() = md5Hasher.ComputeHash(System.Text.Encoding.Default.GetBytes(input))

        Dim sBuilder As New System.Text.StringBuilder()

        Dim i As Integer
        For i = 0 To data.Length - 1
            ' Each byte becomes two lowercase hex digits ("x2" pads 10 to 0a), giving a
            ' 32-character result.
            sBuilder.Append(data(i).ToString("x2"))
        Next i

        Return sBuilder.ToString()
    End Function

    ''' <summary>
    ''' An empty return means the license is usable; any other return is a user message, with the
    ''' matching code left in lastCode. If parseXmlLicense fails, the function returns "Licenza non
    ''' caricata!" with KO and skips the other checks.
    ''' </summary>
    Public Function isLicenseValid(Optional ByVal internetCheck As Boolean = True) As String
        'Check license file
        isLicenseValid = "Licenza non caricata!"
        lastCode = CHKCODE_LICENSE_KO
        outLog("isLicenseValid():==================== INIZIO ====================")

        If parseXmlLicense() Then 'licenza valida se viene trovata la licenseCode e decodificato il file correttamente
            outLog("isLicenseValid(): status = " & status)
            ' A disabled license triggers a new download. Because getLicenseFromServer
            ' re-initializes and re-parses, the status tested below belongs to the new license on
            ' code 1. On codes 2 or 3 the status is STATUS_NONE. The attempt's message is only
            ' logged.
            If status = STATUS_DISABLED Then
                outLog("isLicenseValid(): licenza disattivata, provo a richiederne una nuova...")
                Select Case getLicenseFromServer(PNR, product)
                    Case 0
                        isLicenseValid = "Si e' verificato un errore sconosciuto nella richiesta della licenza dal server!"
                    Case 1
                        isLicenseValid = "OK ottenuta una nuova licenza al posto di quella disattivata !"
                    Case 2
                        isLicenseValid = "Errore ! Il server non ha fornito una licenza!"
                    Case 3
                        isLicenseValid = "Si e' verificato un errore di connessione con il server!"
                    Case 4
                        isLicenseValid = "Si e' verificato un errore di decodifica della licenza!"
                End Select
                outLog("isLicenseValid(): licenza disattivata, tentativo: " & isLicenseValid)
                isLicenseValid = "Licenza non caricata!"

            End If

            ' Statuses not listed here, such as STATUS_NONE after a failed download, skip both
            ' branches. The result stays "Licenza non caricata!" with KO, apart from the device
            ' key check below.
            Select Case Me.status
                Case STATUS_TO_BE_ACTIVATED, STATUS_ACTIVATED, STATUS_PENDING, STATUS_EXPIRED
                    outLog("isLicenseValid(): controllo con license server...")

                    Dim licOkLS As Boolean

                    licOkLS = False

                    ' With internetCheck False, licOkLS stays False and the local isValid check
                    ' decides.
                    If (internetCheck) Then
                        'Check to server license
                        licOkLS = checkLicenseFromServer()
                    End If

                    If licOkLS Then
                        outLog("isLicenseValid(): ricevuto token = " & Me.token)
                        ' The server token values PENDING, EXPIRED and INVALID are handled
                        ' specially; any other non-empty token counts as activated. On the EXPIRED
                        ' path, lastCode is set inside getExpireCode.
                        If Me.token = "PENDING" Then
                            lastCode = CHKCODE_LICENSE_PENDING
                            Me.status = STATUS_PENDING
                            isLicenseValid = "La licenza deve essere ancora autorizzata da BelteTro !" 'Licenza nello stato di attesa del codice di attivazione
                        ElseIf Me.token = "EXPIRED" Then
                            Me.status = STATUS_EXPIRED
                            isLicenseValid = getExpireCode()
                        ElseIf Me.token = "INVALID" Then
                            lastCode = CHKCODE_LICENSE_KO
                            Me.status = STATUS_DISABLED
                            isLicenseValid = "La licenza e' stata disattivata e non puo' piu' essere utilizzata !"
                        Else
                            lastCode = CHKCODE_LICENSE_OK
                            Me.status = STATUS_ACTIVATED
                            isLicenseValid = ""
                        End If

                        ' Saves the updated token, status and lastVerifiedDate. On INVALID the
                        ' file keeps its old content, so a later parse still shows the previous
                        ' status.
                        If (Me.status <> STATUS_DISABLED) Then
                            Dim logWriter As New StreamWriter(getLicensePathFileName())
                            logWriter.Write(getXmlLicense())
                            logWriter.Close()
                        End If
                    Else
                        outLog("isLicenseValid(): controllo locale...")
                        'Check local license
                        isLicenseValid = "Licenza non valida !"
                        ' isValid always returns one of these four values, so each branch below
                        ' sets both the message and lastCode, with getExpireCode doing so for the
                        ' expired case.
                        Select Case Me.isValid()
                            Case CHK_OK
                                lastCode = CHKCODE_LICENSE_OK
                                isLicenseValid = "" 'Licenza valida 
                            Case CHK_INVALID
                                lastCode = CHKCODE_LICENSE_KO
                                isLicenseValid = "Licenza non valida !"
                            Case CHK_AUTH_PENDING
                                lastCode = CHKCODE_LICENSE_PENDING
                                isLicenseValid = "La licenza deve essere ancora autorizzata da BelteTro !" 'Licenza nello stato di attesa del codice di attivazione
                            Case CHK_EXPIRED
                                isLicenseValid = getExpireCode()
                        End Select
                        outLog("isLicenseValid(): esito controllo locale: " & isLicenseValid)
                    End If
                Case STATUS_DISABLED
                    isLicenseValid = "La licenza e' stata disattivata e non puo' piu' essere utilizzata !"
                    lastCode = CHKCODE_LICENSE_KO
            End Select

            outLog("isLicenseValid(): controllo dispositivo...")

            'Check device key
            Dim ac As New md_clsGarveDex
            ' The device key check runs after every status branch and can override the earlier
            ' result. A mismatch with licenseCode always sets CORRUPTED, while an empty key
            ' overrides the result only when it was a success.
            Dim fResult As Object
            fResult = ac.decryptFileToString("key.dat")
            If fResult <> "" Then
                If fResult <> licenseCode Then
                    isLicenseValid = "La firma digitale della licenza non e' valida !"
                    lastCode = CHKCODE_LICENSE_CORRUPTED
                End If
            Else
                If isLicenseValid = "" Then
                    'questo e' il caso in cui la licenza e' tutto ok a parte il checksum sul file chiave..
                    isLicenseValid = "Impossibile verificare la firma digitale del dispositivo !"
                    lastCode = CHKCODE_LICENSE_CORRUPTED

                End If
            End If

        End If
        outLog("isLicenseValid(): esito  finale: " & isLicenseValid)
        outLog("isLicenseValid(): codice finale: " & lastCode)
        outLog("isLicenseValid():====================  FINE  ====================")

    End Function

    ''' <summary>
    ''' Sends the MD5 of the serialized license together with licenseCode, then reads the reply with
    ''' the same accumulate-then-assign pattern as parseXmlLicense. It returns True only when a
    ''' non-empty newToken arrives. Any exception is logged and gives False, which sends
    ''' isLicenseValid to the local check. renewPNR and the device time may already have been
    ''' changed by the time an error occurs.
    ''' </summary>
    Public Function checkLicenseFromServer() As Boolean
        Dim success As Boolean
        Dim errNum As Integer
        Dim errDesc As String

        Dim tempPar As String = ""
        Dim newToken As String
        Dim curDateTime As String = ""
        newToken = ""
        outLog("checkLicenseFromServer")
        success = False
        outLog("MD5 = " & getMd5Hash(getXmlLicense()))
        outLog("licenza = " & getXmlLicense())


        Dim url As String = getLiveUpdateServer() & "/LUServer?action=checkLicense"
        url &= "&MD5=" & getMd5Hash(getXmlLicense())
        url &= "&licCode=" & Me.licenseCode
        outLog("checkLicenseFromServer: url = " & url)

        Dim reader As New XmlTextReader(url)
        reader.WhitespaceHandling = WhitespaceHandling.None
        errDesc = ""

        Try
            reader.MoveToContent()
            While (reader.Read())

                outLog("name:" & reader.Name & ", value:" & reader.Value)
                If (reader.IsStartElement()) Then
                    tempPar = ""
                Else
                    If reader.Name() = "" Then
                        tempPar &= reader.Value()
                    Else
                        Select Case reader.Name()

                            Case "newToken"
                                newToken = tempPar
                            Case "renewPNR"
                                ' renewPNR is updated even when no newToken follows.
                                renewPNR = tempPar

                                'decode and set the Date and Time
                            Case "curDateTime" 'set the current server date/time
                                outLog("Setting Date/Time: " & tempPar)
                                ' The server's curDateTime text is passed unchanged to
                                ' SetDeviceTime.
                                Dim ddt As New JalraRia.md_DeviceDateTime()
                                ddt.SetDeviceTime(tempPar)
                                outLog("Setting Date/Time: OK")
                        End Select
                    End If
                End If
            End While
            reader.Close()


            outLog("checkLicenseFromServer: newToken = " & newToken)
            outLog("checkLicenseFromServer: renewPNR = " & renewPNR)

            If newToken <> "" Then
                Me.token = newToken
                ' This runs after the loop, so the recorded date is taken after any SetDeviceTime
                ' call made while reading the reply.
                Me.lastVerifiedDate = Now.ToString("yyyy-MM-dd")
                success = True
            End If
        Catch ex As Exception
            errNum = Err.Number()
            errDesc = Err.Description()
            outLog("checkLicenseFromServer: Error: " & errDesc)
        End Try
        Return success
    End Function

    Private Sub openLog()
        Dim appPath As String
    End Sub

    Private Sub outLog(ByVal text As String)
        Dim v As Version = System.Reflection.Assembly.GetExecutingAssembly.GetName().Version

        ModNoleggio.MyLocalSettings.Logger.WriteLog("V " & v.Major & "." & v.Minor & "." & v.Revision & "." & v.Build & " - " & text)
    End Sub

    Private Sub closeLog()
    End Sub

    ''' <summary>
    ''' A cascade of checks: each one runs only while the result is still CHK_NONE, so the first
    ''' failing check decides. A result that passes every check becomes CHK_OK.
    ''' </summary>
    Public Function isValid() As Integer
        isValid = CHK_NONE

        If isValid = CHK_NONE Then
            ' Only NORMAL and EXTRA types pass; a GROUP or NONE type is CHK_INVALID.
            If Not ([type] = TYPE_LICENSE_NORMAL Or [type] = TYPE_LICENSE_EXTRA) Then
                isValid = CHK_INVALID
            End If
        End If

        If isValid = CHK_NONE Then
            If Me.status = STATUS_DISABLED Then
                isValid = CHK_INVALID
            End If
        End If

        If isValid = CHK_NONE Then
            ' STATUS_PENDING is not accepted here, so it yields CHK_INVALID rather than
            ' CHK_AUTH_PENDING.
            If Not (status = STATUS_TO_BE_ACTIVATED Or status = STATUS_ACTIVATED Or status = STATUS_EXPIRED) Then
                isValid = CHK_INVALID
            End If
        End If

        If isValid = CHK_NONE Then

            Dim day As Date = Now()
            Dim currentDate As String = day.ToString("yyyy-MM-dd")

            ' Dates are compared as yyyy-MM-dd strings, which sort in date order only if fromDate
            ' and toDate use the same format. An empty fromDate sorts before any date and so
            ' passes, while an empty toDate makes every current date greater and gives
            ' CHK_EXPIRED.
            Select Case timing  'una licenza illimitata non ha scadenza
                Case TIMING_UNLIMITED
                    If currentDate < fromDate Then
                        isValid = CHK_AUTH_PENDING
                    End If

                Case TIMING_LIMITED, TIMING_TRIAL
                    ' toDate is inclusive: on the toDate day itself the license is still CHK_OK.
                    If currentDate < fromDate Or currentDate > toDate Then
                        isValid = CHK_EXPIRED
                    End If
                ' Any timing value other than the three named ones makes the license invalid.
                Case Else
                    isValid = CHK_INVALID
            End Select
        End If

        If isValid = CHK_NONE Then
            isValid = CHK_OK
        End If

    End Function

    ''' <summary>
    ''' Writes the same salted MD5 that checkLicenseFromServer sends to sign.dat next to the
    ''' assembly. A failure is only logged.
    ''' </summary>
    Private Sub writeLicenseSignature()
        Try
            Dim appPath As String

            appPath = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)

            Dim logWriter As New StreamWriter(appPath & "\sign.dat")
            logWriter.Write(getMd5Hash(getXmlLicense()))
            logWriter.Close()

        Catch e As Exception
            outLog("writeLicenseSignature: errore nella creazione del file sign.dat!")
        End Try
    End Sub

    Private Function getExpireCode() As String

        ' lastCode is set to KO here and then replaced by one of the two EXPIRED codes below.
        lastCode = CHKCODE_LICENSE_EXPIRED_KO
        Dim toleranceDate As Date
        Dim expireDateDiff As Integer
        Dim rs As String = ""

        ' toDate is split by position: characters 1-4 give the year, 6-7 the month and 9-10 the
        ' day. This assumes the yyyy-MM-dd layout; Val returns 0 for non-numeric text.
        toleranceDate = DateSerial(Val(Mid(Me.toDate, 1, 4)), _
                        Val(Mid(Me.toDate, 6, 2)), _
                        Val(Mid(Me.toDate, 9, 2)))
        ' The difference is positive once the current date is past toDate. When the server reports
        ' EXPIRED before toDate, the difference is negative, which yields EXPIRED_OK with more
        ' grace days than expireTolerance.
        expireDateDiff = DateDiff(DateInterval.Day, toleranceDate, Now())
        outLog("getExpireCode: toDate = " & toDate)
        outLog("getExpireCode: d_toDate = " & toleranceDate)
        outLog("getExpireCode: now = " & Now())
        outLog("getExpireCode: datediff = " & expireDateDiff)
        If expireDateDiff > Me.expireTolerance Then
            lastCode = CHKCODE_LICENSE_EXPIRED_KO
            rs = "La licenza e' scaduta e deve essere rinnovata, non potrai scaricare nuovi giri fino al rinnovo della licenza!"
        Else
            lastCode = CHKCODE_LICENSE_EXPIRED_OK
            rs = "La licenza e' scaduta e deve essere rinnovata, puoi comunque continuare ad utilizzare il programma per altri " & Me.expireTolerance - expireDateDiff & " giorni!"
        End If
        Return rs
    End Function

End Class
