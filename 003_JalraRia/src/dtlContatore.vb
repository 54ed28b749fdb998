''' <summary>
''' Dialog for entering one meter reading: DATA_load fills the previous, current, partial and price
''' fields from the counter, and DATA_Save logs the change and writes the parsed current value back
''' into cnNew. Editing either the current or the partial field recomputes the other against cnOld,
''' and the field-level ActiveControl decides which one drives. An on-screen numeric keypad edits
''' whichever field it was opened for. When opened through AttivaFormMultipla, the back and forward
''' buttons save the current counter and step to a neighbouring counter of the same instrument.
''' Saved is set only by the save button.
''' </summary>
Public Class dtlContatore
    Private CurContatore As md_clsContatore
    Private Apparecchio As md_clsApparecchio
    Private SelKey As String
    ''' <summary>
    ''' Text box the keypad edits and UpdateData reads to choose the direction of recalculation; it
    ''' is set in ShowKeyBoard and in the focus handlers.
    ''' </summary>
    Private ActiveControl As Control
    Public Saved As Boolean

    Public Sub AttivaForm(ByRef oContatore As md_clsContatore, ByVal Etichetta As String)
        ' An empty instrument is created so that DATA_load and DATA_Save have an object to read,
        ' including its label for the log entry.
        Apparecchio = New md_clsApparecchio
        CurContatore = oContatore
        LblInfo.Text = Etichetta
        Me.MyNumKeyB.Visible = False
        DATA_load()
    End Sub
    Public Sub AttivaFormMultipla(ByRef oContatore As md_clsContatore, ByVal Etichetta As String, ByRef oApparecchio As md_clsApparecchio)
        CurContatore = oContatore
        Apparecchio = oApparecchio
        LblInfo.Text = Etichetta & " di " & Apparecchio.Etichetta
        Me.btnB.Visible = True
        Me.btnF.Visible = True
        Me.MyNumKeyB.Visible = False
        DATA_load()
    End Sub
    Public Sub AttivaFormEdit(ByRef oContatore As md_clsContatore, ByVal Etichetta As String)
        Apparecchio = New md_clsApparecchio
        CurContatore = oContatore
        LblInfo.Text = Etichetta
        TxtPrezzo.Enabled = True
        Me.MyNumKeyB.Visible = False
        DATA_load()
    End Sub
    Private Sub DATA_load()
        TxtPrecedente.Text = CurContatore.OldFormattato
        txtAttuale.Text = CurContatore.NewFormattato
        TxtParziale.Text = CurContatore.Parziale
        TxtPrezzo.Text = CurContatore.Prezzo
        ' The partial field is editable only when the PARON setting is greater than zero.
        TxtParziale.Enabled = ModNoleggio.MAIN_GetSetting("PARON") > 0
        If Not Apparecchio.Acconti Is Nothing Then
            ' The advance button is shown only when the paid advances total under "P" and the
            ' instrument's takings are both positive.
            Me.btnUtilizza.Visible = Apparecchio.Acconti.Totale("P") > 0 And Apparecchio.Incasso > 0
        End If
    End Sub
    Private Sub DATA_Save()
        ' The log records the previous cnNew and the typed text before cnNew is overwritten.
        MyLocalSettings.Logger.Trace(Apparecchio.Etichetta & " " & CurContatore.TipoText, "Inserimento o modifica contatore", "I", 0, CStr(CurContatore.cnNew), txtAttuale.Text)
        CurContatore.cnNew = MAIN_GetNumber(txtAttuale.Text)
    End Sub
    Private Sub HideKeyBoard()
        Me.MyNumKeyB.Visible = False
    End Sub
    Private Sub ShowKeyBoard(ByRef CurControl As System.Windows.Forms.Control)
        ' The keypad is placed 2 pixels below the field and right-aligned with it: a field at Left
        ' 10 and Width 200 with a 150-wide keypad puts the keypad at Left 60.
        Me.MyNumKeyB.Top = CurControl.Bottom + 2
        Me.MyNumKeyB.Left = CurControl.Left + CurControl.Width - MyNumKeyB.Width
        Me.MyNumKeyB.Visible = True
        ActiveControl = CurControl
    End Sub
    Private Sub txtAttuale_ButtonClick(ByVal sender As System.Object, ByVal e As Renvaren.Controls.CommonControls.TouchTextBoxButtonEventArgs) Handles txtAttuale.ButtonClick
        If Me.MyNumKeyB.Visible = True Then HideKeyBoard() Else ShowKeyBoard(Me.txtAttuale)

    End Sub
    Private Sub txtAttuale_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAttuale.GotFocus
        Me.ActiveControl = txtAttuale
        If MyLocalSettings.AutoShowNumKeyBoards Then Me.ShowKeyBoard(Me.txtAttuale)
        ' A lone "0" is cleared so typing starts fresh, and LostFocus puts it back if the field is
        ' left empty.
        If Me.txtAttuale.Text = "0" Then txtAttuale.Text = ""
    End Sub
    Private Sub txtAttuale_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAttuale.LostFocus
        Me.HideKeyBoard()
        If Me.txtAttuale.Text = "" Then txtAttuale.Text = "0"
    End Sub

    Private Sub TxtParziale_ButtonClick(ByVal sender As System.Object, ByVal e As Renvaren.Controls.CommonControls.TouchTextBoxButtonEventArgs) Handles TxtParziale.ButtonClick
        If Me.MyNumKeyB.Visible = True Then HideKeyBoard() Else ShowKeyBoard(Me.TxtParziale)

    End Sub

    Private Sub TxtParziale_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtParziale.GotFocus
        ' This guard skips the handler when partial entry is off.
        If Me.TxtParziale.Enabled = False Then Exit Sub
        Me.ActiveControl = TxtParziale
        If MyLocalSettings.AutoShowNumKeyBoards Then Me.ShowKeyBoard(Me.TxtParziale)
        If Me.TxtParziale.Text = "0" Then TxtParziale.Text = ""
    End Sub
    Private Sub TxtParziale_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtParziale.LostFocus
        If Me.TxtParziale.Enabled = False Then Exit Sub
        Me.HideKeyBoard()
        If Me.TxtParziale.Text = "" Then TxtParziale.Text = "0"
    End Sub
    Private Sub MyNumKeyB_KeyboardKeyUp(ByVal sender As System.Object, ByVal e As Renvaren.Controls.Keyboard.KeyPressedEventArgs) Handles MyNumKeyB.KeyboardKeyUp
        If e.Key.Text = "C" Then ActiveControl.Text = ""

        If e.Key.Text = "CE" Then
            If Len(ActiveControl.Text) > 1 Then
                ActiveControl.Text = Microsoft.VisualBasic.Left(ActiveControl.Text, Len(ActiveControl.Text) - 1)
                ' SelectionStart is set late-bound so the caret moves to the end after the last
                ' character is removed.
                CallByName(ActiveControl, "SelectionStart", CallType.Let, ActiveControl.Text.Length)
            Else
                ActiveControl.Text = ""
            End If
        End If
        If e.Key.Text = "OK" Then
            HideKeyBoard()
        End If
    End Sub

    Private Sub cmdSalva_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSalva.Click
        ' The flag is raised before saving, and cancel never sets it.
        Me.Saved = True
        DATA_Save()
        Me.Close()

    End Sub

    Private Sub cmdAnnulla_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAnnulla.Click
        Me.Close()
    End Sub

    Private Sub txtAttuale_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAttuale.TextChanged
        UpdateData()
    End Sub

    Private Sub TxtParziale_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtParziale.TextChanged
        UpdateData()
    End Sub

    Private Sub CmdCopia_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCopia.Click
        Me.txtAttuale.Text = CurContatore.OldFormattato
        ' The partial is forced to 0 after the copy, whatever the recalculation triggered by
        ' txtAttuale produced.
        Me.TxtParziale.Text = CStr(0)

    End Sub


    Private Sub UpdateData()
        ' Any exception, including ActiveControl being Nothing before a field has taken focus, is
        ' swallowed and the fields stay unchanged.
        Try

            If Me.ActiveControl.Name = "TxtParziale" Then
                ' Current equals old plus partial: with cnOld 1200 and a partial of 50, the
                ' current field becomes 1250. That assignment re-enters UpdateData, but with the
                ' same active field it recomputes the same value.
                Me.txtAttuale.Text = CStr(CurContatore.cnOld + MAIN_GetNumber(TxtParziale.Text))
            End If

            If Me.ActiveControl.Name = "txtAttuale" Then
                ' Partial equals current minus old: typing 1250 against a cnOld of 1200 gives 50.
                Me.TxtParziale.Text = CStr(MAIN_GetNumber(txtAttuale.Text) - CurContatore.cnOld)
            End If
        Catch ex As Exception

        End Try


    End Sub

    Private Sub btnB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnB.Click
        ' Index 1 is the first counter, so stepping back only beeps.
        If CurContatore.Index = 1 Then
            Beep()
        Else
            Dim i As Integer = CurContatore.Index - 1
            ' The current reading is saved before the target is checked, even if the target is not
            ' a takings counter and the form stays put.
            DATA_Save()
            If Apparecchio.Contatori.Item(i).ForIncasso = True Then
                Me.LblInfo.Text = Apparecchio.TipoIncassoNomeContatore(i) & " di " & Apparecchio.Etichetta
                CurContatore = Apparecchio.Contatori.Item(i)
                DATA_load()
                If txtAttuale.Text = "0" Then txtAttuale.Text = ""
                Me.LblSaved.Visible = True
                Me.tmrSave.Enabled = True
            End If
        End If
    End Sub
    Private Sub btnF_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnF.Click
        ' Stepping forward stops at the last counter or once Index exceeds 3. With 5 counters,
        ' Index 3 moves to 4, and Index 4 beeps.
        If CurContatore.Index > 3 Or CurContatore.Index = Apparecchio.Contatori.Count Then
            Beep()
        Else
            Dim i As Integer = CurContatore.Index + 1
            DATA_Save()
            If Apparecchio.Contatori.Item(i).ForIncasso = True Then
                CurContatore = Apparecchio.Contatori.Item(i)
                LblInfo.Text = Apparecchio.TipoIncassoNomeContatore(i) & " di " & Apparecchio.Etichetta
                DATA_load()
                ' The field is cleared again because DATA_load just wrote the counter's formatted
                ' value.
                If txtAttuale.Text = "0" Then txtAttuale.Text = ""
                Me.LblSaved.Visible = True
                ' This starts the timer that hides the saved label on its next tick.
                Me.tmrSave.Enabled = True
            End If
        End If
    End Sub

    Private Sub tmrSave_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrSave.Tick
        Me.LblSaved.Visible = False
        Me.tmrSave.Enabled = False
    End Sub

    Private Sub btnUtilizza_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnUtilizza.Click
        ' Only the instrument's own advance-use routine runs here, and the fields are not reloaded
        ' afterwards.
        Apparecchio.ExecuteUtilizzoAcconti()
    End Sub

End Class
