Imports System
Imports System.Xml
Imports System.Net
Imports System.IO
Imports System.Reflection
Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' Holds one license record in public fields. parseXmlLicense fills them from the license file,
''' getXmlLicense writes them back with the same tags, and isLicenseValid combines a server check,
''' the local date check in isValid and a key.dat comparison into a message where an empty string
''' means valid.
''' </summary>
Public Class md_clsLicenza

    Private logWriter As StreamWriter
    Private Const debugLog As Boolean = False
    Private Const LIVEUPDATE_URL = "http://liveupdate.example:31000"

    ''' <summary>
    ''' Values of the type field; isValid accepts only NORMAL and EXTRA and rejects the rest.
    ''' </summary>
    Public Const TYPE_NONE As Integer = 0
    Public Const TYPE_LICENSE_GROUP As Integer = 1
    Public Const TYPE_LICENSE_NORMAL As Integer = 2
    Public Const TYPE_LICENSE_EXTRA As Integer = 3

    ''' <summary>
    ''' Values of timing: isValid checks only the start date for UNLIMITED, both dates for TRIAL and
    ''' LIMITED, and rejects NONE or any other value.
    ''' </summary>
    Public Const TIMING_NONE As Integer = 0
    Public Const TIMING_TRIAL As Integer = 1
    Public Const TIMING_LIMITED As Integer = 2
    Public Const TIMING_UNLIMITED As Integer = 3

    ''' <summary>
    ''' Values of status: isLicenseValid contacts the server for TO_BE_ACTIVATED, ACTIVATED, PENDING
    ''' and EXPIRED, deletes the license for DISABLED, and skips straight to the key check for NONE.
    ''' </summary>
    Public Const STATUS_NONE As Integer = 0
    Public Const STATUS_TO_BE_ACTIVATED As Integer = 1
    Public Const STATUS_ACTIVATED As Integer = 2
    Public Const STATUS_DISABLED As Integer = 3
    Public Const STATUS_PENDING As Integer = 4
    Public Const STATUS_EXPIRED As Integer = 5

    ''' <summary>
    ''' Return codes of isValid, which the local branch of isLicenseValid maps to messages;
    ''' getLicenseFromServer uses its own 1–4 codes with different meanings.
    ''' </summary>
    Public Const CHK_NONE As Integer = 0
    Public Const CHK_OK As Integer = 1
    Public Const CHK_INVALID As Integer = 2
    Public Const CHK_AUTH_PENDING As Integer = 3
    Public Const CHK_EXPIRED As Integer = 4

    ''' <summary>
    ''' Each field is filled by the parseXmlLicense tag of the same name and written back by
    ''' getXmlLicense; init resets all of them except company.
    ''' </summary>
    Public type As Integer
    Public licenseCode As String
    Public licenseMain As String
    Public numberOfLicenses As Integer
    Public token As String
    Public companyID As Integer
    Public company As String
    Public PNR As String
    Public product As String
    Public timing As Integer
    ''' <summary>
    ''' Compared as plain strings against today's date in "yyyy-MM-dd" form, so they must use that
    ''' format for the comparisons in isValid to follow date order.
    ''' </summary>
    Public fromDate As String
    Public toDate As String
    Public status As Integer
    Public lastVerifiedDate As String

    ' Attributi non leggibili/scrivibili via xml
    Public renewPNR As String = ""
    Public md5 As String

    ''' <summary>
    ''' Sets the defaults used before a license is fetched. Because parsing only assigns fields
    ''' whose tags it meets, a downloaded license without numberOfLicenses or timing keeps 1 and
    ''' TIMING_UNLIMITED.
    ''' </summary>
    Public Sub init()
        type = TYPE_NONE
        licenseCode = ""
        licenseMain = ""
        numberOfLicenses = 1
        token = ""
        companyID = 0
        PNR = ""
        product = ""
        timing = TIMING_UNLIMITED
        fromDate = ""
        toDate = ""
        status = STATUS_NONE
        lastVerifiedDate = ""
        md5 = ""
    End Sub

    ''' <summary>
    ''' An absolute path with no drive letter, shared by every read, write and delete of the license
    ''' document.
    ''' </summary>
    Private Function getLicensePathFileName() As String
        Dim fileName As String
        fileName = "\Windows"
        getLicensePathFileName = fileName & "\mdDesktop.mda"
    End Function

    ''' <summary>
    ''' Only checks that the file is present; its content is not parsed or verified.
    ''' </summary>
    Public Function licenseExists() As Boolean
        licenseExists = False
        If File.Exists(getLicensePathFileName()) Then
            licenseExists = True
        End If
    End Function

    ''' <summary>
    ''' Deletes the license file and passes "key.dat" to removeCryptedFile. File.Delete does not
    ''' throw when the file is already missing. isLicenseValid calls this for disabled or invalid
    ''' licenses.
    ''' </summary>
    Public Sub removeLicense()
        Dim ac As md_clsGarveDex

        File.Delete(getLicensePathFileName())
        ac = New md_clsGarveDex
        ac.removeCryptedFile("key.dat")
    End Sub

    Private Function getLiveUpdateServer() As String
        getLiveUpdateServer = LIVEUPDATE_URL
    End Function

    ''' <summary>
    ''' Builds the same requestNewLicense query as getLicenseFromServer but without oldLicCode, and
    ''' only stores the raw reply through downloadFile without parsing it.
    ''' </summary>
    Private Function requestLicense(ByVal PNR As String, ByVal product As String) As Boolean
        Dim result As Boolean
        Dim url As String

        result = False

        Call init()

        url = getLiveUpdateServer()
        url = url & "/LUServer?action=requestNewLicense"
        url = url & "&PNR=" & PNR
        url = url & "&product=" & product

        result = downloadFile(url)
        requestLicense = result
    End Function

    ''' <summary>
    ''' Reads the whole reply body as text and overwrites txtResponse.txt in the directory of the
    ''' executing assembly. It returns True whenever no exception occurs; network failures surface
    ''' as exceptions, not as False.
    ''' </summary>
    Private Function downloadFile(ByVal Url As String) As Boolean
        Dim response As String, result As Boolean
        Dim responsePath As String
        Dim webRequest As System.Net.WebRequest
        Dim webResponse As System.Net.WebResponse
        Dim responseStream As IO.Stream
        Dim responseWriter As IO.StreamWriter
        Dim responseReader As StreamReader

        result = False
        webRequest = System.Net.WebRequest.Create(Url)
        webRequest.Credentials = CredentialCache.DefaultCredentials
        webResponse = webRequest.GetResponse()
        responseStream = webResponse.GetResponseStream()
        responseReader = New IO.StreamReader(responseStream)
        response = responseReader.ReadToEnd()
        Call responseReader.Close()
        Call webResponse.Close()

        responsePath = IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
        responseWriter = New System.IO.StreamWriter(responsePath & "\txtResponse.txt")
        responseWriter.Write(response)
        responseWriter.Close()
        result = True

        downloadFile = result
    End Function

    ''' <summary>
    ''' Overwrites codicelicenza.txt next to the executing assembly with the current licenseCode;
    ''' readLicenseCode reads it back so the next license request can send it as oldLicCode.
    ''' </summary>
    Private Sub writeLicenseCode()
        Dim pathFile As String
        Dim myWriter As System.IO.StreamWriter

        pathFile = IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
        pathFile = pathFile & "\codicelicenza.txt"

        myWriter = New System.IO.StreamWriter(pathFile)
        myWriter.Write(licenseCode)
        myWriter.Close()
    End Sub

    ''' <summary>
    ''' Returns an empty string when the file is absent, so the first request sends an empty
    ''' oldLicCode.
    ''' </summary>
    Private Function readLicenseCode() As String
        Dim pathFile As String
        Dim result As String = ""
        Dim myReader As System.IO.StreamReader

        pathFile = IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
        pathFile = pathFile & "\codicelicenza.txt"

        If File.Exists(pathFile) Then
            myReader = New System.IO.StreamReader(pathFile)
            result = myReader.ReadToEnd()
            myReader.Close()
        End If

        readLicenseCode = result
    End Function

    ''' <summary>
    ''' Returns 1 when the license was saved and parsed, 2 when the server answered without a
    ''' response element or CDATA, or with empty CDATA, 3 when the reply could not be read at all,
    ''' and 4 when the saved document had no licenseCode tag.
    ''' </summary>
    Public Function getLicenseFromServer(ByVal PNR As String, ByVal product As String) As Integer
        Dim url As String
        Dim xReader As XmlTextReader
        Dim myWriter As StreamWriter

        Dim lastValue As String = ""
        Dim success As Boolean
        Dim errNumber As Integer
        Dim result As Integer
        Dim ac As md_clsGarveDex

        success = False
        result = 0

        Call init()
        url = getLiveUpdateServer()
        url = url & "/LUServer?action=requestNewLicense"
        url = url & "&PNR=" & PNR
        url = url & "&product=" & product
        url = url & "&oldLicCode=" & readLicenseCode()
        Call outLog("url: " & url)

        ' XmlTextReader fetches the URL itself. Only MoveToContent is guarded, so failures at the
        ' start of the reply become code 3, while errors raised later inside the Read loop still
        ' propagate.
        xReader = New XmlTextReader(url)
        xReader.WhitespaceHandling = WhitespaceHandling.None

        On Error Resume Next
        Call xReader.MoveToContent()
        errNumber = Err.Number
        On Error GoTo 0

        If errNumber = 0 Then
            ' The license document arrives as CDATA inside the reply; if several CDATA nodes
            ' appear, the last one wins. Seeing either CDATA or an element named response counts
            ' as a server answer.
            While xReader.Read()
                Select Case xReader.NodeType
                    Case XmlNodeType.CDATA
                        success = True
                        lastValue = xReader.Value()
                End Select
                Select Case xReader.Name
                    Case "response"
                        success = True
                End Select
            End While
            Call xReader.Close()

            If success Then
                If lastValue <> "" Then
                    ' Risposta valida ! Scrivo il file contenente la licenza ...
                    myWriter = New StreamWriter(getLicensePathFileName())
                    myWriter.Write(lastValue)
                    myWriter.Close()
                    Call outLog("Ricevuta licenza: " & lastValue)

                    ' Only a license containing a licenseCode tag gets its code passed to
                    ' cryptStringToFile as key.dat and recorded for later oldLicCode requests.
                    If parseXmlLicense() Then
                        ac = New md_clsGarveDex
                        Call ac.cryptStringToFile(licenseCode, "key.dat")
                        Call writeLicenseCode()
                        result = 1
                    Else
                        result = 4
                    End If
                Else
                    result = 2
                End If
            Else
                result = 2
            End If
        Else
            result = 3
        End If

        getLicenseFromServer = result
    End Function

    ''' <summary>
    ''' A start element clears lastValue, unnamed nodes (text or CDATA) append to it, and an end tag
    ''' named after a field assigns the accumulated text. For example,
    ''' &lt;timing&gt;2&lt;/timing&gt; clears, appends "2", then sets timing = 2. Unknown tags are
    ''' ignored. The result is True only if a licenseCode end tag was seen. Empty or non-numeric
    ''' text in type, numberOfLicenses, companyID, timing or status makes CInt throw.
    ''' </summary>
    Private Function parseXmlLicense() As Boolean
        Dim xReader As XmlTextReader
        Dim lastValue As String
        Dim result As Boolean

        result = False
        lastValue = ""
        xReader = New XmlTextReader(getLicensePathFileName())
        xReader.WhitespaceHandling = WhitespaceHandling.None
        xReader.MoveToContent()
        While xReader.Read()
            If xReader.IsStartElement() Then
                lastValue = ""
            Else
                If xReader.Name = "" Then
                    lastValue = lastValue & xReader.Value
                Else
                    Select Case xReader.Name
                        Case "type"
                            type = CInt(lastValue)
                        Case "licenseCode"
                            licenseCode = lastValue
                            result = True
                        Case "licenseMain"
                            licenseMain = lastValue
                        Case "PNR"
                            PNR = lastValue
                        Case "numberOfLicenses"
                            numberOfLicenses = CInt(lastValue)
                        Case "token"
                            token = lastValue
                        Case "companyID"
                            companyID = CInt(lastValue)
                        Case "company"
                            company = lastValue
                        Case "product"
                            product = lastValue
                        Case "timing"
                            timing = CInt(lastValue)
                        Case "fromDate"
                            fromDate = lastValue
                        Case "toDate"
                            toDate = lastValue
                        Case "status"
                            status = CInt(lastValue)
                        Case "lastVerifiedDate"
                            lastVerifiedDate = lastValue
                    End Select
                End If
            End If
        End While
        Call xReader.Close()

        parseXmlLicense = result
    End Function

    ''' <summary>
    ''' Ampersand must be replaced first; otherwise the "&amp;" introduced by later replacements
    ''' would be escaped again, turning "&lt;" into "&amp;amp;lt;".
    ''' </summary>
    Private Function encodeEntry(ByVal entry As String) As String
        Dim result As String
        result = entry
        result = result.Replace("&", "&amp;")
        result = result.Replace("""", "&quot;")
        result = result.Replace("'", "&apos;")
        result = result.Replace("<", "&lt;")
        result = result.Replace(">", "&gt;")
        encodeEntry = result
    End Function

    ''' <summary>
    ''' Numeric fields reach this through implicit conversion to String, so they are written in
    ''' their default text form.
    ''' </summary>
    Private Function getTag(ByVal tag As String, ByVal value As String) As String
        getTag = "<" & tag & ">" & encodeEntry(value) & "</" & tag & ">"
    End Function

    ''' <summary>
    ''' Uses the same tag names parseXmlLicense reads, so a file written here parses back into the
    ''' same fields. renewPNR and md5 are not included. checkLicenseFromServer hashes this exact
    ''' string, so changing tag order, spacing or the header changes the MD5 sent to the server.
    ''' </summary>
    Public Function getXmlLicense() As String
        Dim result As String

        result = "<?xml version='1.0' encoding='UTF-8'?>"
        result = result & "<license>"
        result = result & getTag("type", type)
        result = result & getTag("licenseCode", licenseCode)
        result = result & getTag("licenseMain", licenseMain)
        result = result & getTag("PNR", PNR)
        result = result & getTag("numberOfLicenses", numberOfLicenses)
        result = result & getTag("token", token)
        result = result & getTag("companyID", companyID)
        result = result & getTag("company", company)
        result = result & getTag("product", product)
        result = result & getTag("timing", timing)
        result = result & getTag("fromDate", fromDate)
        result = result & getTag("toDate", toDate)
        result = result & getTag("status", status)
        result = result & getTag("lastVerifiedDate", lastVerifiedDate)
        result = result & "</license>"

        getXmlLicense = result
    End Function

    ''' <summary>
    ''' A fixed comment string is appended before hashing. Bytes come from Encoding.Default, the
    ''' system's ANSI code page, and each byte becomes two lowercase hex digits, giving a
    ''' 32-character result.
    ''' </summary>
    Public Function getMd5Hash(ByVal input As String) As String
        Dim md5Hasher As MD5
        Dim buf() As Byte
        Dim sBuilder As StringBuilder
        Dim i As Integer

        input = input & "<!-- (c) Contoso s.r.l. 2013 -->"

        md5Hasher = System.Security.Cryptography.MD5.Create()
        buf = md5Hasher.ComputeHash(System.Text.Encoding.Default.GetBytes(input))
        sBuilder = New StringBuilder()
        For i = 0 To buf.Length - 1
            sBuilder.Append(buf(i).ToString("x2"))
        Next
        getMd5Hash = sBuilder.ToString()
    End Function

    ''' <summary>
    ''' Returns an empty string when the license is usable, otherwise an Italian message. "Licenza
    ''' non caricata!" stays only when parsing finds no licenseCode. Passing internetCheck False
    ''' forces the local isValid path.
    ''' </summary>
    Public Function isLicenseValid(Optional ByVal internetCheck As Boolean = True) As String
        Dim result As String
        Dim validate As Integer
        Dim cryptKey As Object
        Dim ac As md_clsGarveDex
        Dim responseOK As Boolean
        Dim myWriter As System.IO.StreamWriter

        result = "Licenza non caricata!"

        Call outLog("isLicenseValid():==================== INIZIO ====================")
        If parseXmlLicense() Then
            Call outLog("isLicenseValid(): status = " & status)
            Select Case status
                Case md_clsLicenza.STATUS_TO_BE_ACTIVATED, md_clsLicenza.STATUS_ACTIVATED, md_clsLicenza.STATUS_PENDING, md_clsLicenza.STATUS_EXPIRED
                    Call outLog("isLicenseValid(): controllo con license server...")
                    responseOK = False
                    If internetCheck Then
                        responseOK = checkLicenseFromServer()
                    End If
                    ' The server check succeeds only when a non-empty newToken arrived. PENDING,
                    ' EXPIRED and INVALID map to statuses; any other token counts as activated.
                    ' Every outcome except DISABLED rewrites the license file with the updated
                    ' token, status and lastVerifiedDate.
                    If responseOK Then
                        Call outLog("isLicenseValid(): ricevuto token = " + token)
                        If token = "PENDING" Then
                            status = md_clsLicenza.STATUS_PENDING
                            result = "La licenza deve essere ancora autorizzata da Contoso !"
                        ElseIf token = "EXPIRED" Then
                            status = md_clsLicenza.STATUS_EXPIRED
                            result = "La licenza e' scaduta e deve essere rinnovata !"
                        ElseIf token = "INVALID" Then
                            status = md_clsLicenza.STATUS_DISABLED
                            result = "La licenza e' stata disattivata e non puo' piu' essere utilizzata !"
                            removeLicense()
                        Else
                            status = md_clsLicenza.STATUS_ACTIVATED
                            result = ""
                        End If
                        If status <> md_clsLicenza.STATUS_DISABLED Then
                            myWriter = New StreamWriter(getLicensePathFileName)
                            myWriter.Write(getXmlLicense)
                            myWriter.Close()
                        End If
                    Else
                        ' Local fallback, used when offline or when the server sent no token:
                        ' isValid codes 1–4 become messages, and code 2 also deletes the license.
                        Call outLog("isLicenseValid(): controllo locale...")
                        result = "Licenza non valida !"
                        validate = isValid()
                        Select Case validate
                            Case 1
                                result = ""
                            Case 2
                                result = "Licenza non valida !"
                                removeLicense()
                            Case 3
                                result = "La licenza deve essere ancora autorizzata da Contoso !"
                            Case 4
                                result = "La licenza e' scaduta, e' necessario eseguire un rinnovo !"
                        End Select
                        Call outLog("isLicenseValid(): esito controllo locale: " + result)
                    End If
                Case md_clsLicenza.STATUS_DISABLED
                    result = "La licenza e' stata disattivata e non puo' piu' essere utilizzata !"
                    removeLicense()
            End Select

            ' Runs for every parsed license whatever the earlier outcome. Non-empty key.dat
            ' content that differs from licenseCode overrides any earlier message, even an empty
            ' one. Empty content reports an error only if nothing else had failed.
            Call outLog("isLicenseValid(): controllo dispositivo...")
            ac = New md_clsGarveDex
            cryptKey = ac.decryptFileToString("key.dat")
            If cryptKey <> "" Then
                If cryptKey <> licenseCode Then
                    result = "La firma digitale della licenza non e' valida !"
                End If
            Else
                If result = "" Then
                    result = "Impossibile verificare la firma digitale del dispositivo !"
                End If
            End If
        End If
        Call outLog("isLicenseValid(): esito finale: " & result)
        Call outLog("isLicenseValid():====================  FINE  ====================")

        isLicenseValid = result
    End Function


    ''' <summary>
    ''' Sends the MD5 of the serialized license together with licCode. It handles newToken, renewPNR
    ''' and curDateTime in the reply and returns True only for a non-empty newToken. The token and
    ''' lastVerifiedDate change only in memory; isLicenseValid persists them.
    ''' </summary>
    Public Function checkLicenseFromServer() As Boolean
        Dim url As String
        Dim xReader As XmlTextReader
        Dim result As Boolean

        Dim lastValue As String = ""
        Dim errNumber As Integer
        Dim errDesc As String

        Dim newToken As String = ""

        checkLicenseFromServer = False
        Call outLog("checkLicenseFromServer")

        result = False

        Call outLog("MD5 = " & getMd5Hash(getXmlLicense()))
        Call outLog("licenza = " & getXmlLicense())
        url = getLiveUpdateServer()
        url = url & "/LUServer?action=checkLicense"
        url = url & "&MD5=" & getMd5Hash(getXmlLicense())
        url = url & "&licCode=" & licenseCode
        Call outLog("checkLicenseFromServer: url = " & url)

        xReader = New XmlTextReader(url)
        xReader.WhitespaceHandling = WhitespaceHandling.None

        ' Uses the same guard as getLicenseFromServer: only a failure at the start of the reply
        ' returns False, and later Read errors propagate.
        On Error Resume Next
        Call xReader.MoveToContent()
        errNumber = Err.Number
        errDesc = Err.Description
        On Error GoTo 0

        If errNumber = 0 Then
            While xReader.Read()
                Call outLog("name:" & xReader.Name & ", value:" & xReader.Value)
                If xReader.IsStartElement() Then
                    lastValue = ""
                Else
                    If xReader.Name = "" Then
                        lastValue = lastValue & xReader.Value
                    Else
                        Select Case xReader.Name
                            Case "newToken"
                                newToken = lastValue
                            Case "renewPNR"
                                renewPNR = lastValue
                            ' The device clock is set as soon as this tag closes, through the
                            ' fixed-position string parser of md_DeviceDateTime. A value not
                            ' shaped like "yyyy-MM-dd HH:mm:ss" can throw there.
                            Case "curDateTime"
                                Call outLog("Setting Date/Time: " & lastValue)
                                With New md_DeviceDateTime
                                    Call .SetDeviceTime(lastValue)
                                End With
                                Call outLog("Setting Date/Time: OK")
                        End Select
                    End If
                End If
            End While
            Call xReader.Close()

            Call outLog("checkLicenseFromServer: newToken = " & newToken)
            Call outLog("checkLicenseFromServer: renewPNR = " & renewPNR)
            If newToken <> "" Then
                token = newToken
                ' Today's date is taken after any curDateTime in the same reply has reset the
                ' clock.
                lastVerifiedDate = Now().ToString("yyyy-MM-dd")
                result = True
            End If
        Else
            Call outLog("checkLicenseFromServer: Error: " & errDesc)
        End If

        Return result
    End Function

    Private Sub openLog()
        Dim fileName As String
    End Sub

    Private Sub outLog(ByVal text As String)
        Dim currentVersion As System.Version

        currentVersion = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version
    End Sub

    Private Sub closeLog()
    End Sub

    ''' <summary>
    ''' Applies checks in order, and the first failure wins: type must be NORMAL or EXTRA, then
    ''' status must be ACTIVATED, TO_BE_ACTIVATED or EXPIRED, so PENDING yields CHK_INVALID here,
    ''' then the date window. An EXPIRED status still passes if the dates fit.
    ''' </summary>
    Public Function isValid() As Integer
        Dim result As Integer
        Dim todayDate As String
        Dim actualDate As DateTime

        result = CHK_NONE

        ' check status
        If result = CHK_NONE Then
            If type <> md_clsLicenza.TYPE_LICENSE_EXTRA Then
                If type <> md_clsLicenza.TYPE_LICENSE_NORMAL Then
                    result = CHK_INVALID
                End If
            End If
        End If
        If result = CHK_NONE Then
            If status = md_clsLicenza.STATUS_DISABLED Then
                result = CHK_INVALID
            End If
        End If
        If result = CHK_NONE Then
            If Not (status = md_clsLicenza.STATUS_ACTIVATED Or status = md_clsLicenza.STATUS_TO_BE_ACTIVATED Or status = md_clsLicenza.STATUS_EXPIRED) Then
                result = CHK_INVALID
            End If
        End If
        ' check expiration date
        If result = CHK_NONE Then
            ' Zero-padded year-month-day strings sort in date order, so plain string comparison
            ' works. An empty fromDate is below any date and never blocks. An empty toDate is
            ' below today, so a TRIAL or LIMITED license with no end date returns CHK_EXPIRED.
            actualDate = Now()
            todayDate = actualDate.ToString("yyyy-MM-dd")
            Select Case timing
                Case md_clsLicenza.TIMING_UNLIMITED
                    If todayDate < fromDate Then
                        result = CHK_AUTH_PENDING
                    End If
                Case md_clsLicenza.TIMING_TRIAL, md_clsLicenza.TIMING_LIMITED
                    If todayDate < fromDate Or todayDate > toDate Then
                        result = CHK_EXPIRED
                    End If
                ' TIMING_NONE and any unlisted value land here.
                Case Else
                    result = CHK_INVALID
            End Select
        End If
        If result = CHK_NONE Then
            result = CHK_OK
        End If

        isValid = result
    End Function
End Class
