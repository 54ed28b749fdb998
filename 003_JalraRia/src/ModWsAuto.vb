''' <summary>
''' Fetches data from the default gateway for the other screens and hands it back as a raw string.
''' Each public function first calls silWS_Check, which needs MyLocalSettings.DefGateway to be a key
''' of MyParameters.Gateways. It then builds an md_wsconnect, points its CurGateway at that gateway
''' and makes one synchronous call. If WsError is set afterwards, the text is replaced by an empty
''' string and the user sees an error message. An empty string therefore stands for every failure or
''' skip, and callers must treat it as no data.
''' </summary>
Module ModWsAuto

    ''' <summary>
    ''' Returns an empty string when no default gateway exists or when the user answers No to the
    ''' prompt, the same result as a gateway error.
    ''' </summary>
    Public Function silWS_GetInterventi(ByVal IdApparecchio As Long, ByVal Categoria As String) As String
        If Not silWS_Check() Then Return ""

        If MsgBox("Vuoi scaricare la lista degli interventi dal Money Gate?", vbYesNo + vbQuestion, "Moeny Dro") = vbNo Then Return ""

        Dim myGate As New md_wsconnect
        Dim SilJob As String = ""
        ' The wait cursor covers only the blocking call and is restored just before returning,
        ' after any error message box.
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        myGate.CurGateway = MyParameters.Gateways.Item(MyLocalSettings.DefGateway)
        SilJob = myGate.GetInterventi_Sync(IdApparecchio, Categoria)

        ' Any text received alongside an error is thrown away, so the caller never parses a
        ' partial reply.
        If myGate.WsError Then
            SilJob = ""
            MsgBox("Si è verifcato un errore collegandosi a " & MyParameters.Gateways.Item(MyLocalSettings.DefGateway).Etichetta, MsgBoxStyle.Critical)
        End If

        System.Windows.Forms.Cursor.Current = Cursors.Default
        Return SilJob
    End Function
    Public Function silWS_GetLocaleForUpdate(ByVal IdLocale As Long) As String
        'Recupera un locale tenuto conto del gateway definito
        If Not silWS_Check() Then Return ""

        Dim myGate As New md_wsconnect
        Dim SilJob As String = ""

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        myGate.CurGateway = MyParameters.Gateways.Item(MyLocalSettings.DefGateway)
        SilJob = myGate.GetLocale_Sync(IdLocale)
        If myGate.WsError Then
            SilJob = ""
            ' Logs the venue id so a failed refresh can be traced afterwards; the other functions
            ' log only on success.
            MyLocalSettings.Logger.WriteLog("silWS_GetLocaleForUpdate - Errore " & IdLocale)
            MsgBox("Si è verifcato un errore collegandosi a " & MyParameters.Gateways.Item(MyLocalSettings.DefGateway).Etichetta, MsgBoxStyle.Critical)
        End If
        System.Windows.Forms.Cursor.Current = Cursors.Default
        Return SilJob
    End Function
    Public Function silWS_GetLocaleList(ByVal NomeLocale As String) As String
        'Recupera la lista dei locali tenuto conto del gateway definito
        If Not silWS_Check() Then Return ""

        Dim myGate As New md_wsconnect
        Dim SilJob As String = ""

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        myGate.CurGateway = MyParameters.Gateways.Item(MyLocalSettings.DefGateway)
        SilJob = myGate.GetLocaleList_Sync(NomeLocale)
        If myGate.WsError Then
            SilJob = ""
            MsgBox("Si è verifcato un errore collegandosi a " & MyParameters.Gateways.Item(MyLocalSettings.DefGateway).Etichetta, MsgBoxStyle.Critical)
        Else
            MyLocalSettings.Logger.WriteLog("GetLocaleList [" & NomeLocale & "] completed.")
        End If
        System.Windows.Forms.Cursor.Current = Cursors.Default
        Return SilJob
    End Function

    Public Function silWS_GetContatori(ByVal IdLocale As String, ByVal Vese As String, ByVal CodeId As String) As String
        'Recupera i contatori tenuto conto del gateway definito
        If Not silWS_Check() Then Return ""

        Dim myGate As New md_wsconnect
        Dim SilJob As String = ""

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        myGate.CurGateway = MyParameters.Gateways.Item(MyLocalSettings.DefGateway)
        ' The three string arguments are passed through to GetContatoriPrometeo_Sync unchanged.
        SilJob = myGate.GetContatoriPrometeo_Sync(IdLocale, Vese, CodeId)
        If myGate.WsError Then
            SilJob = ""
            MsgBox("Si è verifcato un errore collegandosi a " & MyParameters.Gateways.Item(MyLocalSettings.DefGateway).Etichetta, MsgBoxStyle.Critical)
        Else
            MyLocalSettings.Logger.WriteLog("GetContatori [" & IdLocale & "] completed.")
        End If
        System.Windows.Forms.Cursor.Current = Cursors.Default
        Return SilJob
    End Function

    ''' <summary>
    ''' When the key is missing, the user is told to synchronise once, and execution falls to End
    ''' Function without a Return, so Visual Basic returns the Boolean default False.
    ''' </summary>
    Private Function silWS_Check() As Boolean
        If MyParameters.Gateways.KeyExist(MyLocalSettings.DefGateway) Then
            Return True
        Else
            MsgBox("Non esiste un gateway predefinito a cui collegarsi." & vbCrLf & "Utilizza la finestra di sincronizzazione per collegarti almeno una volta.")
        End If

    End Function

End Module
