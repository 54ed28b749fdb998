''' <summary>
''' A dialog for entering or editing one numeric amount. The caller sets Importo, calls AttivaForm
''' to fill the labels and text box, shows the form, then reads Saved and Importo after it closes.
''' Saving logs the old value and the typed text, then parses the text into Importo. Cancelling
''' leaves Importo unchanged. An on-screen keypad edits the control stored in the ActiveControl
''' field.
''' </summary>
Public Class dtlImporto
    Public Saved As Boolean
    Public Importo As Double
    ''' <summary>
    ''' The control the keypad edits, set only by ShowKeyBoard.
    ''' </summary>
    Dim ActiveControl As System.Windows.Forms.Control

    Public Property MyCaption() As String
        Set(ByVal Value As String)
            Me.LblTipo.Text = Value
        End Set
        Get
            Return Me.LblTipo.Text
        End Get
    End Property

    Public Sub AttivaForm(ByVal Etichetta As String, ByVal Title As String, ByVal ApparecchioName As String)
        Me.Text = Title
        Me.LblInfo.Text = Etichetta
        Me.LblApparecchio.Text = ApparecchioName
        MyNumKeyB.Visible = False
        ' Importo must be set before this call, since the text box is filled from it.
        txtImporto.Text = Importo
    End Sub

    Private Sub DATA_Save()

        ' The previous Importo is logged here, before the parse below overwrites it.
        MyLocalSettings.Logger.Trace(Me.Text, "Inserimento o modifica valore", "I", 0, Me.Importo, Me.txtImporto.Text)

        Importo = MAIN_GetNumber(Me.txtImporto.Text)

    End Sub

    Private Sub HideKeyBoard()
        MyNumKeyB.Visible = False
    End Sub

    Private Sub ShowKeyBoard(ByRef CurControl As Control)
        ' Places the keypad under the control with right edges aligned. For example, Left 10,
        ' Width 200 and keypad Width 150 give a keypad Left of 60.
        MyNumKeyB.Top = CurControl.Bottom + 2
        MyNumKeyB.Left = CurControl.Left + CurControl.Width - MyNumKeyB.Width
        MyNumKeyB.Visible = True
        ActiveControl = CurControl
    End Sub

    Private Sub txtImporto_ButtonClick(ByVal sender As Object, ByVal e As Renvaren.Controls.CommonControls.TouchTextBoxButtonEventArgs) Handles txtImporto.ButtonClick

        If MyNumKeyB.Visible Then HideKeyBoard() Else ShowKeyBoard(txtImporto)

    End Sub

    Private Sub txtImporto_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtImporto.GotFocus

        If MyLocalSettings.AutoShowNumKeyBoards Then ShowKeyBoard(txtImporto)
        ' A lone "0" is cleared on focus so typing starts fresh, and LostFocus puts "0" back if
        ' the box is left empty.
        If (Me.txtImporto.Text = "0") Then
            Me.txtImporto.Text = ""
        End If
    End Sub

    Private Sub MyNumKeyB_KeyboardKeyUp(ByVal sender As Object, ByVal e As Renvaren.Controls.Keyboard.KeyPressedEventArgs) Handles MyNumKeyB.KeyboardKeyUp

        If e.Key.Text = "C" Then ActiveControl.Text = ""
        If e.Key.Text = "CE" Then
            ' CE drops the last character, then moves the caret to the end through a late-bound
            ' SelectionStart. With one character or none, it clears the box.
            If Len(ActiveControl.Text) > 1 Then
                ActiveControl.Text = Strings.Left(ActiveControl.Text, Len(ActiveControl.Text) - 1)
                CallByName(ActiveControl, "SelectionStart", CallType.Let, ActiveControl.Text.Length)
            Else
                ActiveControl.Text = ""
            End If
        End If

        If e.Key.Text = "OK" Then
            HideKeyBoard()
        End If

    End Sub

    Private Sub cmdSalva_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSalva.Click
        ' Saved is set before closing so the caller can tell a save from a cancel.
        Me.Saved = True
        DATA_Save()
        Me.Close()

    End Sub

    Private Sub cmdAnnulla_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAnnulla.Click
        Me.Saved = False
        Me.Close()
    End Sub

    Private Sub txtImporto_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtImporto.LostFocus

        HideKeyBoard()
        If (Me.txtImporto.Text = "") Then
            Me.txtImporto.Text = "0"
        End If
    End Sub
End Class
