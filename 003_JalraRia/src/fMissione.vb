' Edits the mission sheet for the current work session: vehicle, start and end kilometres, and
' start and end dates. AttivaForm fills the controls from MyLocalSettings and MyParameters. It
' also sets the flag that cmdSalva_Click checks, so it should run before the user saves. Saving
' writes the chosen vehicle and kilometres back to the settings, saves the ini file and then the
' work file, and closes the form. A numeric keypad appears under whichever kilometre box has
' focus.
Imports System.Windows.forms
Imports Microsoft.WindowsCE.Forms
Partial Public Class fMissione

#Region "Public"
    Public Sub AttivaForm()
        Dim i, ix As Integer

        ' End kilometres are mandatory only when the TRCTMP setting is positive.
        KmFinaliIsRequired = (MAIN_GetSetting("TRCTMP") > 0)

        CmbMezzo.Items.Clear()
        ix = 0
        ' Entry 0 means no vehicle, so combo index i maps to Automezzi(i). If no plate matches the
        ' default, ix stays 0. If several match, the last one wins.
        CmbMezzo.Items.Add("(nessuno)")
        For i = 1 To MyParameters.Automezzi.Count
            CmbMezzo.Items.Add(MyParameters.Automezzi(i).Targa)
            If (MyLocalSettings.DefAutomezzo = MyParameters.Automezzi(i).Targa) Then ix = i
        Next
        CmbMezzo.SelectedIndex = ix
        txtKMStart.Text = MyLocalSettings.KmStart
        txtKMEnd.Text = MyLocalSettings.KmEnd
        MyLocalSettings.UpdateDataEnd()
        txtDataStart.Text = MAIN_FormatDataOra(MyLocalSettings.WorkStartDate)
        txtDataFine.Text = MAIN_FormatDataOra(MyLocalSettings.WorkEndDate)

        LblUser.Text = MyLocalSettings.CurEsattoreNome
    End Sub
#End Region

#Region "Private"
    Private KmFinaliIsRequired As Boolean

    Private Sub cmdSalva_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSalva.Click
        ' Val gives 0 for empty or non-numeric text, so such input is rejected. For example, start
        ' 1200 and end 1150 is rejected, while end 1200 passes.
        If KmFinaliIsRequired And (Val(txtKMEnd.Text) = 0 Or Val(txtKMEnd.Text) < Val(txtKMStart.Text)) Then
            MsgBox("Devi inserire i KM finali correttamente", MsgBoxStyle.Critical, "JalraRia")
            Exit Sub
        End If

        Try
            ' Index 0 clears the vehicle by storing Id 0 and an empty plate.
            If (CmbMezzo.SelectedIndex > 0) Then
                MyLocalSettings.CurAutomezzo = MyParameters.Automezzi(CmbMezzo.SelectedIndex).Id
                MyLocalSettings.DefAutomezzo = MyParameters.Automezzi(CmbMezzo.SelectedIndex).Targa
            Else
                MyLocalSettings.CurAutomezzo = 0
                MyLocalSettings.DefAutomezzo = ""
            End If
            MyLocalSettings.KmStart = txtKMStart.Text
            MyLocalSettings.KmEnd = txtKMEnd.Text
            MyLocalSettings.saveFileIni()

            ' If either save throws, the error is shown and the form stays open.
            GenFileManager.SaveFileWork("Foglio Missione")

            Me.Close()

        Catch ex As Exception
            MsgBox("Errore durante il salvataggio: " & ex.Message, MsgBoxStyle.Critical, "JalraRia")
        End Try
    End Sub

    Private Sub txtKMStart_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtKMStart.GotFocus
        ShowKeyBoard(txtKMStart)
    End Sub
    Private Sub txtKMStart_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtKMStart.LostFocus
        MyNumKeyB.Visible = False
    End Sub

    Private Sub txtKMEnd_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtKMEnd.GotFocus
        ShowKeyBoard(txtKMEnd)
    End Sub
    Private Sub txtKMEnd_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtKMEnd.LostFocus
        MyNumKeyB.Visible = False
    End Sub

    Private ActiveControl As Control
    Private Sub ShowKeyBoard(ByRef CurControl As Control)
        ' The keypad sits 2 pixels below the control and is right-aligned with it. If that would
        ' push it past the left edge, it is moved to x 2.
        MyNumKeyB.Top = CurControl.Bottom + 2
        MyNumKeyB.Left = CurControl.Left + CurControl.Width - MyNumKeyB.Width
        If (MyNumKeyB.Left <= 0) Then MyNumKeyB.Left = 2
        ActiveControl = CurControl
        MyNumKeyB.Visible = True
    End Sub

    Private Sub cmdAnnulla_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAnnulla.Click
        Me.Close()
    End Sub

    Private Sub btnFine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFine.Click
        ' The end date is blanked and passed through UpdateDataEnd, and the field then shows the
        ' resulting value.
        MyLocalSettings.WorkEndDate = ""
        MyLocalSettings.UpdateDataEnd()
        txtDataFine.Text = MAIN_FormatDataOra(MyLocalSettings.WorkEndDate)
    End Sub

#End Region

End Class
