''' <summary>
''' Shows either QR codes or readings, chosen by the one-letter type passed to AttivaForm, in a list
''' built through a list utility bound to the form's list control. AttivaForm wires the utility to
''' the image list, the list and the theme, fills the list, then shows the form. ListaFill rebuilds
''' every row from the shared MyJobQrCode or MyJobLetture collection. Clicking the row keyed NEW
''' opens a detail form for a new item and flags a reload on the next GotFocus or Activated.
''' Clicking cell 7 of an item row deletes it after confirmation, saves the work file and refills
''' the list. Menu handlers delegate to ModChiamate, and printing picks "QRC" or "LET" by list type.
''' </summary>
Public Class fQrCodeLetture

    ''' <summary>
    ''' "Q" lists QR codes and "L" lists readings; any other value fills no rows, and the print
    ''' menus then do nothing.
    ''' </summary>
    Dim TipoLista As String
    Dim ToLoad As Boolean '---Booleana che dice che bisogna riaggiornare i dati

    '---Utilizzo della utility gestione lista
    Dim MyListaObjUtility As New ListaQrCodeUtility 'utility di gestione lista

    ''' <summary>
    ''' The utility must be given its list, images and themes and be initialised before ListaFill,
    ''' because ListaFill adds every row through it.
    ''' </summary>
    Public Sub AttivaForm(ByVal sTipoLista As String)

        TipoLista = sTipoLista
        MyListaObjUtility.curImageList = ImgLista
        MyListaObjUtility.curLista = aListMenu
        MyListaObjUtility.TemaInfo = Tema.ListaInfoItem
        MyListaObjUtility.TemaMain = Tema.ListaMainItem
        MyListaObjUtility.Init()

        Call ListaFill()

        Me.Show()

    End Sub

    Private Sub ListaFill()

        ' The info row is added before the items, so it is row 0 and the items start at row 1;
        ' MnuStampaSel relies on this ordering.
        aListMenu.DataRows.Clear()
        aListMenu.BeginUpdate()

        Cursor.Current = Cursors.WaitCursor

        Select Case TipoLista
            Case "Q"
                Dim i As Integer
                Dim objtbl As md_clsQrCode

                MyListaObjUtility.AddRigaInfo("Clicca per leggere un QRCode ")
                ' The collections are read from 1 to Count, so an empty collection leaves only the
                ' info row.
                For i = 1 To MyJobQrCode.Count
                    objtbl = MyJobQrCode(i)
                    MyListaObjUtility.AddQrCode(MyJobQrCode(i))
                    objtbl = Nothing
                Next i
            Case "L"
                Dim i As Integer
                Dim objtbl As md_clsLettura

                MyListaObjUtility.AddRigaInfo("Clicca per leggere una AWP")
                For i = 1 To MyJobLetture.Count
                    objtbl = MyJobLetture(i)
                    MyListaObjUtility.AddLettura(MyJobLetture(i))
                    objtbl = Nothing
                Next i
        End Select

        Cursor.Current = Cursors.Default
        aListMenu.EndUpdate()

    End Sub
    Private Sub aListMenu_ButtonClick(ByVal sender As Object, ByVal e As Renvaren.Controls.AdvancedList.CellEventArgs) Handles aListMenu.ButtonClick

        ' The key is taken from the row's last field. "NEW" marks the row for creating an item,
        ' and any other value is used as the key to remove from the collection.
        Dim sKey As String = e.DataRow.StringData(e.DataRow.FieldCount - 1)

        If sKey = "NEW" Then
            ' Setting the flag before the detail form opens makes the list rebuild once this form
            ' is focused or activated again, so a newly saved item appears.
            ToLoad = True
            Select Case TipoLista
                Case "Q"
                    Dim QrCodeFrm As New fdtlQrCode
                    Dim objTbl As New md_clsQrCode
                    QrCodeFrm.AttivaForm(objTbl)
                Case "L"
                    Dim LetturaFrm As New fDtlLettura
                    Dim objTbl As New md_clsLettura
                    LetturaFrm.AttivaForm(objTbl)
            End Select
        Else
            ' Only cell 7 acts as the delete button, and clicks on other cells of an item row are
            ' ignored.
            If e.CellIndex = 7 Then 'Elimina
                If MsgBox("Vuoi cancellare l'elelemento selezionato?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    Select Case TipoLista
                        Case "Q"
                            MyJobQrCode.Remove(sKey)
                        Case "L"
                            MyJobLetture.Remove(sKey)
                    End Select

                    ' The work file is saved after the removal, and the list is then refilled so
                    ' the deleted row disappears.
                    GenFileManager.SaveFileWork("Cancello lettura o QR Code")

                    Call ListaFill()
                End If

            End If
        End If

    End Sub
    Private Sub fqrCode_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus, Me.Activated
        ' The flag is cleared before refilling, so when both GotFocus and Activated fire, the list
        ' reloads only once.
        If ToLoad Then
            ToLoad = False
            Call ListaFill()
        End If
    End Sub
    Private Sub fqrCode_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' The list is stretched to fill the client area with a 2-pixel margin. Any exception while
        ' sizing is ignored.
        Try
            aListMenu.Height = Me.ClientSize.Height - aListMenu.Location.Y - 2
            aListMenu.Width = Me.ClientSize.Width - aListMenu.Location.X - 2
        Catch ex As Exception

        End Try

    End Sub

    Private Sub MnuUscita_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuUscita.Click
        ModChiamate.DoExit()
    End Sub
    Private Sub MnuBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuBack.Click
        Me.Close()
    End Sub
    Private Sub MnuRiepilogo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuRiepilogo.Click
        ModChiamate.DoRiepilogo()
    End Sub
    Private Sub MnuSincronizzazione_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuSincronizzazione.Click
        ModChiamate.DoSincronizzazione()
        ' The list is refilled so that it shows the collections as they stand after
        ' synchronisation.
        ListaFill()
    End Sub
    Private Sub MnuSetup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuSetup.Click
        ModChiamate.DoSetup()
    End Sub
    Private Sub MnuLogout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuLogout.Click
        ModChiamate.DoLogin(Me)
    End Sub
    Private Sub MnuStampaAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuStampaAll.Click
        Select Case TipoLista
            Case "Q"
                ' -1 is passed in place of the row index that the selection handler sends.
                ModChiamate.DoStampa("QRC", -1)
            Case "L"
                ModChiamate.DoStampa("LET", -1)
        End Select
    End Sub

    Private Sub MnuStampaSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuStampaSel.Click

        If aListMenu.SelectedRow Is Nothing Then Exit Sub
        ' Index 0 is the info row, so values below 1 mean no item is chosen. Row 1 is the first
        ' item, which matches the 1-based collections.
        Dim idRec As Integer = aListMenu.SelectedRow.Index

        If idRec < 1 Then
            MsgBox("Selezionare un elemento.", MsgBoxStyle.Information)
            Exit Sub
        End If

        Select Case TipoLista
            Case "Q"
                ModChiamate.DoStampa("QRC", idRec)
            Case "L"
                ModChiamate.DoStampa("LET", idRec)
        End Select

    End Sub
End Class
