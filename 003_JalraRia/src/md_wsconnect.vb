Imports System.Net
Imports JalraRia.Localization

''' <summary>
''' Wraps the MoneyGate web service proxy. Every call to the service first runs InitWs, which
''' rebuilds the proxy for CurGateway. The asynchronous calls report their outcome only through the
''' public Ws* fields and isBusy. The _Sync functions return the response as a string and also set
''' WsError and WsMessage.
''' </summary>
Public Class md_wsconnect

    ''' <summary>
    ''' Supplies the URL and SiteKey that InitWs reads on every call, so it must be assigned before
    ''' any service method is used.
    ''' </summary>
    Public CurGateway As md_clsGateway
    ''' <summary>
    ''' Set True when an asynchronous call starts and cleared at the end of OnCallComplete; callers
    ''' poll it to know when WsMessage, WsError and WsContent hold the final outcome.
    ''' </summary>
    Public isBusy As Boolean
    ''' <summary>
    ''' Filled only by a successful WsTime response; WsCheckTime compares it as text against
    ''' yyyyMMddHHmm-formatted bounds.
    ''' </summary>
    Public WsCurTime As String
    Public WsCurBuild As String

    ''' <summary>
    ''' Name of the call in progress; AnalizzaRisposta checks it to decide whether to read TIME and
    ''' BUILD, and OnCallComplete writes it to the log.
    ''' </summary>
    Public WsAction As String
    Public WsMessage As String
    ''' <summary>
    ''' Holds the whole response node after a successful asynchronous call and stays Nothing after a
    ''' failed one.
    ''' </summary>
    Public WsContent As Xml.XmlNode
    Public WsError As Boolean


    Private DefProtocollo As String = "http://"

    ''' <summary>
    ''' usrName, Pwd and SiteKey are reloaded by InitWs on every call and passed as the first three
    ''' arguments of most service methods.
    ''' </summary>
    Private usrName As String
    Private Pwd As String
    Private SiteKey As String


    ''' <summary>
    ''' Recreated by InitWs on each call, so a change to CurGateway takes effect on the next
    ''' request.
    ''' </summary>
    Private MyWs As MoneyGate.MoneyGate

    Private Sub InitWs()
        Try
            MyWs = New JalraRia.MoneyGate.MoneyGate


            'Carica Gateway Attuale

            Dim MyURLs As String = ""

            MyURLs = CurGateway.URL

            Dim Protocollo As String = DefProtocollo
            If MyURLs.StartsWith("https://", StringComparison.OrdinalIgnoreCase) Then Protocollo = "https://"

            ' CompareMethod.Text makes Replace case-insensitive, and a count of -1 removes every
            ' occurrence.
            MyURLs = Replace(MyURLs, Protocollo, "", 1, -1, CompareMethod.Text)
            ' Stripping the service path lets the gateway URL be either the base address or the
            ' full endpoint, because both produce the same result.
            MyURLs = Replace(MyURLs, "MoneyGate/Service.asmx", "", 1, -1, CompareMethod.Text)

            ' Guarantees exactly one slash between the host part and the appended service path.
            If Right(MyURLs, 1) <> "/" Then MyURLs = MyURLs & "/"

            MyWs.Url = Protocollo & MyURLs & "MoneyGate/Service.asmx"

            ' Clears the previous call's outcome so stale messages or content are not read as the
            ' result of this call.
            WsAction = ""
            WsMessage = ""
            WsError = False
            WsContent = Nothing

            'Aggiorno le info per la sessione attuale


            SiteKey = CurGateway.SiteKey

            'Carico l'utente di servizio come pare a me
            usrName = MyParameters.Utenti(MyLocalSettings.DefEsattore).RemoteId
            ' The service credentials come from the Utenti entry keyed by
            ' MyLocalSettings.DefEsattore.
            Pwd = MyParameters.Utenti(MyLocalSettings.DefEsattore).RemotePwd

        Catch ex As WebException
            ' Only a WebException is caught here; any other exception propagates to the calling
            ' method.
            WsMessage = "Errore parametri"
            WsError = True
            MyLocalSettings.Logger.WriteLog("Inizializzazione WS Fallita: " & ex.InnerException.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Starts the request and returns at once. The IAsyncResult is discarded, so completion is
    ''' visible only through isBusy and the Ws* fields.
    ''' </summary>
    Public Sub WsTime()
        isBusy = True
        InitWs()
        WsAction = "WsTime"
        Dim ar As System.IAsyncResult = MyWs.BeginWsTime(AddressOf OnCallComplete, Nothing)
    End Sub


    Public Sub WsTest()
        isBusy = True
        InitWs()
        WsAction = "WsTest"
        ' Sends the fixed string "ALO" as the test payload.
        Dim ar As System.IAsyncResult = MyWs.BeginWsTest("ALO", AddressOf OnCallComplete, Nothing)
    End Sub

    Public Sub GetASO(ByVal GiornoSigla As String)
        isBusy = True
        InitWs()
        WsAction = "GetASO"
        Dim ar As System.IAsyncResult = MyWs.BeginGetASO(usrName, Pwd, SiteKey, GiornoSigla, AddressOf OnCallComplete, Nothing)
    End Sub

    Public Sub GetASOGiri(ByVal Giri As String)
        isBusy = True
        InitWs()
        WsAction = "GetASOGiri"
        Dim ar As System.IAsyncResult = MyWs.BeginGetASOGiri(usrName, Pwd, SiteKey, Giri, AddressOf OnCallComplete, Nothing)
    End Sub

    Public Sub GetParameter()
        isBusy = True
        InitWs()
        WsAction = "GetParameter"
        Dim ar As System.IAsyncResult = MyWs.BeginGetParameter(usrName, Pwd, SiteKey, AddressOf OnCallComplete, Nothing)
    End Sub

    Public Sub GetLocale(ByVal IdLocale As String)
        isBusy = True
        InitWs()
        WsAction = "GetLocale"
        Dim ar As System.IAsyncResult = MyWs.BeginGetLocale(usrName, Pwd, SiteKey, IdLocale, AddressOf OnCallComplete, Nothing)
    End Sub

    Public Sub GetLocaleInfo(ByVal NomeLocale As String)
        isBusy = True
        InitWs()
        WsAction = "GetLocaleInfo"
        Dim ar As System.IAsyncResult = MyWs.BeginGetLocaleInfo(usrName, Pwd, SiteKey, NomeLocale, AddressOf OnCallComplete, Nothing)
    End Sub

    Public Sub GetWork(ByVal GiriSelezionati As String)
        isBusy = True
        InitWs()
        WsAction = "GetWork"
        ' The session code from MyLocalSettings is passed with the selection, so the request is
        ' tied to the current session.
        Dim ar As System.IAsyncResult = MyWs.BeginGetWork(usrName, Pwd, SiteKey, GiriSelezionati, MyLocalSettings.SessionCode, AddressOf OnCallComplete, Nothing)
    End Sub

    Public Sub SendWork(ByVal Work As String, ByVal Dtl As String)
        isBusy = True
        InitWs()
        WsAction = "SendWork"
        ' SendWork and SendWorkComplete pass the same arguments and differ only in the service
        ' method they call.
        Dim ar As System.IAsyncResult = MyWs.BeginSendWork(usrName, Pwd, SiteKey, MyLocalSettings.SessionCode, Work, Dtl, AddressOf OnCallComplete, Nothing)
    End Sub

    Public Sub SendWorkComplete(ByVal Work As String, ByVal Dtl As String)
        isBusy = True
        InitWs()
        WsAction = "SendWorkComplete"
        Dim ar As System.IAsyncResult = MyWs.BeginSendWorkComplete(usrName, Pwd, SiteKey, MyLocalSettings.SessionCode, Work, Dtl, AddressOf OnCallComplete, Nothing)
    End Sub

    ''' <summary>
    ''' Runs as the completion callback of every asynchronous call and reads the response node with
    ''' EndWsTest. A Nothing response yields "Errore risposta", and an exception yields "Errore
    ''' connessione"; otherwise AnalizzaRisposta sets the outcome.
    ''' </summary>
    Private Sub OnCallComplete(ByVal res As System.IAsyncResult)
        Try
            Dim MyXml As Xml.XmlNode
            MyXml = MyWs.EndWsTest(res)

            ' In this single-line If, both statements after the colon belong to the Else branch.
            If MyXml Is Nothing = False Then AnalizzaRisposta(MyXml) Else WsMessage = "Errore risposta" : WsError = True

        Catch ex As Exception
            WsMessage = "Errore connessione"
            MyLocalSettings.Logger.WriteLog("Errore Web " & ex.Message)
            WsError = True
        End Try

        MyLocalSettings.Logger.WriteLog("WsCallComplete " & WsAction & " - " & WsMessage)
        ' Cleared last so that a caller polling isBusy never reads a half-written outcome.
        isBusy = False
    End Sub

    ''' <summary>
    ''' A response counts as failed when it has an ERRORE child; that element's text becomes
    ''' WsMessage. Otherwise the whole node is stored in WsContent.
    ''' </summary>
    Private Sub AnalizzaRisposta(ByVal MyXml As Xml.XmlNode)
        Try
            If MyXml.SelectSingleNode("ERRORE") Is Nothing Then

                If WsAction = "WsTime" Then
                    WsCurTime = XMLGetValue(MyXml, "TIME")
                    WsCurBuild = XMLGetValue(MyXml, "BUILD")
                End If
                WsMessage = "Trasmissione completata"
                WsContent = MyXml
            Else
                WsMessage = MyXml.SelectSingleNode("ERRORE").InnerText
                MyLocalSettings.Logger.WriteLog("Analizza Risposta " & MyXml.SelectSingleNode("ERRORE").InnerText)
                WsError = True
            End If

        Catch ex As Exception
            ' Err.Description carries the message of the exception just caught.
            WsMessage = Err.Description
            MyLocalSettings.Logger.WriteLog("Analizza Risposta ERRORE " & Err.Description)
            WsError = True

        End Try

    End Sub


    ''' <summary>
    ''' Returns True when the server time from the last WsTime call lies within five minutes of the
    ''' local clock. For example, with a local time of 10:00 the bounds end in 0955 and 1005, so a
    ''' server time ending 1003 passes and one ending 1006 fails. An empty WsCurTime fails
    ''' immediately.
    ''' </summary>
    Public Function WsCheckTime() As Boolean
        WsMessage = ""
        If WsCurTime = "" Then WsMessage = "Data non disponibile" : Return False

        Dim DtMin As String = Format(DateTime.Now.AddMinutes(-5), "yyyyMMddHHmm")
        Dim DtMax As String = Format(DateTime.Now.AddMinutes(5), "yyyyMMddHHmm")

        ' Plain string comparison orders these values correctly because both sides use the same
        ' fixed-width, most-significant-first digit layout.
        If WsCurTime >= DtMin And WsCurTime <= DtMax Then Return True

        WsMessage = "Attenzione! La data di questo dispositivo non è allineata con quella del server (" & MAIN_FormatDataOra(WsCurTime) & ")"
        Return False

    End Function


#Region "Asyncronous Call"

    ''' <summary>
    ''' Blocks until the service answers. It returns the inner XML of the response, or "" on an
    ''' ERRORE reply or an exception; WsError tells an empty result apart from a failure. isBusy is
    ''' not touched.
    ''' </summary>
    Public Function GetInterventi_Sync(ByVal CodiceOggetto As Long, ByVal Categoria As String) As String
        Dim MyIncludeNode As Xml.XmlNode
        Dim MyReturn As String = ""

        Try
            InitWs()
            WsError = False
            MyIncludeNode = MyWs.GetInterventiApparecchio(usrName, Pwd, SiteKey, CodiceOggetto, Categoria)

            If MyIncludeNode.SelectSingleNode("ERRORE") Is Nothing Then
                ' InnerXml returns only the children, without the outer response element.
                MyReturn = MyIncludeNode.InnerXml
            Else
                WsMessage = MyIncludeNode.SelectSingleNode("ERRORE").InnerText
                MyLocalSettings.Logger.WriteLog("Get Interventi " & MyIncludeNode.SelectSingleNode("ERRORE").InnerText)
                WsError = True
                MyReturn = ""
            End If

        Catch ex As Exception
            WsMessage = Err.Description
            WsError = True
            MyLocalSettings.Logger.WriteLog("Get Interventi ERRORE " & Err.Description)
        End Try


        Return MyReturn

    End Function

    Public Function GetLocale_Sync(ByVal IdLocale As String) As String
        Dim MyIncludeNode As Xml.XmlNode
        Dim MyReturn As String = ""

        Try
            InitWs()
            WsError = False
            MyIncludeNode = MyWs.GetLocale(usrName, Pwd, SiteKey, IdLocale)

            If MyIncludeNode.SelectSingleNode("ERRORE") Is Nothing Then
                MyReturn = MyIncludeNode.InnerXml

            Else
                WsMessage = MyIncludeNode.SelectSingleNode("ERRORE").InnerText
                MyLocalSettings.Logger.WriteLog("Get Locale " & MyIncludeNode.SelectSingleNode("ERRORE").InnerText)
                WsError = True
                MyReturn = ""
            End If

        Catch ex As Exception
            WsMessage = Err.Description
            WsError = True
            MyLocalSettings.Logger.WriteLog("Get Locale ERRORE " & Err.Description)
        End Try

        Return MyReturn

    End Function

    Public Function GetLocaleList_Sync(ByVal NomeLocale As String) As String
        Dim MyIncludeNode As Xml.XmlNode
        Dim MyReturn As String = ""

        Try
            InitWs()
            WsError = False

            MyIncludeNode = MyWs.GetLocaleInfo(usrName, Pwd, SiteKey, NomeLocale)

            If MyIncludeNode.SelectSingleNode("ERRORE") Is Nothing Then
                MyReturn = MyIncludeNode.InnerXml
            Else
                WsMessage = MyIncludeNode.SelectSingleNode("ERRORE").InnerText
                MyLocalSettings.Logger.WriteLog("Get Lista Locali " & MyIncludeNode.SelectSingleNode("ERRORE").InnerText)
                WsError = True
                MyReturn = ""
            End If

        Catch ex As Exception
            MyLocalSettings.Logger.WriteLog("Get Lista Locali ERRORE GENERICO " & Err.Description)
            WsMessage = Err.Description
            WsError = True
        End Try

        Return MyReturn

    End Function

    Public Function GetContatoriPrometeo_Sync(ByVal IdLocale As String, ByVal Vese As String, ByVal CodeId As String) As String
        Dim MyIncludeNode As Xml.XmlNode
        Dim MyReturn As String = ""

        Try
            InitWs()
            WsError = False

            MyIncludeNode = MyWs.GetContatoriPrometeo(usrName, Pwd, SiteKey, IdLocale, Vese, CodeId)

            If MyIncludeNode.SelectSingleNode("ERRORE") Is Nothing Then
                ' Wraps the children in a CONTATORI root so the caller receives a single-rooted
                ' XML fragment.
                MyReturn = "<CONTATORI>" & MyIncludeNode.InnerXml & "</CONTATORI>"

            Else
                WsMessage = MyIncludeNode.SelectSingleNode("ERRORE").InnerText
                MyLocalSettings.Logger.WriteLog("Get contatori Prometeo " & MyIncludeNode.SelectSingleNode("ERRORE").InnerText)
                WsError = True
                MyReturn = ""
            End If

        Catch ex As Exception
            MyLocalSettings.Logger.WriteLog("Get Contatori ERRORE GENERICO " & Err.Description)
            WsMessage = Err.Description
            WsError = True
        End Try

        Return MyReturn

    End Function

#End Region

End Class
