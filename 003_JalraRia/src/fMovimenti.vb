' Shows the movements of one type from the shared MyJobMovimenti collection in a list: bank
' deposits ("V"), cash funds ("P") or expenses ("S"). AttivaForm must run first, because it sets
' the type code that filtering, the "new" prompt and printing all depend on, configures the list
' helper, fills the list and shows the form. Row buttons either open the fdtlMovimento editor or
' delete the row and save. The ToLoad flag ties the two together: it is raised before the editor
' opens and consumed by the focus handler, which refills the list once. The print menus turn the
' type code into a report code.
Imports JalraRia.md_clsMovimento

Public Class fMovimenti

    Public TipoMovimento As String
    ''' <summary>
    ''' Set just before the editor opens and cleared by the focus handler, so each editor session
    ''' triggers one refill.
    ''' </summary>
    Private ToLoad As Boolean
    Dim MyListaObjUtility As New ListaMovimentiUtility
    Private NewRecord As String

    Public Sub AttivaForm(ByVal sTipoMovimento As String)
        TipoMovimento = sTipoMovimento
        ' Any other code leaves the title unchanged and NewRecord as Nothing, which joins as an
        ' empty string in the info row.
        Select Case TipoMovimento
            Case "V"
                Me.Text = "Versamenti in banca"
                NewRecord = "un versamento"
            Case "P"
                Me.Text = "Fondi Cassa"
                NewRecord = "un fondo cassa"
            Case "S"
                Me.Text = "Nota Spese"
                NewRecord = "una spesa"
        End Select

        MyListaObjUtility.TipoMovimento = TipoMovimento
        MyListaObjUtility.curImageList = ImgLista
        MyListaObjUtility.curLista = aListMenu
        MyListaObjUtility.TemaInfo = Tema.ListaInfoItem
        MyListaObjUtility.TemaFooter = Tema.ListaFooter
        MyListaObjUtility.TemaMain = Tema.ListaMainItem
        ' Init runs only after every property has been assigned, so it sees the list, images and
        ' themes.
        MyListaObjUtility.Init()
        ListaFill()

        Me.Show()
    End Sub

    Private Sub ListaFill()
        ' Rows are cleared before BeginUpdate, so a refill never appends to old rows.
        aListMenu.DataRows.Clear()
        aListMenu.BeginUpdate()
        Cursor.Current = Cursors.WaitCursor
        Dim TotaleImporti As Double
        Dim NumMov As Integer
        Dim i As Integer
        Dim curMovimento As md_clsMovimento

        MyListaObjUtility.AddRigaInfo("Clicca per inserire " & NewRecord)

        'ciclo movimenti
        For i = 1 To MyJobMovimenti.Count
            ' MyJobMovimenti is read with indexes from 1 to Count.
            curMovimento = MyJobMovimenti(i)
            If curMovimento.Tipo = TipoMovimento Then
                MyListaObjUtility.AddMovimento(MyJobMovimenti(i))
                NumMov = NumMov + 1
                ' Only movements of this form's type add to the total.
                TotaleImporti = TotaleImporti + curMovimento.Importo
            End If
            curMovimento = Nothing
        Next

        'ciclo utilizzo fondi cassa
        If TipoMovimento = "P" Then
            ' For cash funds, "U" rows (fund uses) are also listed and subtracted. For example,
            ' funds of 100 and 50 with a use of 30 give a footer of 120.
            For i = 1 To MyJobMovimenti.Count
                Dim UtilizzoFondiCassa As md_clsMovimento = MyJobMovimenti(i)
                If UtilizzoFondiCassa.Tipo = "U" Then
                    MyListaObjUtility.AddUtilizzoFondo(MyJobMovimenti(i))
                    NumMov = NumMov + 1
                    TotaleImporti = TotaleImporti - UtilizzoFondiCassa.Importo
                End If
                UtilizzoFondiCassa = Nothing
            Next
        End If

        MyListaObjUtility.AddFooter(TotaleImporti)
        Cursor.Current = Cursors.Default
        aListMenu.EndUpdate()
    End Sub

    Private Sub aListMenu_ButtonClick(ByVal sender As System.Object, ByVal e As Renvaren.Controls.AdvancedList.CellEventArgs) Handles aListMenu.ButtonClick
        ' The row's key is its last string field. It is read by casting the cell event to a row
        ' event.
        Dim WorkKey As String = CType(e, Renvaren.Controls.AdvancedList.RowEventArgs).DataRow.StringData(CType(e, Renvaren.Controls.AdvancedList.RowEventArgs).DataRow.FieldCount - 1)

        Select Case WorkKey
            Case "NEW"
                'Nuova riga
                ToLoad = True
                Dim DtlForm As New fdtlMovimento
                Dim myMovimento As New md_clsMovimento
                myMovimento.Tipo = TipoMovimento
                DtlForm.AttivaForm(myMovimento, 0)
            Case ""
                Exit Sub
            Case Else
                ' Movements with Progressivo of zero or less can be neither edited nor deleted.
                If MyJobMovimenti(WorkKey).Progressivo <= 0 Then
                    MsgBox("Questo movimento non può essere modificato", MsgBoxStyle.Exclamation)
                    Exit Sub
                End If

                ' Button cell 8 edits the row and cell 9 deletes it; other cells do nothing.
                If e.CellIndex = 8 Then
                    'modifica
                    ToLoad = True
                    Cursor.Current = Cursors.WaitCursor
                    Dim DtlForm As New fdtlMovimento
                    Dim myMovimento As New md_clsMovimento
                    ' The fresh instance is replaced, so the editor receives the object stored in
                    ' the collection.
                    myMovimento = MyJobMovimenti(WorkKey)
                    DtlForm.AttivaForm(myMovimento, 0)
                    Cursor.Current = Cursors.Default
                ElseIf e.CellIndex = 9 Then
                    'cancella
                    If MsgBox("Vuoi cancellare l'elemento selezionato?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        ' The delete is saved and the list is refilled at once, so ToLoad is not
                        ' needed here.
                        MyJobMovimenti.Remove(WorkKey)
                        GenFileManager.SaveFileWork("Cancella Movimento")
                        ListaFill()
                    End If
                End If
        End Select
    End Sub

    ' The editor is modal: when it closes, Mono activates neither this form nor gives it the
    ' focus, which goes back to the list.
    Private Sub fMovimenti_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus, Me.Activated, aListMenu.GotFocus
        ' The flag is cleared before refilling. Without this, the three handled events would
        ' refill the list repeatedly.
        If ToLoad Then
            ToLoad = False
            Call ListaFill()
        End If
    End Sub

    Private Sub fMovimenti_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try
            ' The list fills the client area, leaving a 2-pixel margin. Any exception during
            ' resizing is discarded.
            Me.aListMenu.Height = Me.ClientSize.Height - Me.aListMenu.Location.Y - 2
            Me.aListMenu.Width = Me.ClientSize.Width - Me.aListMenu.Location.X - 2
        Catch Excp As Exception
        End Try
    End Sub

    Private Sub MnuUscita_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuUscita.Click
        DoExit()
    End Sub
    Private Sub MnuBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuBack.Click
        Me.Close()
    End Sub
    Private Sub MnuRiepilogo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuRiepilogo.Click
        DoRiepilogo()
    End Sub
    Private Sub MnuSincronizzazione_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuSincronizzazione.Click
        DoSincronizzazione()
        ' Refilled after synchronizing, so the list reflects the collection's current contents.
        ListaFill()
    End Sub
    Private Sub MnuSetup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuSetup.Click
        DoSetup()
    End Sub
    Private Sub MnuLogout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuLogout.Click
        DoLogin(Me)
    End Sub

    Private Sub MnuStampaAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuStampaAll.Click
        Select Case TipoMovimento
            Case "V"
                ' -1 prints all movements of the type, while the selected-row menu passes one
                ' movement's Index.
                DoStampa("VER", -1)
            Case "P"
                DoStampa("FON", -1)
            Case "S"
                DoStampa("NOT", -1)
        End Select
    End Sub

    Private Sub MnuStampaSel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuStampaSel.Click
        If aListMenu.SelectedRow Is Nothing Then
            Exit Sub
        End If

        ' The key is read from the last field, the same way the button handler reads it.
        Dim WorkKey As String = aListMenu.SelectedRow.StringData(aListMenu.SelectedRow.FieldCount - 1)

        If WorkKey = "" OrElse WorkKey = "NEW" Then
            MsgBox("Selezionare un elemento", MsgBoxStyle.Information)
            Exit Sub
        End If

        ' The key selects the movement in the collection, and its Index is what gets printed.
        Dim i As Integer = MyJobMovimenti(WorkKey).Index

        Select Case TipoMovimento
            Case "V"
                DoStampa("VER", i)
            Case "P"
                DoStampa("FON", i)
            Case "S"
                DoStampa("NOT", i)
        End Select
    End Sub

End Class
