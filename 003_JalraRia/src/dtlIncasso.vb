''' <summary>
''' Form for editing a device's collected amount and its shortfall ("scarto"), with a reason picked
''' from a combo. AttivaForm must be called first: it stores the device, sets up the reason combo
''' and fills the fields through DATA_load. Editing the actual amount or the shortfall recomputes
''' the other from IncassoConScarto. One shared numeric keyboard types into whichever box
''' ActiveControl holds. Save writes the shortfall and reason back to the device and sets Saved,
''' while the two bonus buttons write Bonus to the device at once.
''' </summary>
Public Class dtlIncasso
    ''' <summary>
    ''' Set only in AttivaForm and read by every other method, so AttivaForm must run before any
    ''' event here.
    ''' </summary>
    Private Apparecchio As md_clsApparecchio
    ''' <summary>
    ''' Box that the keyboard edits and that UpdateData uses to decide which field to recompute; set
    ''' on GotFocus and in ShowKeyBoard.
    ''' </summary>
    Private ActiveControl As Control
    Private myCmbParametersUti As New ComboParametriUtility
    ''' <summary>
    ''' True only after cmdSalva, so the caller can tell a save from a cancel once the form closes.
    ''' </summary>
    Public Saved As Boolean

#Region "Controllo Tastiere"

    Public Sub AttivaForm(ByRef oApparecchio As md_clsApparecchio, ByVal Etichetta As String)
        Apparecchio = oApparecchio
        LblInfo.Text = Etichetta
        MyNumKeyB.Visible = False
        myCmbParametersUti.curCombo = CmbCausale
        ' The device's current reason code and category "SCA" let the utility fill the combo and
        ' find the index to preselect.
        myCmbParametersUti.CurValueTxt = Apparecchio.TipoScarto
        myCmbParametersUti.TipoCausale = "SCA"
        myCmbParametersUti.FillText("(Indicare)")
        ' Runs after FillText because DATA_load reads the utility's selectedIndex.
        DATA_load()
    End Sub

    Private Sub DATA_load()
        txtTeorico.Text = Apparecchio.IncassoConScarto
        txteffettivo.Text = Apparecchio.Incasso
        txtScarto.Text = Apparecchio.Scarto
        CmbCausale.SelectedIndex = myCmbParametersUti.selectedIndex
    End Sub
    Private Sub DATA_Save()


        ' Logs the old Scarto beside the newly typed text before the device value is overwritten.
        ModNoleggio.MyLocalSettings.Logger.Trace(Apparecchio.Etichetta, "Inserimento o modifica incasso", "I", 0, Apparecchio.Scarto, txtScarto.Text)

        Apparecchio.Scarto = ModNoleggio.MAIN_GetNumber(txtScarto.Text)

        ' A reason is kept only for a nonzero shortfall; a zero shortfall clears it.
        If Apparecchio.Scarto <> 0 Then
            Apparecchio.TipoScarto = myCmbParametersUti.ValueText()
        Else
            Apparecchio.TipoScarto = ""
        End If


    End Sub

    Private Sub HideKeyBoard()
        MyNumKeyB.Visible = False
    End Sub

    Private Sub ShowKeyBoard(ByRef CurControl As Control)
        ' Places the keyboard 2 pixels below the box, right-aligned with the box's right edge.
        MyNumKeyB.Top = CurControl.Bottom + 2
        MyNumKeyB.Left = CurControl.Left + CurControl.Width - MyNumKeyB.Width
        MyNumKeyB.Visible = True
        ActiveControl = CurControl
    End Sub
#End Region


    Private Sub txteffettivo_ButtonClick(ByVal sender As Object, ByVal e As Renvaren.Controls.CommonControls.TouchTextBoxButtonEventArgs) Handles txteffettivo.ButtonClick
        If MyNumKeyB.Visible = True Then
            HideKeyBoard()
        Else
            ShowKeyBoard(txteffettivo)
        End If
    End Sub

    Private Sub txteffettivo_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txteffettivo.GotFocus
        ActiveControl = txteffettivo
        If MyLocalSettings.AutoShowNumKeyBoards <> 0 Then
            ShowKeyBoard(txteffettivo)
        End If

        ' A lone "0" is cleared on focus so typing replaces it; LostFocus puts "0" back when the
        ' box is left empty.
        If txteffettivo.Text = "0" Then txteffettivo.Text = ""
    End Sub

    Private Sub txteffettivo_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txteffettivo.LostFocus
        HideKeyBoard()
        If txteffettivo.Text = "" Then txteffettivo.Text = "0"
    End Sub


    Private Sub txtScarto_ButtonClick(ByVal sender As Object, ByVal e As Renvaren.Controls.CommonControls.TouchTextBoxButtonEventArgs) Handles txtScarto.ButtonClick
        If MyNumKeyB.Visible = True Then
            HideKeyBoard()
        Else
            ShowKeyBoard(txtScarto)
        End If
    End Sub

    Private Sub txtScarto_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtScarto.GotFocus
        ActiveControl = txtScarto
        If MyLocalSettings.AutoShowNumKeyBoards <> 0 Then
            ShowKeyBoard(txtScarto)
        End If


        If txtScarto.Text = "0" Then txtScarto.Text = ""
    End Sub


    Private Sub TxtParziale_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtScarto.LostFocus
        ' With the box disabled, the keyboard and text are left as they are.
        If txtScarto.Enabled = False Then Exit Sub
        HideKeyBoard()
        If txtScarto.Text = "" Then txtScarto.Text = "0"
    End Sub

    Private Sub MyNumKeyB_KeyboardKeyUp(ByVal sender As Object, ByVal e As Renvaren.Controls.Keyboard.KeyPressedEventArgs) Handles MyNumKeyB.KeyboardKeyUp
        If e.Key.Text = "C" Then
            ActiveControl.Text = ""
        End If

        If e.Key.Text = "CE" Then

            ' CE drops the last character, e.g. "125" becomes "12", and moves the caret to the
            ' end; with one character or none the box is cleared.
            If Len(ActiveControl.Text) > 1 Then
                ActiveControl.Text = Microsoft.VisualBasic.Left(ActiveControl.Text, Len(ActiveControl.Text) - 1)
                CallByName(ActiveControl, "SelectionStart", CallType.Let, ActiveControl.Text.Length)
            Else
                ActiveControl.Text = ""
            End If

        End If
        If e.Key.Text = "OK" Then HideKeyBoard()
    End Sub

    Private Sub cmdSalva_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSalva.Click
        Saved = True
        DATA_Save()
        Me.Close()
    End Sub

    Private Sub cmdAnnulla_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAnnulla.Click
        Saved = False
        Me.Close()
    End Sub


    Private Sub txtScarto_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtScarto.TextChanged
        UpdateData()
    End Sub
    Private Sub txteffettivo_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txteffettivo.TextChanged
        UpdateData()
    End Sub
    Private Sub UpdateData()
        Try
            ' Only the field not being edited is overwritten: with IncassoConScarto 100, typing 80
            ' in txteffettivo sets txtScarto to 20. Any exception, such as when no box has had
            ' focus yet while DATA_load fills the fields, is ignored.
            If ActiveControl.Name = "txteffettivo" Then txtScarto.Text = Apparecchio.IncassoConScarto - ModNoleggio.MAIN_GetNumber(txteffettivo.Text)
            If ActiveControl.Name = "txtScarto" Then txteffettivo.Text = Apparecchio.IncassoConScarto - ModNoleggio.MAIN_GetNumber(txtScarto.Text)

        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnAssorbi_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAssorbi.Click
        Dim impBonus As Double
        Dim impScarto As Double = ModNoleggio.MAIN_GetNumber(txtScarto.Text)

        ' When PercLocaleSuNetto is nolNO the bonus stays 0. Otherwise, with a shortfall of 20 and
        ' PercDivisione 40, the bonus is 8.
        If Apparecchio.PercLocaleSuNetto <> ndEnumCls.nolPercentualeSuNettoEnum.nolNO Then
            impBonus = impScarto * (Apparecchio.PercDivisione / 100)
        End If
        ' Bonus goes to the device right away, not through DATA_Save, so cancelling the form does
        ' not undo it.
        Apparecchio.Bonus = Math.Round(impBonus, 2)

        ShowMessage("Applicato bonus di " + FormatNumber(impBonus, 2))

    End Sub

    Private Sub btnRibalta_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRibalta.Click
        Dim impBonus As Double
        Dim impScarto As Double = ModNoleggio.MAIN_GetNumber(txtScarto.Text)

        If Apparecchio.PercLocaleSuNetto <> ndEnumCls.nolPercentualeSuNettoEnum.nolNO Then
            ' Uses the complementary share: a shortfall of 20 with PercDivisione 40 gives 12,
            ' which is stored as -12 while the message shows 12.
            impBonus = impScarto * (1 - (Apparecchio.PercDivisione / 100))
        End If
        Apparecchio.Bonus = Math.Round(impBonus * -1, 2)

        ShowMessage("Applicato bonus Negativo di " + FormatNumber(impBonus, 2))
    End Sub

    Private Sub ShowMessage(ByVal Message As String)

        ' Shows the message and starts tmrSave, whose tick hides it.
        LblSaved.Text = Message
        LblSaved.Visible = True
        tmrSave.Enabled = True
    End Sub

    Private Sub tmrSave_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrSave.Tick
        ' Turning the timer off first makes each ShowMessage hide the label only once.
        tmrSave.Enabled = False
        LblSaved.Visible = False
    End Sub
End Class
