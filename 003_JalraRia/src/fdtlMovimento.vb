''' <summary>
''' Edits one cash movement (deposit, cash fund, expense or fund use) in a modal form. AttivaForm
''' sets the title, the causale label and which amount shortcut menu is enabled according to the
''' movement type, then stores the movement. It fills the two combo helpers in CAMPI_Set before
''' CAMPI_Load copies values into the controls, and then shows the dialog. Saving goes through
''' CAMPI_Save, which writes the controls back onto CurMovimento, adds new movements to
''' MyJobMovimenti, recomputes the cash balance and saves the work file. An on-screen numeric keypad
''' edits whichever control ActiveControl last pointed to.
''' </summary>
Public Class fdtlMovimento

    Dim CurMovimento As md_clsMovimento
    Dim MyCmLocali As New ComboLocaliUtility
    Dim MyCmdParUtility As New ComboParametriUtility
    Dim ActiveControl As Windows.Forms.Control

    Public Sub AttivaForm(ByRef curMov As md_clsMovimento, Optional ByVal CurLocaleId As Long = 0)
        ' Both shortcut menus are switched off first so that only the one matching the type is
        ' turned on below; a type code outside V, P, S, U leaves both off and the title and label
        ' unchanged.
        MnuUtilizzo.Enabled = False
        MnuVersamento.Enabled = False
        'Vedi quali campi abilitare
        Select Case curMov.Tipo
            Case "V" 'Versamento
                Me.Text = "Versamento"
                LblCausale.Text = "Banca"
                MnuVersamento.Enabled = True
            Case "P" 'Pass-cassa
                Me.Text = "Fondo Cassa"
                LblCausale.Text = "Causale"
            Case "S" 'Spesa
                Me.Text = "Spesa"
                LblCausale.Text = "Causale"
            Case "U" 'Utilizzo Cassa
                Me.Text = "Utilizzo Fondo"
                LblCausale.Text = "Causale"
                MnuUtilizzo.Enabled = True
        End Select

        'Assegna questo movimento
        CurMovimento = curMov

        'Campi
        CAMPI_Set()
        ' Must follow CAMPI_Set, because CAMPI_Load reads selectedIndex from the combo helpers
        ' that CAMPI_Set has just filled from the movement's ids.
        CAMPI_Load()
        'Trace
        MyLocalSettings.Logger.Trace("Scheda " & Me.Text, "Aperta la scheda di " & CurMovimento.Descrizione & " del " & CurMovimento.Data, "G", 0, "", "")

        Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default


        'Visualizza come modale
        Me.ShowDialog()
    End Sub

    ''' <summary>
    ''' Gives each combo helper its target control and current id before Fill; the causale list is
    ''' also given the movement type and "(Indicare)" as the text passed to Fill.
    ''' </summary>
    Private Sub CAMPI_Set()
        'Campo Locale
        MyCmLocali.curCombo = Me.cmbLocale
        MyCmLocali.CurLocaleID = CurMovimento.IdLocale
        MyCmLocali.Fill()

        'Combo causale
        MyCmdParUtility.curCombo = Me.CmbCausale
        MyCmdParUtility.CurValue = CurMovimento.IdCausale
        MyCmdParUtility.TipoCausale = CurMovimento.Tipo
        MyCmdParUtility.Fill("(Indicare)")
    End Sub

    Private Sub CAMPI_Load()
        ' Data is held as text in the form CAMPI_Save writes (yyyyMMddHHmm), so it is converted by
        ' MAIN_FormatData before the picker takes it.
        DtpData.Value = MAIN_FormatData(CurMovimento.Data)
        'Campo Locale
        cmbLocale.SelectedIndex = MyCmLocali.selectedIndex
        'Causale
        CmbCausale.SelectedIndex = MyCmdParUtility.selectedIndex

        'Descrizione
        txtDescrizione.Text = CurMovimento.Descrizione

        'Importo
        txtImporto.Text = CurMovimento.Importo

        'Riferimento
        TxtRiferimento.Text = CurMovimento.Riferimento
    End Sub

    ''' <summary>
    ''' Returns False without touching the movement when a fund use has no locale; otherwise copies
    ''' every field back, marks it for sending, logs, updates the balance and saves. The caller
    ''' closes the form only on True.
    ''' </summary>
    Private Function CAMPI_Save() As Boolean
        With CurMovimento
            'Controllo se il Locale manca ed il tipo è utilizzo allora errore perchè non è possibile recuperare dal fondo cassa
            If MyCmLocali.LocaleId = 0 And .Tipo = "U" Then
                MsgBox("L'utilizzo del fondo è ammesso solo se collegato ad un locale", MsgBoxStyle.Exclamation)
                Return False
            End If

            .IdLocale = MyCmLocali.LocaleId
            .Descrizione = txtDescrizione.Text
            .Importo = MAIN_GetNumber(txtImporto.Text)
            .IdCausale = MyCmdParUtility.Value
            ' Stored as twelve digits: four for the year, then two each for month, day, hour and
            ' minute, with no seconds.
            .Data = Format(DtpData.Value, "yyyyMMddHHmm")
            .Riferimento = TxtRiferimento.Text

            ' An empty description falls back to the text shown in the causale combo.
            If .Descrizione = "" Then .Descrizione = CmbCausale.Text
            'Impostazioni vari
            .ToSend = 1
        End With

        'Se è un nuovo elemento
        If CurMovimento.Key = "" Then
            ' An empty Key marks a movement not yet in the list: it gets the next progressive
            ' number and is added to MyJobMovimenti. An existing movement is only logged as
            ' modified.
            CurMovimento.Progressivo = MyLocalSettings.getNextProgessivo
            MyJobMovimenti.Add(CurMovimento)
            MyLocalSettings.Logger.Trace(Me.Text, "Inserito nuovo", "I", CurMovimento.Progressivo, CurMovimento.Importo, "")
        Else
            MyLocalSettings.Logger.Trace(Me.Text, "Modifica elemento", "M", CurMovimento.Progressivo, CurMovimento.Importo, "")
        End If

        'Aggiorna le somme
        AggiornaSaldoCassa()

        'Salvo
        GenFileManager.SaveFileWork("Salvataggio movimento")
        Return True
    End Function

    Private Sub fMovimento_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.LblDataApertura.ForeColor = Tema.LabelColor
        Me.LblDescrizione.ForeColor = Tema.LabelColor
        Me.LblLocale.ForeColor = Tema.LabelColor
        Me.LblCausale.ForeColor = Tema.LabelColor
        Me.LblImporto.ForeColor = Tema.LabelColor
        'bottoni
        cmdAnnulla.BackColor = Tema.ButtonColor
        cmdAnnulla.BorderColor = Tema.ButtonColor
    End Sub

    ''' <summary>
    ''' Fits the scrolling panel to the client area and puts the buttons under it. For example, a
    ''' 240x320 client area with 30 px buttons gives a 238x284 panel (320-2-30-4), and the buttons'
    ''' Top is the panel's Bottom plus 2. Any exception is swallowed.
    ''' </summary>
    Private Sub fMovimento_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try

            'Ridimensiono il panel per scorrere
            Me.BasePanel.Width = Me.ClientSize.Width - 2
            Me.BasePanel.Height = Me.ClientSize.Height - 2 - Me.cmdSalva.Height - 4

            Me.cmdSalva.Top = Me.BasePanel.Bottom + 2
            Me.cmdAnnulla.Top = Me.BasePanel.Bottom + 2

            ' Field right edges stop 22 px inside the panel; with a 238 px panel CurWidth is 216,
            ' so a combo at Left 80 becomes 136 wide.
            Dim CurWidth As Integer = Me.BasePanel.Width - 22
            Me.DtpData.Width = CurWidth - Me.DtpData.Left
            Me.cmbLocale.Width = CurWidth - Me.cmbLocale.Left
            Me.txtDescrizione.Width = CurWidth - Me.txtDescrizione.Left
            Me.CmbCausale.Width = CurWidth - Me.CmbCausale.Left
        Catch ex As Exception
        End Try
    End Sub

    Private Sub cmdSalva_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSalva.Click
        If CAMPI_Save() Then Me.Close()
    End Sub

    Private Sub cmdAnnulla_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAnnulla.Click
        Me.Close()
    End Sub

    Private Sub MnuUscita_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuUscita.Click
        DoExit()
    End Sub

    Private Sub MnuBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuBack.Click
        Me.Close()
    End Sub

    Private Sub txtDescrizione_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDescrizione.GotFocus
        ' MyInput is enabled only while one of the two free-text boxes has focus.
        MyInput.Enabled = True
    End Sub

    Private Sub txtDescrizione_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDescrizione.LostFocus
        MyInput.Enabled = False
    End Sub

    Private Sub TxtRiferimento_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtRiferimento.GotFocus
        MyInput.Enabled = True
    End Sub

    Private Sub TxtRiferimento_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtRiferimento.LostFocus
        MyInput.Enabled = False
    End Sub

    Private Sub txtImporto_ButtonClick(ByVal sender As Object, ByVal e As Renvaren.Controls.CommonControls.TouchTextBoxButtonEventArgs) Handles txtImporto.ButtonClick
        ' The text box button toggles the keypad.
        If MyNumKeyB.Visible Then
            HideKeyBoard()
        Else
            ShowKeyBoard(Me.txtImporto)
        End If
    End Sub

    Private Sub txtImporto_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtImporto.GotFocus
        If MyLocalSettings.AutoShowNumKeyBoards Then ShowKeyBoard(Me.txtImporto)
        ' A lone "0" is cleared on focus so typed digits replace it instead of following it.
        If Me.txtImporto.Text = "0" Then Me.txtImporto.Text = ""
    End Sub

    Private Sub HideKeyBoard()
        MyNumKeyB.Visible = False
    End Sub

    ''' <summary>
    ''' Places the keypad 2 px below the control, right-aligned with it. It records the control in
    ''' ActiveControl so the key handler knows where to write, then scrolls the panel to show the
    ''' keypad.
    ''' </summary>
    Private Sub ShowKeyBoard(ByRef CurControl As System.Windows.Forms.Control)
        Me.MyNumKeyB.Top = CurControl.Bottom + 2
        Me.MyNumKeyB.Left = CurControl.Left + CurControl.Width - Me.MyNumKeyB.Width
        Me.MyNumKeyB.Visible = True
        ActiveControl = CurControl
        Me.BasePanel.UpdateLayout()
        Me.BasePanel.ScrollControlIntoView(Me.MyNumKeyB)
    End Sub

    Private Sub MyNumKeyB_KeyboardKeyUp(ByVal sender As System.Object, ByVal e As Renvaren.Controls.Keyboard.KeyPressedEventArgs) Handles MyNumKeyB.KeyboardKeyUp
        ' Only C, CE and OK are handled here; other key texts fall through with no effect.
        Select Case e.Key.Text
            Case "C" 'Svuota messaggio
                ActiveControl.Text = ""
            Case "CE" 'Cancella anche solo un carattere
                ' CE removes the last character and moves the caret to the end through a
                ' late-bound SelectionStart, so "125" becomes "12" with the caret at 2; one or
                ' zero characters just clear the text.
                If Len(ActiveControl.Text) > 1 Then
                    ActiveControl.Text = Strings.Left(ActiveControl.Text, Len(ActiveControl.Text) - 1)
                    CallByName(ActiveControl, "SelectionStart", CallType.Let, ActiveControl.Text.Length)
                Else
                    ActiveControl.Text = ""
                End If
            Case "OK"
                HideKeyBoard()
        End Select
    End Sub

    Private Sub MnuVersamento_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuVersamento.Click
        ' Without a locale nothing happens. The amount comes from that locale's TotaleAcconti,
        ' looked up by "L" plus the id (id 7 gives "L7"). Any failure is ignored silently, so the
        ' message appears only on success.
        If MyCmLocali.LocaleId > 0 Then
            Try
                txtImporto.Text = MyJobLocali("L" & MyCmLocali.LocaleId).TotaleAcconti("N", 0, 0)
                MsgBox("Operazione effettuata!" & vbCrLf & "importo:  " & Me.txtImporto.Text, MsgBoxStyle.Information)
            Catch ex As Exception

            End Try
        End If
    End Sub

    Private Sub MnuUtilizzo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuUtilizzo.Click
        If MyCmLocali.LocaleId > 0 Then
            Try
                ' Works like MnuVersamento_Click, but takes the amount from TotaleRefillSocieta.
                txtImporto.Text = MyJobLocali("L" & MyCmLocali.LocaleId).TotaleRefillSocieta(0, 0)
                MsgBox("Operazione effettuata!" & vbCrLf & "importo:  " & Me.txtImporto.Text, MsgBoxStyle.Information)
            Catch ex As Exception

            End Try
        End If
    End Sub
End Class
