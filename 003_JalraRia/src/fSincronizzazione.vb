' Sends the collector's pending work to a web-service gateway chosen in a combo and downloads the
' routes for a chosen weekday, showing progress in a log list with the newest entry on top. Each
' button or menu request first passes InitWs, then starts one md_wsconnect call and enables TmrOK.
' Each tick of the timer checks isBusy and, once the call has ended, branches on WsAction. Some
' results start the next call from inside the tick: SendWorkComplete leads to GetASO unless
' only-send is checked, and SendWork leads to GetWork. AttivaForm must run before the other
' members, because it creates MyConnect and fills both combos.
Option Strict Off

Public Class fSincronizzazione


    Dim myCmbGateway As New ComboGenericaUtility
    Dim myCmbGiorni As New ComboGenericaUtility
    Dim MyConnect As md_wsconnect
    Dim MyLog As System.Text.StringBuilder
    Dim MsgWs As String
    Dim ShowLog As Boolean
    ''' <summary>
    ''' Besides "Invio" and "Ricezione" it can hold "Richiesta orario"; each tick that finds the
    ''' call still running prints it in the waiting message.
    ''' </summary>
    Dim MyWaitProcess As String = ""    'Usata per dire se si stava aspettando una ricezione o un invio
    Dim CounterWait As Integer
    ''' <summary>
    ''' Set only after a GetASO result has been processed; MnuBack reads it to call DoLogin when the
    ''' form closes, except in first-time mode.
    ''' </summary>
    Dim PleaseDoLogin As Boolean
    Dim swLicenzaVerificata As Boolean      'Usata per poter verificare una sola volta nel corso della sessione
    Dim IsFirstTime As Boolean      'Se è la prima volta, azzera l'invio e toglie il tasto aggiorna
    ''' <summary>
    ''' WithEvents, so when a new instance is assigned for each GetASO result, its OnProcess events
    ''' are routed to LocalFileManager_OnProcess.
    ''' </summary>
    Private WithEvents LocalFileManager As md_clsFileManager        'Gestore File Locali

#Region "O - Apertura / Chiusura"

    ''' <summary>
    ''' Sets up labels and buttons for the mode, then fills both combos. In first-time mode only
    ''' receiving is offered; otherwise the main button sends pending work and then receives.
    ''' </summary>
    Public Sub AttivaForm(Optional ByVal FirstTime As Boolean = False)
        Dim Scan As Integer
        IsFirstTime = FirstTime
        If FirstTime Then
            CmdAggiorna.Visible = False
            LblAggiorna.Visible = False
            LblInizializza.Text = "Scarica i dati di configurazione e i nuovi giri per il giorno:"
            CmdInizializza.Text = "Ricevi"
            ChkSoloInvio.Visible = False
        Else
            LblInizializza.Text = "Invia tutti i dati e scarica i nuovi giri per il giorno:"
            CmdInizializza.Text = "Invia e" & vbCrLf & "Ricevi"
            ChkSoloInvio.Visible = True
        End If

        ' Without a licence, the checkbox is forced on and locked. Both GetASO calls are guarded
        ' by ChkSoloInvio.Checked, so no route download can start, while CmdAggiorna's send and
        ' GetWork path still runs.
        If Not ModNoleggio.IsRegistered Then
            LblInizializza.Text = "Non sei abilitato a ricevere dati perchè NON hai una licenza valida."
            ' Setting Checked raises ChkSoloInvio_CheckStateChanged (CheckedChanged under Mono), which
            ' changes the button text to "Invia", even when FirstTime set it to "Ricevi".
            ChkSoloInvio.Checked = True
            ChkSoloInvio.Enabled = False
        End If

        myCmbGateway.curCombo = CmbGateway
        ' The saved default gateway key is set as CurKey before the items are added; after the
        ' loop, the helper's SelectedIndex is copied to the control to preselect it.
        myCmbGateway.CurKey = ModNoleggio.MyLocalSettings.DefGateway
        myCmbGateway.Init()
        ' Gateways is walked by one-based index here, but elsewhere it is looked up by the key
        ' string the combo returns.
        For Scan = 1 To ModNoleggio.MyParameters.Gateways.Count
            myCmbGateway.AddItem(ModNoleggio.MyParameters.Gateways(Scan).Etichetta, ModNoleggio.MyParameters.Gateways(Scan).Key)
        Next
        CmbGateway.SelectedIndex = myCmbGateway.SelectedIndex

        myCmbGiorni.curCombo = CmbGiorno
        ' The preselected day comes from GetGiorno, so after 16:59 the next day is offered.
        myCmbGiorni.CurKey = GetGiorno()
        ShowProgress("Giorno selezionato: " & myCmbGiorni.CurKey)
        myCmbGiorni.Init()
        myCmbGiorni.AddItem("Lunedì", "LUN")
        myCmbGiorni.AddItem("Martedì", "MAR")
        myCmbGiorni.AddItem("Mercoledì", "MER")
        myCmbGiorni.AddItem("Giovedì", "GIO")
        myCmbGiorni.AddItem("Venerdì", "VEN")
        myCmbGiorni.AddItem("Sabato", "SAB")
        myCmbGiorni.AddItem("Domenica", "DOM")

        ModNoleggio.MyLocalSettings.Logger.Trace("Sincronizzazione", "Aperta finestra", "G", 0L, "", "")


        CmbGiorno.SelectedIndex = myCmbGiorni.SelectedIndex

        MyLog = New System.Text.StringBuilder
        MyConnect = New md_wsconnect

    End Sub

