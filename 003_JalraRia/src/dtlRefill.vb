''' <summary>
''' A dialog for editing a signed refill amount: the caller sets Importo, calls AttivaForm, shows
''' the form, then reads Saved and Importo. AttivaForm splits Importo into a sign and an absolute
''' value; the sign becomes the "E"/"R" combo choice and the value goes into txtImporto. Saving
''' recombines them, so "R" with "25" yields -25. An on-screen numeric keypad edits whichever
''' control ShowKeyBoard last stored in ActiveControl. Cancel leaves Importo as it was.
''' </summary>
Public Class dtlRefill


    Private ActiveControl As Control

    Public Saved As Boolean
    Public Importo As Double = 0
    Dim myCmbTipoUti As New ComboGenericaUtility
    Public Sub AttivaForm(ByVal Etichetta As String, ByVal Title As String, ByVal ApparecchioName As String)
        Me.Text = Title
        LblInfo.Text = Etichetta
        MyNumKeyB.Visible = False
        ' Zero counts as "E", and only a negative amount preselects "R".
        If Importo >= 0 Then
            myCmbTipoUti.CurKey = "E"
        Else
            myCmbTipoUti.CurKey = "R"
        End If
        myCmbTipoUti.curCombo = CmbTipoAcconto
        myCmbTipoUti.Init()
        myCmbTipoUti.AddItem("Effettuato", "E")
        myCmbTipoUti.AddItem("Recuperato", "R")
        txtImporto.Text = Math.Abs(Importo)
        ' Runs after the items are added, so the index refers to a filled list.
        CmbTipoAcconto.SelectedIndex = myCmbTipoUti.SelectedIndex


    End Sub
    Private Sub DATA_Save()

        ' Logs the previous Importo next to the typed text before Importo is overwritten.
        MyLocalSettings.Logger.Trace(Me.Text, "Inserimento modifica Refill (" & myCmbTipoUti.Value & ")", "I", 0, Importo, txtImporto.Text)

        If myCmbTipoUti.Value = "E" Then
            Importo = MAIN_GetNumber(txtImporto.Text)
        Else
            Importo = MAIN_GetNumber(txtImporto.Text) * -1
        End If
    End Sub
    Private Sub HideKeyBoard()
        MyNumKeyB.Visible = False
    End Sub
    Private Sub ShowKeyBoard(ByRef CurControl As Control)
        MyNumKeyB.Top = CurControl.Bottom + 2
        ' Aligns the keypad's right edge with the control's right edge, 2 pixels below it.
        MyNumKeyB.Left = CurControl.Left + CurControl.Width - MyNumKeyB.Width
        MyNumKeyB.Visible = True
        ActiveControl = CurControl
    End Sub
    Private Sub txtImporto_ButtonClick(ByVal sender As System.Object, ByVal e As Renvaren.Controls.CommonControls.TouchTextBoxButtonEventArgs) Handles txtImporto.ButtonClick
        If MyNumKeyB.Visible = True Then
            HideKeyBoard()
        Else
            ShowKeyBoard(txtImporto)
        End If


    End Sub
    Private Sub txtImporto_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtImporto.GotFocus

        If MyLocalSettings.AutoShowNumKeyBoards Then ShowKeyBoard(txtImporto)

        ' A lone "0" is cleared so typing starts fresh, and LostFocus puts "0" back if the box is
        ' left empty.
        If txtImporto.Text = "0" Then
            txtImporto.Text = ""
        End If

    End Sub


    Private Sub MyNumKeyB_KeyboardKeyUp(ByVal sender As Object, ByVal e As Renvaren.Controls.Keyboard.KeyPressedEventArgs) Handles MyNumKeyB.KeyboardKeyUp
        If e.Key.Text = "C" Then
            ActiveControl.Text = ""

        End If
        If e.Key.Text = "CE" Then

            ' CE drops the last character. The caret is moved to the end through late binding
            ' because ActiveControl is typed only as Control.
            If Len(ActiveControl.Text) > 1 Then


                ActiveControl.Text = Microsoft.VisualBasic.Left(ActiveControl.Text, Len(ActiveControl.Text) - 1)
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
        Saved = True
        ' Saved is set before the form closes, so the caller can read it together with the new
        ' Importo.
        DATA_Save()
        Me.Close()

    End Sub

    Private Sub cmdAnnulla_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAnnulla.Click
        Saved = False
        Me.Close()
    End Sub


    Private Sub txtImporto_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtImporto.LostFocus
        HideKeyBoard()
        If txtImporto.Text = "" Then
            txtImporto.Text = "0"
        End If
    End Sub
End Class
