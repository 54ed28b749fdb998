''' <summary>
''' Lists the spare-part movements held in MyJobRicambiMove, with an info row at the top for adding
''' a new movement and per-row buttons to edit or delete. AttivaForm wires the list helper to this
''' form's image list, list control and theme before the first ListaFill, so it must run before the
''' list is filled. Adding and editing happen in fDtlMovimentoRicambi. Opening it sets ToLoad, so
''' the next GotFocus or Activated rebuilds the list once. Deleting removes the record, saves the
''' work file and refills straight away.
''' </summary>
Public Class fMovimentiRicambi
    Inherits System.Windows.Forms.Form
    Private ToLoad As Boolean

    Dim MyListaObjUtility As New ListaQrCodeUtility

    Public Sub AttivaForm()
        MyListaObjUtility.curImageList = ImgLista
        MyListaObjUtility.curLista = aListMenu
        MyListaObjUtility.TemaInfo = Tema.ListaInfoItem
        MyListaObjUtility.TemaMain = Tema.ListaMainItem
        MyListaObjUtility.InitRicambi()

        ListaFill()
        Me.Show()
    End Sub


    Private Sub ListaFill()

        ' Rows are rebuilt from scratch on every call, so the list always mirrors the current
        ' collection; BeginUpdate and EndUpdate stop a redraw for each added row.
        aListMenu.DataRows.Clear()

        aListMenu.BeginUpdate()
        Cursor.Current = Cursors.WaitCursor

        Dim Rec As Integer

        ' The info row is added first, so movement rows start at index 1, which MnuStampaSel
        ' relies on when it rejects indexes below 1.
        MyListaObjUtility.AddRigaInfo("Clicca per aggiungere un movimento ")

        ' The collection is read 1-based, from 1 to Count inclusive.
        For Rec = 1 To MyJobRicambiMove.Count
            ' Recupero record--------------------------------------------------------------------
            With MyJobRicambiMove.Item(Rec)
                MyListaObjUtility.AddMovimentoRicambi(MyJobRicambiMove.Item(Rec))

            End With
        Next


        Cursor.Current = Cursors.Default
        aListMenu.EndUpdate()
    End Sub


    Private Sub aListMenu_ButtonClick(ByVal sender As Object, ByVal e As Renvaren.Controls.AdvancedList.CellEventArgs) Handles aListMenu.ButtonClick
        Dim sIdRecord As String

        ' The record key is read from the row's last field: "NEW" marks the add row, and an empty
        ' key means there is no record to open.
        sIdRecord = e.DataRow.StringData(e.DataRow.FieldCount - 1)

        If sIdRecord = "NEW" Then
            ToLoad = True
            Dim MyNewDetail As New fDtlMovimentoRicambi
            Dim MyRecord As New md_clsRicambioMovimento
            MyNewDetail.AttivaForm(MyRecord)
        Else
            ' Cell 11 opens the record for editing and cell 12 asks to delete it; clicks on other
            ' cells do nothing.
            If (e.CellIndex = 11) Then
                If sIdRecord = "" Then
                    Return
                End If

                ToLoad = True
                Cursor.Current = Cursors.WaitCursor
                Dim MyNewDetail As New fDtlMovimentoRicambi
                Dim MyRecord As New md_clsRicambioMovimento
                ' The record is fetched by key, replacing the empty instance created above.
                MyRecord = MyJobRicambiMove(sIdRecord)
                MyNewDetail.AttivaForm(MyRecord)
                Cursor.Current = Cursors.Default

            ElseIf (e.CellIndex = 12) Then
                If MsgBox("Vuoi cancellare l'elelemento selezionato?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    ' After removal by key, the work file is saved and the list refilled so the
                    ' deleted row disappears at once.
                    MyJobRicambiMove.Remove(sIdRecord)

                    ' Salvo stato
                    GenFileManager.SaveFileWork("Cancello movimento ricambio")

                    ' Ricarico lista
                    ListaFill()

                End If

            End If


        End If

    End Sub


    Private Sub fMovimentiRicambi_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus, Me.Activated
        ' The flag is cleared before refilling, so a pending change causes one rebuild even though
        ' both GotFocus and Activated are handled.
        If ToLoad Then
            ToLoad = False
            ListaFill()
        End If
    End Sub

    Private Sub fMovimentiRicambi_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try
            ' Stretches the list to the client area, leaving a 2-pixel margin on the right and
            ' bottom.
            aListMenu.Height = Me.ClientSize.Height - aListMenu.Location.Y - 2
            aListMenu.Width = Me.ClientSize.Width - aListMenu.Location.X - 2
        Catch ex As Exception
        End Try

    End Sub

    Private Sub MnuUscita_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuUscita.Click
        DoExit()

    End Sub

    Private Sub MnuBack_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuBack.Click
        Me.Close()
    End Sub

    Private Sub MnuRiepilogo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuRiepilogo.Click
        DoRiepilogo()
    End Sub

    Private Sub MnuSincronizzazione_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuSincronizzazione.Click
        DoSincronizzazione()
        ' Refills after synchronisation because the collection may have changed.
        ListaFill()
    End Sub

    Private Sub MnuSetup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuSetup.Click
        DoSetup()
    End Sub

    Private Sub MnuLogout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuLogout.Click
        DoLogin(Me)

    End Sub
    Private Sub MnuStampaAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuStampaAll.Click
        ' -1 requests all movements, while MnuStampaSel passes a single row index with the same
        ' "MOR" code.
        DoStampa("MOR", -1)
    End Sub

    Private Sub MnuStampaSel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuStampaSel.Click
        Dim iRow As Integer

        If aListMenu.SelectedRow Is Nothing Then
            Return
        End If

        iRow = aListMenu.SelectedRow.Index
        ' Index 0 is the info row, so only 1 or higher refers to a movement.
        If iRow < 1 Then
            MsgBox("Selezionare un elemento.", MsgBoxStyle.Information)
            Return
        End If

        DoStampa("MOR", iRow)

    End Sub

End Class