#End Region


    ''' <summary>
    ''' Returns the three-letter code used as the day combo's key. From 17:00 on, it uses tomorrow:
    ''' Friday 17:05 gives Hour 17 &gt; 16, so one day is added, giving Saturday and "SAB". Friday
    ''' 16:59 gives Hour 16, so the result stays "VEN", and Sunday evening rolls over to "LUN".
    ''' </summary>
    Private Function GetGiorno() As String
        Dim tmpTime As Date
        tmpTime = DateTime.Now
        Dim RetGiorno As String = ""
        tmpTime = System.DateTime.Now
        If System.DateTime.Now.Hour > 16 Then
            tmpTime = tmpTime.AddDays(1)
        End If

        Select Case tmpTime.DayOfWeek
            Case DayOfWeek.Monday
                RetGiorno = "LUN"
            Case DayOfWeek.Tuesday
                RetGiorno = "MAR"
            Case DayOfWeek.Wednesday
                RetGiorno = "MER"
            Case DayOfWeek.Thursday
                RetGiorno = "GIO"
            Case DayOfWeek.Friday
                RetGiorno = "VEN"
            Case DayOfWeek.Saturday
                RetGiorno = "SAB"
            Case DayOfWeek.Sunday
                RetGiorno = "DOM"
        End Select
        Return RetGiorno

    End Function


    ''' <summary>
    ''' Common gate for every request; returns False after showing a message box. TmrOK still
    ''' enabled counts as busy, because it stays on until a tick sees the call, and any call chained
    ''' from it, finish.
    ''' </summary>
    Private Function InitWs() As Boolean

        If MyConnect.isBusy Or TmrOK.Enabled Then
            MsgBox("Il sistema sta elaborando una richiesta precedente")
            Return False
        End If


        If myCmbGateway.Value = "" Then
            MsgBox("E' necessario selezionare un Gateway")
            Return False
        End If


        ' Credentials are those of the default collector (DefEsattore); an empty remote id or an
        ' empty password blocks the connection.
        If MyParameters.Utenti(MyLocalSettings.DefEsattore).RemoteId = "" Or _
           MyParameters.Utenti(MyLocalSettings.DefEsattore).RemotePwd = "" Then
            MsgBox("Questo utente non ha credenziali per collegarsi")
            Return False
        End If

        'Verifica la licenza (per la prima chiamata di sessione)
        If Not Me.swLicenzaVerificata Then
            ControllaStatoLicenza(True) 'Controlla con avviso
            Me.swLicenzaVerificata = True
        End If

        Lstlog.ForeColor = System.Drawing.Color.Black
        MyConnect.CurGateway = MyParameters.Gateways(myCmbGateway.Value)
        ' Each request saves the chosen gateway as the default in the ini file.
        MyLocalSettings.DefGateway = myCmbGateway.Value
        MyLocalSettings.saveFileIni()
        MyLocalSettings.Logger.WriteLog("Inizializzazione WS " & MyConnect.CurGateway.URL & " ")

        ShowProgress("Inizio connessione...")

        CounterWait = 0
        Return True

    End Function

    Private Sub ShowProgress(ByVal Info As String)
        Try
            ' Newest entry goes on top, on a 24-hour clock. DoEvents repaints the list during long
            ' processing, and any error here is ignored.
            Lstlog.Items.Insert(0, Format(System.DateTime.Now, "HH:mm:ss") & " " & Info)
            Application.DoEvents()
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Partial update: sends work with SendWork; when that ends, the tick requests GetWork for the
    ''' selected routes.
    ''' </summary>
    Private Sub CmdAggiorna_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdAggiorna.Click
        If InitWs() Then
            MyWaitProcess = "Invio"
            ShowProgress("Invio dati lavoro alla sede...")
            TmrOK.Enabled = True
            MyConnect.SendWork(GenFileManager.WsSendWorkData, GenFileManager.WsCreateDettaglio)
        End If

    End Sub

    Private Sub CmdInizializza_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdInizializza.Click
        If InitWs() Then
            If MAIN_GetSetting("TRCTMP") > 0 And MyLocalSettings.WorkEndDate = "" Then
                'Ignora questo carico
            End If


            ' The timer is switched on before branching; the only-send branch with nothing pending
            ' turns it off again, because no call is started there.
            TmrOK.Enabled = True
            ' Any pending local job, movement, reading, or unsent message forces a full send
            ' first. New routes are then fetched only from the tick, after that send succeeds.
            If MyJobLocali.Count > 0 Or MyMessage.DaInviare > 0 Or MyJobGuasti.Count > 0 Or MyJobLetture.Count > 0 Or _
                MyJobMovimenti.Count > 0 Or MyJobMove.Count > 0 Or MyJobQrCode.Count > 0 Or MyJobRicambiMove.Count > 0 Or MyJobAttivita.Count > 0 Then
                MyWaitProcess = "Invio"
                ShowProgress("Invio dati lavoro alla sede...")
                MyConnect.SendWorkComplete(GenFileManager.WsSendWorkComplete, GenFileManager.WsCreateDettaglio)
            Else
                If Not ChkSoloInvio.Checked Then
                    MyWaitProcess = "Ricezione"
                    ShowProgress("Ricezione nuovo giro alla sede...")
                    MyConnect.GetASO(myCmbGiorni.Value)
                Else
                    TmrOK.Enabled = False
                    ShowProgress("Nessun dato da inviare")
                    GenFileManager.ResetData()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs only while a call is pending. It checks isBusy on each tick and handles the result once
    ''' per call.
    ''' </summary>
    Private Sub TmrOK_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TmrOK.Tick

        If Not MyConnect.isBusy Then
            ' The timer is stopped before handling the result; cases that start a further call
            ' switch it back on so the next result is also handled.
            TmrOK.Enabled = False
            ShowProgress(MyConnect.WsMessage)

            If Not MyConnect.WsError Then
                Lstlog.ForeColor = System.Drawing.Color.DarkGreen
                Select Case MyConnect.WsAction
                    Case "WsTime"
                        MsgBox("Orario Server: " & MAIN_FormatDataOra(MyConnect.WsCurTime) & " ver:" & MyConnect.WsCurBuild)

                    Case "WsTest"
                        'OK!

                    Case "GetASO"
                        'Interprete risposta GetASO
                        MyLocalSettings.Logger.Trace("Sincronizzazione", "Ricevuto file completo", "G", 0L, "", "")
                        ShowProgress("Processo i nuovi dati.......")
                        ' A fresh file manager parses the received content; its progress events
                        ' appear in the log list through LocalFileManager_OnProcess.
                        Me.LocalFileManager = New md_clsFileManager
                        Me.LocalFileManager.WsGetASO(MyConnect.WsContent)
                        ShowProgress("Operazione completata con successo.")
                        Me.PleaseDoLogin = True

                    Case "GetData"
                        ' OK!
                    Case "SendWorkComplete"
                        MyLocalSettings.Logger.Trace("Sincronizzazione", "Inviato aggiornamento completo", "G", 0L, "", "")
                        GenFileManager.SetWorkSent(1, 2)    'Segno tutto inviato
                        ' After a full send, the spool folder's files and this collector's TR_ XML
                        ' log are deleted and the data is reset, before the new routes are
                        ' requested.
                        GenFileManager.DeleteFilesInPath(GenFileManager.AppPath & "\stuff\spool", "spool")
                        GenFileManager.DeleteFile(GenFileManager.AppPath & "\stuff\log\TR_" & MyLocalSettings.CurEsattore & ".xml")
                        GenFileManager.ResetData()

                        If Not ChkSoloInvio.Checked Then
                            MyWaitProcess = "Ricezione"
                            ShowProgress("Richiedo il nuovo giro alla sede...")
                            TmrOK.Enabled = True
                            MyConnect.GetASO(myCmbGiorni.Value)
                        End If


                    Case "SendWork"
                        GenFileManager.SetWorkSent(1, 2)    'Segno tutto inviato 
                        ' "Inviato aggiornamento parziale"
                        MyLocalSettings.Logger.Trace("Sincronizzazione", "Inviato aggiornamento parziale", "G", 0L, "", "")
                        MyWaitProcess = "Ricezione"
                        ShowProgress("Richiedo aggiornamenti alla sede...")
                        TmrOK.Enabled = True
                        ' The update asks only for the routes currently selected in Giri.
                        MyConnect.GetWork(MyParameters.Giri.GiriSelezionati)

                    Case "GetWork"

                        GenFileManager.WsGetWork(MyConnect.WsContent)
                        ShowProgress("Aggiornamento completato con successo.")
                End Select


            Else
                ' On error, only the colour changes: the server's message has already been shown,
                ' and no further call is chained.
                Lstlog.ForeColor = System.Drawing.Color.Red


            End If
        Else
            ' While the call is running, one waiting line is added on every tick.
            Lstlog.ForeColor = System.Drawing.Color.Black
            ShowProgress(MyWaitProcess & " in attesa di risposta...")
        End If

    End Sub


    ''' <summary>
    ''' The timer is stopped before closing so that no tick handles a result on a closed form.
    ''' DoLogin runs after Close, and any exception is discarded.
    ''' </summary>
    Private Sub MnuBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuBack.Click
        Try
            TmrOK.Enabled = False
            Me.Close()
            If Me.PleaseDoLogin And Not Me.IsFirstTime Then DoLogin(Me)
        Catch ex As Exception

        End Try

    End Sub


    ' Mono raises Popup, not Click, for a menu item that holds subitems.
    Private Sub MnuLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuLog.Click, MnuLog.Popup

        ' Toggles the log between a compact and an enlarged view and stretches it to the bottom
        ' edge. With a client height of 300, Top 40 gives a height of 255; Top 190 gives a height
        ' of 105.
        If Not ShowLog Then
            ShowLog = True
            Lstlog.Top = 40
            MnuLog.Text = "Funzioni"
        Else
            ShowLog = False
            Lstlog.Top = 190
            MnuLog.Text = "Log"
        End If
        Lstlog.Height = Me.ClientSize.Height - Lstlog.Top - 5
    End Sub

    Private Sub MnuOrario_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuOrario.Click
        If InitWs() Then
            MyWaitProcess = "Richiesta orario"
            ShowProgress("Richiesta orario ...")
            TmrOK.Enabled = True
            MyConnect.WsTime()
        End If

    End Sub

    ''' <summary>
    ''' Does nothing when no gateway is selected.
    ''' </summary>
    Private Sub MnuInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuInfo.Click
        If myCmbGateway.Value = "" Then
            Exit Sub
        End If
        Dim Tmp As md_clsGateway = MyParameters.Gateways(myCmbGateway.Value)
        MsgBox("Gateway: " & Tmp.Etichetta & vbCrLf & "Indirizzo: " & Tmp.URL, MsgBoxStyle.Information)
    End Sub

    ''' <summary>
    ''' Handles both events so that the button label matches the checkbox on either runtime,
    ''' including when the checkbox is set from code in AttivaForm.
    ''' </summary>
    Private Sub ChkSoloInvio_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChkSoloInvio.CheckStateChanged, ChkSoloInvio.CheckedChanged
        If ChkSoloInvio.Checked Then
            CmdInizializza.Text = "Invia"
        Else
            CmdInizializza.Text = "Invia e" & vbCrLf & "Ricevi"
        End If

    End Sub

    Private Sub LocalFileManager_OnProcess(ByVal Funzione As String, ByVal FriendlyMessage As String) Handles LocalFileManager.OnProcess
        ShowProgress(" -> " & FriendlyMessage & " ...")

    End Sub

    ''' <summary>
    ''' Saves the selected gateway as the default without contacting it; any exception is discarded.
    ''' </summary>
    Private Sub MnuPredefinito_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuPredefinito.Click
        Try
            MyConnect.CurGateway = MyParameters.Gateways(myCmbGateway.Value)
            MyLocalSettings.DefGateway = myCmbGateway.Value
            MyLocalSettings.saveFileIni()
        Catch ex As Exception

        End Try

    End Sub
End Class
