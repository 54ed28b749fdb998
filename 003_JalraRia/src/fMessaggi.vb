' Shows the stored messages in a list control, with an info row at the top for writing a new
' message. AttivaForm connects the list utility to this form's list, image list and themes, fills
' the list and shows the form. ListaFill rebuilds every row from MyMessage. A button click opens
' the detail form for a new or existing message, or, after confirmation, removes a message, saves
' the file and rebuilds the list. The ToLoad flag postpones a rebuild until this form gets focus
' or is activated again, so changes made in the detail form then appear.
Imports Renvaren.Controls.AdvancedList
Imports JalraRia.ModNoleggio
Public Class fMessaggi
    ''' <summary>
    ''' Set when the detail form is opened and cleared by the next focus or activation event, which
    ''' rebuilds the list once.
    ''' </summary>
    Dim ToLoad As Boolean

    Private MyListaObjUtility As New ListaQrCodeUtility

    Public Sub AttivaForm()
        MyListaObjUtility.curImageList = Me.ImgLista
        MyListaObjUtility.curLista = Me.aListMenu

        MyListaObjUtility.TemaInfo = Tema.ListaInfoItem
        MyListaObjUtility.TemaMain = Tema.ListaMainItem

        MyListaObjUtility.InitMsg()

        '-- aggiorna la lista menu 
        ListaFill()

        Me.Show()
    End Sub

    Private Sub ListaFill()
        Dim i As Integer

        Me.aListMenu.DataRows.Clear()
        Me.aListMenu.BeginUpdate()

        Cursor.Current = Cursors.WaitCursor

        '-- Messaggio di info ad inizio lista
        MyListaObjUtility.AddRigaInfo("Clicca per scrivere un messaggio ")

        ' MyMessage is read by 1-based index; with a count of 0 the loop does not run and only the
        ' info row is shown.
        For i = 1 To MyMessage.Count
            MyListaObjUtility.AddMessaggio(MyMessage.Item(i))
        Next

        Cursor.Current = Cursors.Default
        Me.aListMenu.EndUpdate()
    End Sub
    Private Sub aListMenu_ButtonClick(ByVal sender As Object, ByVal e As Renvaren.Controls.AdvancedList.CellEventArgs) Handles aListMenu.ButtonClick
        Dim strKey As String

        ' The key is taken from the clicked row's last field; "NEW" selects the new-message path,
        ' and any other value is used as a key into MyMessage.
        strKey = e.DataRow.StringData(e.DataRow.FieldCount - 1)

        If strKey = "NEW" Then
            ToLoad = True

            Dim o1 As New fDtlMessaggio
            Dim nMsg As New md_clsMessaggio

            o1.AttivaForm(nMsg)

        Else
            ' Cell 7 opens the message and cell 8 deletes it; clicks on other cells do nothing.
            If e.CellIndex = 7 Then
                ' An empty key leaves before ToLoad is set, so no reload follows.
                If strKey = "" Then Exit Sub
                ToLoad = True
                Cursor.Current = Cursors.WaitCursor

                Dim o1 As New fDtlMessaggio
                Dim myMsg As New md_clsMessaggio

                myMsg = MyMessage.Item(strKey)

                o1.AttivaForm(myMsg)
                Cursor.Current = Cursors.Default

            ElseIf e.CellIndex = 8 Then

                If MsgBox("Vuoi cancellare l'elelemento selezionato?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    MyMessage.Remove(strKey)
                    ' The file is saved right after the removal, so the stored data matches the
                    ' list rebuilt next.
                    MyMessage.saveMsgFile()

                    ListaFill()

                End If


            End If
        End If
    End Sub


    Private Sub fMovimentiRicambi_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.GotFocus, MyBase.Activated
        If ToLoad Then
            ' The flag is cleared before rebuilding, so when both GotFocus and Activated fire,
            ' only the first one reloads.
            ToLoad = False
            ListaFill()
        End If
    End Sub

    Private Sub fMovimentiRicambi_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Try
            ' The list fills the client area below and right of its position, leaving a 2-pixel
            ' margin; any exception during resizing is ignored.
            Me.aListMenu.Height = Me.ClientSize.Height - Me.aListMenu.Location.Y - 2
            Me.aListMenu.Width = Me.ClientSize.Width - Me.aListMenu.Location.X - 2
        Catch ex As Exception

        End Try

    End Sub

    Private Sub MnuUscita_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuUscita.Click
        Call DoExit()
    End Sub

    Private Sub MnuBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuBack.Click
        Me.Close()
    End Sub

    Private Sub MnuRiepilogo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuRiepilogo.Click
        DoRiepilogo()
    End Sub

    Private Sub MnuSincronizzazione_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuSincronizzazione.Click
        DoSincronizzazione()
        ' The list is rebuilt so it shows MyMessage as it stands after synchronization.
        ListaFill()
    End Sub

    Private Sub MnuSetup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuSetup.Click
        DoSetup()
    End Sub

    Private Sub MnuLogout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuLogout.Click
        DoLogin(Me)
    End Sub
End Class
