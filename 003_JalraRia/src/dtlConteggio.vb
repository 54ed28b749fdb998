' Records a coin count for one machine at a venue, either typed by hand or read from a serial coin
' counter driven through the creom protocol object. AttivaForm must run first: it sets the keys
' and ids that CAMPI_Set uses to fill the machine and value-type combos. cmdON opens the port and
' sends a status request. Replies reach DataReceived through the port event or the 100 ms poll; it
' reassembles and parses them, sets creom_ready and fills the 1, 2 and 0.5 totals. BUTTON_Set
' mirrors creom_ready on the controls, cmdIncasso writes the total onto machine or venue records,
' and cmdSalva turns the three totals into entries in MyJobSacchi.
Imports System.IO.Ports
Public Class dtlConteggio
    Private Declare Sub Sleep Lib "coredll.dll" (ByVal dwMilliseconds As Long)

    ''' <summary>
    ''' The text box the on-screen keyboard is editing; ShowKeyBoard sets it and
    ''' MyNumKeyB_KeyboardKeyUp edits its Text.
    ''' </summary>
    Private ActiveControl As Control
    Private KeyLocale As String
    Private KeyApparecchio As String
    Private LocaleId As Long
    Private ApparecchioID As Long
    Private ApparecchioTipo As String
    ''' <summary>
    ''' Key of the value-type entry to preselect; AttivaForm sets it to "AINC" before CAMPI_Set
    ''' reads it.
    ''' </summary>
    Private TipoValore As String
    Private MyCmbAwpUtility As New ComboApparecchioUtility
    Private myCmbTipoUti As New ComboGenericaUtility



    'serial
    Private WithEvents serialPort As New SerialPort
    Private creom As New ClsCreom_XL4_protocol
    ''' <summary>
    ''' True once the port is open and a status request has been written; the status reply (command
    ''' 10) confirms or clears it, and BUTTON_Set and the GotFocus handlers read it.
    ''' </summary>
    Private creom_ready As Boolean
    ''' <summary>
    ''' 1 while the device is active (set in BUTTON_Set), reset to 0 whenever a total box loses
    ''' focus; each saved sack copies it into Automatico.
    ''' </summary>
    Private ConteggioAutomatico As Byte
    ' Bytes of a reply that has not yet arrived whole.
    Private rxBuffer() As Byte = New Byte() {}

    ''' <summary>
    ''' An empty machine key leaves ApparecchioID and ApparecchioTipo unchanged (0 and Nothing on a
    ''' fresh form) before CAMPI_Set passes them to the machine combo.
    ''' </summary>
    Public Sub AttivaForm(ByVal l_localeKey As String, ByVal l_apparecchioKey As String)
        KeyLocale = l_localeKey
        KeyApparecchio = l_apparecchioKey
        TipoValore = "AINC"
        LocaleId = MyJobLocali(KeyLocale).IdDb
        If KeyApparecchio <> "" Then
            ApparecchioID = MyJobLocali(KeyLocale).Apparecchi(KeyApparecchio).IdDb
            ApparecchioTipo = MyJobLocali(KeyLocale).Apparecchi(KeyApparecchio).Categoria
        End If
        CAMPI_Set()
        BUTTON_Set()
    End Sub

    ''' <summary>
    ''' The six value-type keys added here drive the Select Case in cmdIncasso and are stored in
    ''' each sack. CurKey is set before Init, and SelectedIndex is read only after all items are
    ''' added, so the utility can match the key.
    ''' </summary>
    Private Sub CAMPI_Set()
        MyCmbAwpUtility.curIamgeLst = ImgApparecchi
        MyCmbAwpUtility.curCombo = cmbApparecchio
        MyCmbAwpUtility.Apparecchi = MyJobLocali(KeyLocale).Apparecchi
        MyCmbAwpUtility.CurApparecchioId = ApparecchioID
        MyCmbAwpUtility.CurApparecchioTipo = ApparecchioTipo
        MyCmbAwpUtility.Fill()
        cmbApparecchio.SelectedIndex = MyCmbAwpUtility.selectedIndex

        myCmbTipoUti.CurKey = TipoValore
        myCmbTipoUti.curCombo = CmbTipoAcconto
        myCmbTipoUti.Init()
        myCmbTipoUti.AddItem("Incasso reale", "AINC")
        myCmbTipoUti.AddItem("Acconto", "AACC")
        myCmbTipoUti.AddItem("Cassa Hopper", "AHOP")
        myCmbTipoUti.AddItem("Refill Eff.", "AREE")
        myCmbTipoUti.AddItem("Refill Rec.", "AREC")
        myCmbTipoUti.AddItem("Acconto Locale", "LACC")
        CmbTipoAcconto.SelectedIndex = myCmbTipoUti.SelectedIndex

        txtLocale.Text = MyJobLocali(KeyLocale).Nome

    End Sub

    ''' <summary>
    ''' With the device active, the command buttons are enabled, the totals and piece counts become
    ''' read-only because replies fill them, and the bag option is locked; otherwise the reverse.
    ''' Each state change ends with a call here.
    ''' </summary>
    Private Sub BUTTON_Set()
        cmdLeggi.Enabled = creom_ready
        cmdPrint.Enabled = creom_ready
        cmdStart.Enabled = creom_ready
        cmdStop.Enabled = creom_ready
        If creom_ready Then
            cmdON.Text = "OFF"
            ConteggioAutomatico = 1
        Else
            cmdON.Text = "ON"
        End If

        tot_1.ReadOnly = creom_ready
        tot_2.ReadOnly = creom_ready
        tot_50.ReadOnly = creom_ready

        txtPz1e.ReadOnly = creom_ready
        txtPz2e.ReadOnly = creom_ready
        txtPz50x.ReadOnly = creom_ready

        chkBorse.Enabled = Not creom_ready
    End Sub


    ''' <summary>
    ''' Val reads only the leading number, so an empty or non-numeric box counts as 0. Example:
    ''' tot_2 "3", tot_1 "4", tot_50 "5" gives 6 + 4 + 2.5 = 12.5.
    ''' </summary>
    Private Sub TOTALE_Set()
        txtTot.Text = Val(tot_2.Text) * 2 + Val(tot_1.Text) + Val(tot_50.Text) * 0.5
    End Sub

    ''' <summary>
    ''' A quantity below 1 creates no sack, so a blank or zero total is skipped. IdLocale drops the
    ''' first character of KeyLocale, so "X12" becomes 12. Each sack takes a fresh progressive
    ''' number from the settings.
    ''' </summary>
    Private Sub SAVE_Sacco(ByVal Importo As Double, ByVal Quantita As Integer)
        If Quantita < 1 Then Exit Sub
        Dim l_nuovoSacco As New md_clsSacco
        l_nuovoSacco.IdLocale = Val(Mid(KeyLocale, 2))
        l_nuovoSacco.IdApparecchio = MyCmbAwpUtility.ApparecchioId()
        l_nuovoSacco.TipoApparecchio = MyCmbAwpUtility.ApparecchioCategoria()
        l_nuovoSacco.Etichetta = MyCmbAwpUtility.ApparecchioNome()
        l_nuovoSacco.TipoValore = myCmbTipoUti.Value()
        l_nuovoSacco.ImportoUnitario = Importo
        l_nuovoSacco.Quantità = Quantita
        l_nuovoSacco.Progressivo = MyLocalSettings.getNextProgessivo
        l_nuovoSacco.Automatico = ConteggioAutomatico
        l_nuovoSacco.NomeLocale = txtLocale.Text
        MyJobSacchi.Add(l_nuovoSacco)
    End Sub

    ''' <summary>
    ''' Always returns True. The Double from Val is converted to the Integer parameter with
    ''' rounding, so "2.6" saves 3 sacks.
    ''' </summary>
    Private Function SAVE_data() As Boolean
        SAVE_Sacco(1, Val(tot_1.Text))
        SAVE_Sacco(2, Val(tot_2.Text))
        SAVE_Sacco(0.5, Val(tot_50.Text))
        Return True
    End Function

    ''' <summary>
    ''' Runs either from the port event, which is redirected to the UI thread, or directly from the
    ''' poll timer. Each run appends the waiting bytes to rxBuffer and processes one whole reply.
    ''' </summary>
    Private Sub DataReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles serialPort.DataReceived
        ' The port raises this on its own thread; the reply is then read on the UI thread, as
        ' the poll below reads it.
        If Me.InvokeRequired Then
            ' TmrRicevi_Tick rechecks IsOpen and BytesToRead before calling back here, so if the
            ' poll has already drained the bytes, this call reads nothing.
            Me.BeginInvoke(New EventHandler(AddressOf TmrRicevi_Tick), Me, EventArgs.Empty)
            Exit Sub
        End If

        Dim cCheck As Integer
        Dim l_data As Integer = serialPort.BytesToRead
        ' Sized for the held partial bytes plus everything now waiting. Example: 3 held and 5
        ' waiting gives 8 bytes, of which indices 3 to 7 are read from the port.
        Dim txPacket(rxBuffer.Length + l_data - 1) As Byte
        rxBuffer.CopyTo(txPacket, 0)
        For cCheck = rxBuffer.Length To txPacket.Length - 1
            txPacket(cCheck) = CType(serialPort.ReadByte, Byte)
        Next
        ' Byte 1 is the reply's length. A reply split across receive events waits for the rest.
        rxBuffer = txPacket
        ' Example: byte 1 is 12 and only 8 bytes have arrived, so all 8 stay in rxBuffer; the next
        ' event brings 4 more, and the 12-byte packet goes on to parsing.
        If txPacket.Length < 2 OrElse txPacket.Length < txPacket(1) Then Exit Sub
        ' The buffer is emptied before parsing, so a packet that fails to parse is not carried
        ' into the next reply.
        rxBuffer = New Byte() {}

        If creom.parsePacket(txPacket) Then
            ' Byte 2 holds the command code, which selects how the fields creom extracted are
            ' used.
            Dim l_command As Byte = txPacket(2)
            Select Case l_command
                ' Status reply: any fault clears readiness, and only a status of 1 sets it.
                ' BUTTON_Set then refreshes the controls either way.
                Case 10
                    If creom.deviceFault <> 0 Then
                        ShowProgress("errore device " & creom.lastError, True)
                        creom_ready = False
                    Else
                        If creom.deviceStatus = 1 Then
                            creom_ready = True
                            ShowProgress("Device OK", False)
                        Else
                            creom_ready = False
                            ShowProgress("Device KO " & creom.deviceStatus, True)
                        End If
                    End If
                    BUTTON_Set()
                ' These replies only acknowledge a command; a deviceAck of 0 means accepted.
                Case 11, 13, 49, 15, 53, 65, 96

                    If creom.deviceAck = 0 Then
                        ShowProgress("Comando accettato OK", False)
                    Else
                        ShowProgress("Comando non accettato " & creom.deviceAck, True)
                    End If
                ' Count replies copy the device's per-coin counts into the totals. TOTALE_Set runs
                ' even on a refusal, so the total reflects whatever the boxes hold.
                Case 16, 48
                    If creom.deviceAck = 0 Then
                        tot_2.Text = creom.coin_2_00
                        tot_1.Text = creom.coin_1_00
                        tot_50.Text = creom.coin_0_50
                        ShowProgress("Acquisito importo", False)
                    Else
                        ShowProgress("Comando non accettato " & creom.deviceAck, True)
                    End If
                    TOTALE_Set()
                Case 17
                    If creom.deviceAck = 0 Then
                        tot_2.Text = creom.coin_2_00
                        tot_1.Text = creom.coin_1_00
                        tot_50.Text = creom.coin_0_50
                        ShowProgress("Acquisito importo", False)
                    Else
                        ShowProgress("Comando non accettato " & creom.deviceAck, True)
                    End If
                    TOTALE_Set()
                Case 64
                    If creom.deviceAck = 0 Then
                        ShowProgress("DATA CORRENTE: " & creom.coinDate, False)
                    Else
                        ShowProgress("Comando non acettato " & creom.deviceAck, True)
                    End If
            End Select

        Else
            ShowProgress("Errore di parsing del pacchetto " & creom.deviceAck, True)
        End If

    End Sub

    ' Mono never raises SerialPort.DataReceived, so an open port is polled for it.
    Private WithEvents TmrRicevi As New Timer With {.Interval = 100}
    ''' <summary>
    ''' The timer switches itself off once the port is closed, so polling ends after cmdON closes
    ''' it. BeginInvoke from DataReceived also lands here.
    ''' </summary>
    Private Sub TmrRicevi_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles TmrRicevi.Tick
        TmrRicevi.Enabled = serialPort.IsOpen
        If serialPort.IsOpen AndAlso serialPort.BytesToRead > 0 Then DataReceived(serialPort, Nothing)
    End Sub

    ''' <summary>
    ''' DoEvents lets the list repaint during long sequences such as bag programming. Only isError
    ''' decides logging, and some progress steps (activation, bag setup) pass True, so they are
    ''' logged too. Any exception here is swallowed so reporting never stops the caller.
    ''' </summary>
    Private Sub ShowProgress(ByVal Info As String, ByVal isError As Boolean)
        Try
            ' Newest messages go on top. "HH" gives a 24-hour clock.
            Lstlog.Items.Insert(0, Format(Date.Now, "HH:mm:ss") & " " & Info)
            Application.DoEvents()
            If isError Then
                MyLocalSettings.Logger.WriteLog("Conteggio: Errore durante " & Info)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Toggles the device. When active, it sends a reset if creom can build one, then closes the
    ''' port and clears readiness. When inactive, it opens the port, requests status and optionally
    ''' programs the bags.
    ''' </summary>
    Private Sub cmdON_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdON.Click
        If creom_ready Then
            Try
                If creom.sendCmd_ResetDevice Then
                    ShowProgress("Reset dispositivo ", False)
                    ' Each creom sendCmd_ call builds a packet into txPacket and returns False
                    ' with lastError set when it cannot; the packet is written only on success.
                    serialPort.Write(creom.txPacket, 0, creom.txPacket.Length)
                Else
                    ShowProgress("Errore Reset dispositivo " & creom.lastError, True)

                End If
                ShowProgress("Chiusura porta seriale", False)
                serialPort.Close()
                creom_ready = False
            Catch ex As Exception
            End Try
        Else
            Try
                ShowProgress("Attivazione dispositivo su porta " & MyLocalSettings.PortaContadividi, True)
                With serialPort
                    ' Example: a setting of 3 opens "COM3" at 9600 baud, 8 data bits, no parity,
                    ' one stop bit, no handshake.
                    .PortName = "COM" & MyLocalSettings.PortaContadividi
                    .BaudRate = 9600
                    .Parity = Parity.None
                    .DataBits = 8
                    .StopBits = StopBits.One
                    .Handshake = Handshake.None
                End With

                serialPort.Open()
                ' Polling starts as soon as the port opens so the status reply is picked up.
                TmrRicevi.Enabled = True

                If creom.sendCmd_StatusCommandRequest Then
                    serialPort.Write(creom.txPacket, 0, creom.txPacket.Length)
                    ' Readiness is set when the request is written, before any reply; the command
                    ' 10 reply can still clear it.
                    creom_ready = True
                    ShowProgress("Inzializzazione dispositivo ", True)

                Else
                    ShowProgress("Errore inzializzazione: " & creom.lastError, True)
                    creom_ready = False
                End If

                ' Bags are programmed only when the option is checked, using the piece counts
                ' typed in txtPz1e, txtPz2e and txtPz50x, paired with the first arguments 2, 4 and
                ' 3 as shown.
                If chkBorse.Checked Then
                    ShowProgress("Inzializzazione borse", True)

                    If creom.sendCmd_ProgramCoinsForBag(2, Val(txtPz1e.Text)) Then
                        serialPort.Write(creom.txPacket, 0, creom.txPacket.Length)
                    Else
                        ShowProgress("Borsa da 1 non settata", True)
                    End If
                    ' The one-second pause blocks the UI thread, so replies arriving meanwhile are
                    ' read only after the sequence ends.
                    Sleep(1000)
                    If creom.sendCmd_ProgramCoinsForBag(4, Val(txtPz2e.Text)) Then
                        serialPort.Write(creom.txPacket, 0, creom.txPacket.Length)
                    Else
                        ShowProgress("Borsa da 2 non settata", True)
                    End If
                    Sleep(1000)
                    If creom.sendCmd_ProgramCoinsForBag(3, Val(txtPz50x.Text)) Then
                        serialPort.Write(creom.txPacket, 0, creom.txPacket.Length)
                    Else
                        ShowProgress("Borsa da 50 cent non settata", True)
                    End If

                End If
            Catch ex As Exception
                ' The port can stay open after a failure here; the Closed handler closes it when
                ' the form closes.
                ShowProgress("Errore inzializzazione: " & Err.Description, True)
                creom_ready = False
            End Try

        End If

        ' Runs in both branches so the buttons and cmdON's label match the new creom_ready.
        BUTTON_Set()
    End Sub


    ''' <summary>
    ''' Like cmdStop, cmdLeggi and cmdPrint, it only writes the request; the reply and its outcome
    ''' are shown by DataReceived.
    ''' </summary>
    Private Sub cmdStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStart.Click
        If creom.sendCmd_StartCounting Then
            ShowProgress("Attivazione conteggio", False)
            serialPort.Write(creom.txPacket, 0, creom.txPacket.Length)
        Else
            ShowProgress("Errore in avvio conteggio: " & creom.lastError, True)
        End If
    End Sub

    Private Sub cmdStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStop.Click
        If creom.sendCmd_StopCounting Then
            ShowProgress("Blocco conteggio", False)
            serialPort.Write(creom.txPacket, 0, creom.txPacket.Length)
        Else
            ShowProgress("Errore in blocco conteggio: " & creom.lastError, True)
        End If
    End Sub

    Private Sub cmdLeggi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLeggi.Click
        If creom.sendCmd_TotalNumberOfCoinsWithDate(0) Then
            ShowProgress("Leggo conteggio", False)
            serialPort.Write(creom.txPacket, 0, creom.txPacket.Length)
        Else
            ShowProgress("Errore in lettura conteggio: " & creom.lastError, True)
        End If

    End Sub

    Private Sub cmdPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrint.Click
        If creom.sendCmd_Print Then
            ShowProgress("Stampo conteggio", False)
            serialPort.Write(creom.txPacket, 0, creom.txPacket.Length)
        Else
            ShowProgress("Errore in stampa conteggio: " & creom.lastError, True)
        End If

    End Sub

    ''' <summary>
    ''' Index 0 counts as no selection. l_apparecchio starts as a new object so every case can run
    ''' without a real machine, and problems accumulate in l_msg.
    ''' </summary>
    Private Sub cmdIncasso_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdIncasso.Click
        Try
            Dim l_msg As String = ""
            Dim l_apparecchio As New md_clsApparecchio
            Dim l_select As Integer = cmbApparecchio.SelectedIndex
            If l_select > 0 Then
                l_apparecchio = MyJobLocali(KeyLocale).Apparecchi(l_select)
            Else
                l_msg = "Nessun apparecchio selezionato!" & vbCrLf
            End If

            Select Case myCmbTipoUti.Value
                Case "AINC"
                    If l_apparecchio.Progressivo Then
                        ' Scarto is the expected takings minus the counted total. Example:
                        ' IncassoConScarto 100 and a total of 95 give 5.
                        l_apparecchio.Scarto = l_apparecchio.IncassoConScarto - MAIN_GetNumber(txtTot.Text)
                        l_apparecchio.DisplayCassetto = MAIN_GetNumber(txtTot.Text)
                        l_apparecchio.SetOn()
                    Else
                        l_msg = l_msg & "Apparecchio non ancora incassato"
                    End If

                Case "AACC"
                    l_apparecchio.Acconti.AddIfNotExist("N").Importo = MAIN_GetNumber(txtTot.Text)
                    l_apparecchio.SetOn()
                Case "AHOP"
                    l_apparecchio.DisplaySaldoHopper = MAIN_GetNumber(txtTot.Text)
                    l_apparecchio.SetOn()
                Case "AREE"
                    l_apparecchio.RefillSocieta = MAIN_GetNumber(txtTot.Text)
                    l_apparecchio.SetOn()
                Case "AREC"
                    ' A recovered refill is stored as a negative amount, so a total of 20 gives
                    ' -20.
                    l_apparecchio.RefillSocieta = MAIN_GetNumber(txtTot.Text) * (-1)
                    l_apparecchio.SetOn()
                Case "LACC"
                    MyJobLocali(KeyLocale).Acconti.AddIfNotExist("N").Importo = MAIN_GetNumber(txtTot.Text)
                    ' Clearing l_msg lets a venue advance succeed even with no machine selected.
                    l_msg = ""
            End Select

            If l_msg = "" Then
                MsgBox("Operazione effettuata", MsgBoxStyle.Exclamation, "JalraRia")
                ' The work file is saved only when the venue reports a change.
                If MyJobLocali(KeyLocale).SomeThingAsChanged Then
                    GenFileManager.SaveFileWork("Conteggio")
                End If
            Else
                MsgBox(l_msg, MsgBoxStyle.Information, "JalraRia")
            End If
        Catch ex As Exception
            ' Any exception, such as a bad machine index, ends with this generic message and no
            ' save.
            MsgBox("Operazione non completata", MsgBoxStyle.Critical, "JalraRia")
        End Try

    End Sub


    Private Sub cmdAnnulla_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAnnulla.Click
        Me.Close()
    End Sub

    Private Sub dtlConteggio_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        ' Annulla and Salva leave the port free whether or not the device was switched off.
        If serialPort.IsOpen Then serialPort.Close()
    End Sub

    Private Sub cmdSalva_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSalva.Click
        ' SAVE_data always returns True, so the form always closes and the Closed handler releases
        ' the port.
        If SAVE_data() Then
            Me.Close()
        End If
    End Sub


    Private Sub dtlConteggio_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Try
            BasePanel.Width = Me.ClientSize.Width - 2
            BasePanel.Height = Me.ClientSize.Height - 2

            ' Leaves room for two rows of buttons and a 6-pixel gap. Example: client height 300
            ' with 30-pixel buttons gives 300 - 2 - 60 - 6 = 232.
            BasePanel.Height = Me.ClientSize.Height - 2 - (cmdSalva.Height + cmdStart.Height) - 6
            cmdStart.Top = BasePanel.Bottom + 2
            cmdStop.Top = BasePanel.Bottom + 2
            cmdLeggi.Top = BasePanel.Bottom + 2
            cmdPrint.Top = BasePanel.Bottom + 2

            cmdON.Top = cmdStart.Bottom + 1
            cmdAnnulla.Top = cmdStart.Bottom + 1
            cmdSalva.Top = cmdStart.Bottom + 1

            ' The combo and text fields end 22 pixels inside the panel's right edge.
            Dim l_w As Integer = BasePanel.Width - 22

            cmbApparecchio.Width = l_w - cmbApparecchio.Left
            txtLocale.Width = l_w - txtLocale.Left
            CmbTipoAcconto.Width = l_w - CmbTipoAcconto.Left
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Places the keypad right-aligned under the control, moved to 2 pixels from the left if it
    ''' would go past the edge. A lone "0" is cleared so typing starts fresh.
    ''' </summary>
    Private Sub ShowKeyBoard(ByRef CurControl As Control)
        MyNumKeyB.Top = CurControl.Bottom + 2
        MyNumKeyB.Left = CurControl.Left + CurControl.Width - MyNumKeyB.Width
        If MyNumKeyB.Left <= 0 Then MyNumKeyB.Left = 2
        ActiveControl = CurControl
        If ActiveControl.Text = "0" Then
            ActiveControl.Text = ""
        End If
        MyNumKeyB.Visible = True
        BasePanel.UpdateLayout()
        BasePanel.ScrollControlIntoView(MyNumKeyB)
    End Sub

    Private Sub tot_1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tot_1.GotFocus
        ' The keypad opens only when the device is off, since the totals are read-only while it is
        ' active.
        If Not creom_ready Then
            ShowKeyBoard(tot_1)
        End If
    End Sub

    Private Sub tot_2_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tot_2.GotFocus
        If Not creom_ready Then
            ShowKeyBoard(tot_2)
        End If
    End Sub

    Private Sub tot_50_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tot_50.GotFocus
        If Not creom_ready Then
            ShowKeyBoard(tot_50)
        End If
    End Sub

    ''' <summary>
    ''' Leaving a total box marks the count as manual even if nothing was edited, and recomputes the
    ''' total.
    ''' </summary>
    Private Sub tot_1_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tot_1.LostFocus
        MyNumKeyB.Visible = False
        ConteggioAutomatico = 0
        TOTALE_Set()
    End Sub

    Private Sub tot_2_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tot_2.LostFocus
        MyNumKeyB.Visible = False
        ConteggioAutomatico = 0
        TOTALE_Set()
    End Sub

    Private Sub tot_50_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tot_50.LostFocus
        MyNumKeyB.Visible = False
        ConteggioAutomatico = 0
        TOTALE_Set()
    End Sub


    ''' <summary>
    ''' Unlike the total boxes, the piece-count boxes open the keypad whatever the device state.
    ''' </summary>
    Private Sub txtPz2e_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPz2e.GotFocus
        ShowKeyBoard(txtPz2e)
    End Sub

    Private Sub txtPz1e_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPz1e.GotFocus
        ShowKeyBoard(txtPz1e)
    End Sub


    Private Sub txtPz50x_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPz50x.GotFocus
        ShowKeyBoard(txtPz50x)

    End Sub

    Private Sub txtPz2e_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPz2e.LostFocus
        MyNumKeyB.Visible = False
    End Sub

    Private Sub txtPz1e_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPz1e.LostFocus
        MyNumKeyB.Visible = False
    End Sub

    Private Sub txtPz50x_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPz50x.LostFocus
        MyNumKeyB.Visible = False
    End Sub

    ''' <summary>
    ''' "C" clears the box, and "CE" drops the last character, so "123" becomes "12". SelectionStart
    ''' is set late-bound so the caret goes to the end of any control type. "OK" hides the keypad
    ''' and recomputes the total.
    ''' </summary>
    Private Sub MyNumKeyB_KeyboardKeyUp(ByVal sender As Object, ByVal e As Renvaren.Controls.Keyboard.KeyPressedEventArgs) Handles MyNumKeyB.KeyboardKeyUp
        If e.Key.Text = "C" Then
            ActiveControl.Text = ""
        End If
        If e.Key.Text = "CE" Then
            If Len(ActiveControl.Text) > 1 Then
                ActiveControl.Text = Strings.Left(ActiveControl.Text, Len(ActiveControl.Text) - 1)
                CallByName(ActiveControl, "SelectionStart", CallType.Let, ActiveControl.Text.Length)
            Else
                ActiveControl.Text = ""
            End If
        End If
        If e.Key.Text = "OK" Then
            MyNumKeyB.Visible = False
            TOTALE_Set()
        End If
    End Sub
End Class
