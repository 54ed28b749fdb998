''' <summary>
''' Shows one touch list that mixes the jobs of one kind (Incasso, Guasti, Spostamenti, Attività, To
''' Do) with the locali that can start a new job, filtered by a search text and by the selected
''' giro. AttivaForm or a tab click sets TipoLista, InitForm rebinds the ListaLocaliUtility row
''' builder, and ListaFill rebuilds the rows from the shared job and locale collections, topping
''' them up from a web search when few rows match. Each row's last field holds a key that clicks and
''' Enter pass to CellSelect, which opens a detail form or deletes the job. ToLoad makes the next
''' activation refill the list once after a detail form was opened.
''' </summary>
Public Class fListaLocali
    ''' <summary>
    ''' One-letter list kind, "I", "G", "S", "A" or "T"; InitForm, ListaFill, CellSelect and the
    ''' print menus all branch on it, and TblLista_Click maps tab indexes 0 to 4 to it in that
    ''' order.
    ''' </summary>
    Public TipoLista As String
    ''' <summary>
    ''' Set by CellSelect before a detail form opens and cleared by ListaRefresh, so the list is
    ''' rebuilt once when this form is activated or focused again.
    ''' </summary>
    Private ToLoad As Boolean
    Private MyListaObjUtility As New ListaLocaliUtility
    ''' <summary>
    ''' Cell indexes of the edit and delete buttons in a row, set per list kind by InitForm and
    ''' compared with the clicked cell index in CellSelect.
    ''' </summary>
    Private btnIndexEdit As Integer
    Private btnIndexDelete As Integer
    ''' <summary>
    ''' Last of the search box, giro combo or list to get focus, tracked by their GotFocus handlers
    ''' and read by the arrow-key navigation in fListaLocali_KeyDown.
    ''' </summary>
    Private ActiveControl As Control

    ''' <summary>
    ''' Locali returned by the last web search; CellSelect resolves "LW" row keys by position in
    ''' this collection, so it must stay unchanged between a fill and the click on one of its rows.
    ''' </summary>
    Private LocaliListTemp As md_colLocaliList

    ''' <summary>
    ''' Rebuilds every row in three passes: jobs of the current kind, then locali from MyLocaliLst
    ''' (all of them, or only those of the selected giro in giro order), then web results. A
    ''' non-empty search text keeps an item only if its name contains the text, ignoring case; an
    ''' empty text keeps every item.
    ''' </summary>
    Private Sub ListaFill()
        Dim bAddNew As Boolean
        Dim I As Integer
        Dim ListaFilter As String
        Dim LData As String
        Dim LDataTxt As String
        Dim IData As String
        Dim lCount As Integer
        Dim ListaLocali() As String
        Dim WsData As String
        Try
            'AGGIORNAMENTO LISTA PER GUASTI

            aListMenu.DataRows.Clear()
            ' BeginUpdate holds off redrawing while rows are added; EndUpdate is called on both
            ' the normal and the error path so the list is never left locked.
            aListMenu.BeginUpdate()


            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

            LData = ""
            IData = ""
            LDataTxt = txtCerca.Text

            Select Case TipoLista
                Case "I"
                    For I = 1 To MyJobLocali.Count
                        ' Incasso jobs are matched on the locale name and kept only when
                        ' CheckProgressivo is above zero.
                        If ((Not (LDataTxt = "") And (InStr(MyJobLocali(I).Nome, LDataTxt, CompareMethod.Text) > 0)) Or LDataTxt = "") And (MyJobLocali(I).CheckProgressivo > 0) Then
                            MyListaObjUtility.AddIncasso(MyJobLocali(I))
                            lCount += 1
                        End If
                    Next
                    ' In Incasso mode, locali whose TipoUtilizzo contains "INC\" are left out of
                    ' the locale pass below.
                    IData = "INC\"
                Case "G"
                    For I = 1 To MyJobGuasti.Count
                        ' Guasti, Attività and To Do jobs hold only a locale id, so the name to
                        ' search is looked up in MyLocaliLst under the key "L" & id.
                        LData = MyLocaliLst("L" & MyJobGuasti(I).IdLocale).Nome
                        If ((Not (LDataTxt = "") And (InStr(LData, LDataTxt, CompareMethod.Text) > 0)) Or LDataTxt = "") Then
                            MyListaObjUtility.AddGuasto(MyJobGuasti(I))
                            lCount += 1
                        End If
                    Next
                Case "S"
                    For I = 1 To MyJobMove.Count
                        ' Spostamenti are searched on the provenance and destination texts joined
                        ' by a space, so a match in either place keeps the row.
                        LData = MyJobMove(I).ProvenienzaText & " " & MyJobMove(I).DestinazioneText
                        If ((Not (LDataTxt = "") And (InStr(LData, LDataTxt, CompareMethod.Text) > 0)) Or LDataTxt = "") Then
                            MyListaObjUtility.AddSpostamento(MyJobMove(I))
                            lCount += 1
                        End If
                    Next
                Case "A"
                    For I = 1 To MyJobAttivita.Count
                        LData = MyLocaliLst("L" & MyJobAttivita(I).Idlocale).Nome
                        If ((Not (LDataTxt = "") And (InStr(LData, LDataTxt, CompareMethod.Text) > 0)) Or LDataTxt = "") Then
                            MyListaObjUtility.AddAttivita(MyJobAttivita(I))
                            lCount += 1
                        End If
                    Next
                Case "T"
                    For I = 1 To MyJobTodo.Count
                        LData = MyLocaliLst("L" & MyJobTodo(I).Idlocale).Nome
                        If ((Not (LDataTxt = "") And (InStr(LData, LDataTxt, CompareMethod.Text) > 0)) Or LDataTxt = "") Then
                            MyListaObjUtility.AddTodo(MyJobTodo(I))
                            lCount += 1
                        End If
                    Next
            End Select

            ' The hint row is added when no job matched, even if locale rows follow it; it does
            ' not count toward lCount.
            If lCount = 0 Then
                MyListaObjUtility.AddRigaInfo("Nessun elemento, per aggiungere", "cliccare su un locale della lista.")
            End If

            ListaFilter = ""

            ' SelectedGiro 0 means all giri, leaving ListaFilter empty so no locale is dropped by
            ' giro.
            If MyLocalSettings.SelectedGiro > 0 Then
                ListaFilter = MyParameters.Giri("G" & MyLocalSettings.SelectedGiro).IdLocali
            End If

            ' Without giro sorting or without a giro filter, locali keep the order of MyLocaliLst
            ' and the giro, if any, only filters.
            If (MyLocalSettings.UseSortByGiro = 0) Or (ListaFilter.Length = 0) Then
                For I = 1 To MyLocaliLst.Count

                    bAddNew = False

                    If ((Not (LDataTxt = "") And (InStr(MyLocaliLst(I).Nome, LDataTxt, CompareMethod.Text) > 0)) Or LDataTxt = "") Then
                        bAddNew = True
                    End If

                    ' IdLocali is matched with commas on both sides, so for a list ",3,17," the id
                    ' 17 matches ",17," while the id 7 does not match at all.
                    If (Not (ListaFilter = "") And (InStr(ListaFilter, "," & MyLocaliLst(I).IdDb & ",", CompareMethod.Text) = 0)) Then
                        bAddNew = False
                    End If

                    If (Not (IData = "") And (InStr(MyLocaliLst(I).TipoUtilizzo, IData, CompareMethod.Text) > 0)) Then
                        bAddNew = False
                    End If

                    If bAddNew = True Then
                        MyListaObjUtility.AddLocaleGen(MyLocaliLst(I))
                        lCount += 1
                    End If

                Next
            Else 'VALIDATO GIRO
                ' In giro order, locali appear in the order of the giro's id list; empty entries
                ' from its leading and trailing commas give keys that KeyExist checks before any
                ' lookup.
                ListaLocali = Split(ListaFilter, ",")
                For I = 0 To ListaLocali.Length - 1
                    If MyLocaliLst.KeyExist("L" & ListaLocali(I)) Then
                        bAddNew = False

                        If ((Not (LDataTxt = "") And (InStr(MyLocaliLst("L" & ListaLocali(I)).Nome, LDataTxt, CompareMethod.Text) > 0)) Or LDataTxt = "") Then
                            bAddNew = True
                        End If

                        If (Not (IData = "") And (InStr(MyLocaliLst("L" & ListaLocali(I)).TipoUtilizzo, IData, CompareMethod.Text) > 0)) Then
                            bAddNew = False
                        End If

                        If bAddNew = True Then
                            MyListaObjUtility.AddLocaleGen(MyLocaliLst("L" & ListaLocali(I)))
                            lCount += 1
                        End If
                    End If
                Next

            End If

            ' The web search runs only when the rows so far are at most NumMinimoLista, MnuAll is
            ' checked and there is search text; for example with NumMinimoLista 3, two rows
            ' trigger it and four do not.
            If lCount < MyLocalSettings.NumMinimoLista + 1 And MnuAll.Checked And Not (txtCerca.Text = "") Then
                WsData = silWS_GetLocaleList(txtCerca.Text)

                LocaliListTemp = New md_colLocaliList
                LocaliListTemp = GenFileManager.LoadLocaliList_XML(WsData)

                For I = 1 To LocaliListTemp.Count

                    MyListaObjUtility.AddLocaleWeb(LocaliListTemp(I))
                    lCount += 1

                Next
            End If


            ' The counter shows jobs, locali and web results together.
            LblCoout.Text = lCount

            aListMenu.EndUpdate()

        Catch exThrown As Exception
            ' Any failure is only logged, leaving whatever rows were added before it.
            MyLocalSettings.Logger.WriteLog("ERRORE Lista Fill " & exThrown.Message)
            aListMenu.EndUpdate()
        End Try

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

    End Sub

    ''' <summary>
    ''' Fills the giro combo with an "all" entry and each loaded giro, and preselects the one
    ''' matching SelectedGiro. Each text ends with 60 spaces and the id so that
    ''' CmbGiro_SelectedIndexChanged can read the id back from its last five characters; the "all"
    ''' entry yields 0.
    ''' </summary>
    Private Sub GiriSet()
        'GENERAZIONE LISTA GIRI
        Dim K As Integer
        Dim C As Integer
        Try
            ' C stays 0, the "all" entry, when the saved giro is not among the loaded ones.
            C = 0
            CmbGiro.Items.Clear()
            CmbGiro.Items.Add("(Tutti i giri caricati)" & StrDup(60, " ") & "0")
            For K = 1 To MyParameters.Giri.Count
                If MyParameters.Giri(K).Loaded Then
                    CmbGiro.Items.Add("Giro del " & MyParameters.Giri(K).Giorno & " - " & MyParameters.Giri(K).Descrizione & StrDup(60, " ") & MyParameters.Giri(K).ID)
                    If CDbl(MyParameters.Giri(K).ID) = MyLocalSettings.SelectedGiro Then
                        C = CmbGiro.Items.Count - 1
                    End If
                End If
            Next
            CmbGiro.SelectedIndex = C

        Catch ex As Exception
            MyLocalSettings.Logger.WriteLog("ERRORE LoadCombo Giri: " & Err.Description)
        End Try
    End Sub


    ''' <summary>
    ''' Sets the title with the job count and the button cell indexes for the current kind, then
    ''' creates a fresh ListaLocaliUtility bound to this list, its image list and the theme styles;
    ''' it must run before ListaFill whenever TipoLista changes.
    ''' </summary>
    Private Sub InitForm()


        Select Case TipoLista
            Case "I"
                Me.Text = "Incasso (" & MyJobLocali.Count & ")"
                btnIndexEdit = 6
                btnIndexDelete = 7
            Case "G"
                Me.Text = "Guasti (" & MyJobGuasti.Count & ")"
                btnIndexEdit = 7
                btnIndexDelete = 8
            Case "S"
                Me.Text = "Spostamenti (" & MyJobMove.Count & ")"
                btnIndexEdit = 7
                btnIndexDelete = 8

            Case "A"
                Me.Text = "Attività (" & MyJobAttivita.Count & ")"
                btnIndexEdit = 7
                btnIndexDelete = 8
            Case "T"
                Me.Text = "To Do (" & MyJobTodo.Count & ")"
                ' For "T" only the delete index is set here, so btnIndexEdit keeps the value from
                ' the previous kind or 0.
                btnIndexDelete = 8
        End Select

        MyListaObjUtility = New ListaLocaliUtility
        MyListaObjUtility.curLista = aListMenu
        MyListaObjUtility.curImageList = ImgLista

        MyListaObjUtility.TemaMain = Tema.ListaMainItem
        MyListaObjUtility.TemaSmall = Tema.ListaSmallItem
        MyListaObjUtility.TemaInfo = Tema.ListaInfoItem

        MyListaObjUtility.Init(TipoLista)

    End Sub

    ''' <summary>
    ''' Entry point that opens the form on one list kind: selects the matching tab, shows only tabs
    ''' the user is authorised for, builds the rows and the giro combo, then shows the form.
    ''' </summary>
    Public Sub AttivaForm(ByVal sTipoLista As String)


        TipoLista = sTipoLista

        Select Case TipoLista
            Case "I"
                TblLista.SelectedIndex = 0
            Case "G"
                TblLista.SelectedIndex = 1
            Case "S"
                TblLista.SelectedIndex = 2
            Case "A"
                TblLista.SelectedIndex = 3
            Case "T"
                TblLista.SelectedIndex = 4
        End Select

        TblLista.Items.Item(0).Visible = MAIN_GetAutorizzazione("I") > 0
        TblLista.Items.Item(1).Visible = MAIN_GetAutorizzazione("G") > 0
        TblLista.Items.Item(2).Visible = MAIN_GetAutorizzazione("S") > 0
        TblLista.Items.Item(3).Visible = MAIN_GetAutorizzazione("A") > 0
        ' The To Do tab is shown by the authorisation code "C", not "T".
        TblLista.Items.Item(4).Visible = MAIN_GetAutorizzazione("C") > 0

        InitForm()

        ListaFill()

        GiriSet()
        ' The web-search menu is restored from the saved setting; MnuAll_Click keeps the two in
        ' step.
        MnuAll.Checked = MyLocalSettings.EnableMoneyGateSearch > 0
        Me.Show()

    End Sub


    Private Sub MnuUscita_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        DoExit()
    End Sub


    ''' <summary>
    ''' Refills only when a CellSelect has armed ToLoad, so plain activations and focus changes
    ''' don't rebuild the list.
    ''' </summary>
    Private Sub ListaRefresh()
        If (ToLoad = True) Then
            'AGGIORNAMENTO LISTA PER INCASSI LOCALE
            ToLoad = False
            ListaFill()
        End If
    End Sub

    Private Sub fListaLocali_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated

        ListaRefresh()


    End Sub

    Private Sub fListaLocali_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus
        ListaRefresh()
    End Sub

    Private Sub fListaLocali_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LblCoout.ForeColor = Tema.LabelColor
    End Sub

    Private Sub MnuUscita_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuUscita.Click
        DoExit()
    End Sub

    ''' <summary>
    ''' Stretches the list to the bottom and right of the client area, leaving 2 pixels; errors
    ''' while resizing are ignored.
    ''' </summary>
    Private Sub fListaLocali_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try
            aListMenu.Height = Me.ClientSize.Height - aListMenu.Location.Y - 2
            aListMenu.Width = Me.ClientSize.Width - aListMenu.Location.X - 2
        Catch ex As Exception
        End Try
    End Sub


    Private Sub MnuGiro_click(ByVal sender As Object, ByVal e As System.EventArgs, ByVal ID As Long)
        MsgBox(sender.ToString)
    End Sub


    ''' <summary>
    ''' Fires once after typing pauses; disabling the timer first keeps it from firing again.
    ''' </summary>
    Private Sub TmrSearch_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TmrSearch.Tick
        TmrSearch.Enabled = False
        ListaFill()
    End Sub

    Private Sub MnuLogout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuLogout.Click
        DoLogin(Me)
    End Sub

    ''' <summary>
    ''' Toggles the web search, stores it in EnableMoneyGateSearch as 1 or 0, saves the ini file and
    ''' rebuilds the list under the new setting.
    ''' </summary>
    Private Sub MnuAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuAll.Click


        MnuAll.Checked = Not MnuAll.Checked

        If MnuAll.Checked = True Then
            MyLocalSettings.EnableMoneyGateSearch = 1
        Else
            MyLocalSettings.EnableMoneyGateSearch = 0
        End If
        MyLocalSettings.saveFileIni()

        ListaFill()

    End Sub

    Private Sub CmbGiro_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmbGiro.GotFocus

        ActiveControl = CmbGiro
    End Sub


    Private Sub CmbGiro_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmbGiro.SelectedIndexChanged
        ' The last five characters hold the id padded by the spaces GiriSet added, for example "
        ' 12" gives 12, so ids of up to five digits are read back.
        MyLocalSettings.SelectedGiro = CLng(Microsoft.VisualBasic.Right(CmbGiro.Text, 5))
        ListaFill()
    End Sub

    ''' <summary>
    ''' The box's button clears the search and refills at once instead of waiting for the timer.
    ''' </summary>
    Private Sub txtCerca_ButtonClick(ByVal sender As Object, ByVal e As Renvaren.Controls.CommonControls.TouchTextBoxButtonEventArgs) Handles txtCerca.ButtonClick

        txtCerca.Text = ""
        ListaFill()
    End Sub

    Private Sub txtCerca_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCerca.GotFocus
        ActiveControl = txtCerca
        ' MyInput is enabled only while the search box has focus.
        MyInput.Enabled = True
    End Sub


    Private Sub txtCerca_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCerca.LostFocus
        MyInput.Enabled = False
    End Sub


    Private Sub txtCerca_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtCerca.TextChanged

        ' Disabling then enabling restarts the timer, so each keystroke pushes the refill back and
        ' only the last one triggers it.
        TmrSearch.Enabled = False
        TmrSearch.Enabled = True

    End Sub

    ''' <summary>
    ''' Acts on a row key: BtnNumer 0 or the edit index opens the detail form, the delete index
    ''' removes the job. Keys with "LL" plus a MyLocaliLst index or "LW" plus a LocaliListTemp index
    ''' first add that locale to MyJobLocali under "L" &amp; IdDb, so the form works on a new job
    ''' for it; other keys name an existing job. "NONE" and empty keys do nothing.
    ''' </summary>
    Private Sub CellSelect(ByVal Key As String, ByVal BtnNumer As Integer)
        Dim NewLocale As Boolean
        Dim newLocaleId As Long
        Dim JobKey As String
        Dim i As Integer
        Dim w As Integer
        Try


            JobKey = ""

            If (Key = "NONE") Or (Key = "") Then
                Exit Sub
            End If

            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

            If InStr(Key, "LL") > 0 Then
                ' Mid from position 3 drops the prefix, so "LL12" gives index 12.
                i = Mid(Key, 3)
                newLocaleId = MyLocaliLst(i).IdDb
                NewLocale = True
                GenFileManager.AddLocaliJob(i, newLocaleId, "Loading Lista Locali")

                JobKey = "L" & newLocaleId
                ' Locali from the local list are added with SkipOnSave True, those from the web
                ' search below with SkipOnSave False.
                MyJobLocali(JobKey).SkipOnSave = True
                MyJobLocali(JobKey).VerificaSocietaConcessionari()

            End If


            If InStr(Key, "LW") > 0 Then
                w = Mid(Key, 3)
                newLocaleId = LocaliListTemp(w).IdDb
                NewLocale = True
                GenFileManager.AddLocaliNew(LocaliListTemp(w))
                JobKey = "L" & newLocaleId
                MyJobLocali(JobKey).SkipOnSave = False
                MyJobLocali(JobKey).VerificaSocietaConcessionari()

            End If


            If BtnNumer = 0 Or BtnNumer = btnIndexEdit Then
                ' Arms ToLoad so the list is rebuilt when this form regains activation after the
                ' detail form.
                ToLoad = True
                Select Case TipoLista
                    Case "I"
                        If JobKey = "" Then
                            ' A job row's own key is already the MyJobLocali key; for locale rows
                            ' JobKey was built above.
                            JobKey = Key
                        End If
                        Dim FormIncasso As New fIncassoMain
                        Dim xlocal As New md_clsLocale
                        xlocal = MyJobLocali(JobKey)
                        FormIncasso.AttivaForm(xlocal)
                        FormIncasso.Owner = Me
                    Case "G"
                        Dim FormGuasto As New fdtlGuasto
                        Dim xGuasto As New md_clsGuasto
                        ' A locale row starts a new guasto that only carries the locale id; a job
                        ' row edits the stored guasto.
                        If NewLocale = True Then
                            xGuasto.IdLocale = newLocaleId
                        Else
                            xGuasto = MyJobGuasti(Key)
                        End If
                        FormGuasto.AttivaForm(xGuasto)
                    Case "A"
                        Dim FormAttivita As New fdtlAttivita
                        Dim xAttivita As New md_clsAttivita
                        If NewLocale = True Then
                            xAttivita.Idlocale = newLocaleId
                        Else
                            xAttivita = MyJobAttivita(Key)
                        End If
                        FormAttivita.AttivaForm(xAttivita)
                    Case "S"
                        Dim FormSpostamento As New dtlSpostamento
                        Dim xSposta As New md_clsSpostamento
                        If NewLocale = False Then
                            xSposta = MyJobMove(Key)
                            ' For "IN" and "CHA" moves the form gets the destination locale, for
                            ' other directions the provenance locale.
                            If xSposta.Direzione = "IN" Or xSposta.Direzione = "CHA" Then
                                FormSpostamento.AttivaForm(xSposta, MyJobLocali("L" & xSposta.DestinazioneId))
                            Else
                                FormSpostamento.AttivaForm(xSposta, MyJobLocali("L" & xSposta.ProvenienzaId))
                            End If
                        Else
                            FormSpostamento.AttivaForm(xSposta, MyJobLocali(JobKey))
                        End If


                End Select
            End If

            If BtnNumer = btnIndexDelete Then
                ' Incasso jobs are never deleted; the user is told so instead.
                If TipoLista <> "I" Then
                    If MsgBox("Vuoi cancellare l'elemento selezionato?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        Select Case TipoLista
                            Case "I"
                            Case "G"
                                MyJobGuasti.Remove(Key)
                            Case "A"
                                MyJobAttivita.Remove(Key)
                            Case "S"
                                MyJobMove.Remove(Key)
                            Case "T"
                                MyJobTodo.Remove(Key)
                        End Select
                        ' The work file is saved right after the removal so the deletion persists,
                        ' then the list is rebuilt without that row.
                        GenFileManager.SaveFileWork("Save on lista locali")
                        ListaFill()
                    End If
                Else
                    MsgBox("I locali non possono essere cancellati!", MsgBoxStyle.Information)
                End If
            End If


        Catch ex As Exception
            ' Errors from lookups or forms are shown to the user and the cursor is reset below.
            MsgBox(Err.Description)
        End Try

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

    End Sub


    ''' <summary>
    ''' The row key is read from the row's last field; the clicked cell index tells CellSelect
    ''' whether edit, delete or neither was pressed.
    ''' </summary>
    Private Sub aListMenu_ButtonClick(ByVal sender As Object, ByVal e As Renvaren.Controls.AdvancedList.CellEventArgs) Handles aListMenu.ButtonClick

        Dim SelectedJobKey As String
        SelectedJobKey = e.DataRow.StringData(e.DataRow.FieldCount - 1)


        CellSelect(SelectedJobKey, e.CellIndex)

    End Sub

    Private Sub aListMenu_CellClick(ByVal sender As Object, ByVal e As Renvaren.Controls.AdvancedList.CellEventArgs) Handles aListMenu.CellClick
        Dim SelectedJobKey As String
        SelectedJobKey = e.DataRow.StringData(e.DataRow.FieldCount - 1)


        ' A click on a cell outside the buttons counts as edit, so 0 is passed.
        CellSelect(SelectedJobKey, 0)

    End Sub


    Private Sub aListMenu_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles aListMenu.GotFocus

        ActiveControl = aListMenu
    End Sub

    ''' <summary>
    ''' Enter on the selected row acts like a cell click; a missing selection throws and is ignored.
    ''' </summary>
    Private Sub aListMenu_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles aListMenu.KeyPress
        If e.KeyChar = ChrW(Keys.Enter) Then
            Try
                Dim SelectedJobKey As String
                SelectedJobKey = aListMenu.SelectedRow(aListMenu.SelectedRow.FieldCount - 1)


                CellSelect(SelectedJobKey, 0)

            Catch ex As Exception

            End Try

        End If

    End Sub

    ''' <summary>
    ''' Arrow-key moves between search box, giro combo and list: Up from the combo's first entry
    ''' goes to the search box, Up from the list's top row goes to the combo, Down from the combo's
    ''' last entry goes to the list and Down from the search box goes to the combo. Before any
    ''' tracked control had focus ActiveControl is Nothing, and the exception from reading its Name
    ''' is swallowed.
    ''' </summary>
    Private Sub fListaLocali_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Try


            If e.KeyCode = Keys.Up Then
                If ActiveControl.Name = CmbGiro.Name And CmbGiro.SelectedIndex < 1 Then
                    txtCerca.Focus()
                End If
                If ActiveControl.Name = aListMenu.Name And aListMenu.SelectedRow.Index < 1 Then
                    CmbGiro.Focus()
                End If
            End If

            If e.KeyCode = Keys.Down Then

                If ActiveControl.Name = CmbGiro.Name And CmbGiro.SelectedIndex = CmbGiro.Items.Count - 1 Then
                    aListMenu.Focus()
                End If
                If ActiveControl.Name = txtCerca.Name Then
                    CmbGiro.Focus()
                End If


            End If


            If e.KeyCode = Keys.Left Then
            End If

            If e.KeyCode = Keys.Right Then
            End If

            If e.KeyCode = Keys.Enter Then
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The tab indexes follow the same order as AttivaForm; the form is reinitialised before the
    ''' refill so the buttons match the new kind.
    ''' </summary>
    Private Sub TblLista_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TblLista.Click
        Select Case TblLista.SelectedIndex
            Case 0
                TipoLista = "I"
            Case 1
                TipoLista = "G"
            Case 2
                TipoLista = "S"
            Case 3
                TipoLista = "A"
            Case 4
                TipoLista = "T"
        End Select

        InitForm()

        ListaFill()

    End Sub


    Private Sub MnuRiepilogo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuRiepilogo.Click
        DoRiepilogo()
    End Sub

    Private Sub MnuSincronizzazione_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuSincronizzazione.Click
        DoSincronizzazione()
        ' The list is rebuilt because synchronising can change the job and locale collections.
        ListaFill()
    End Sub

    Private Sub MnuSetup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuSetup.Click
        DoSetup()
    End Sub

    Private Sub MnuBack_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuBack.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Prints the whole list of the current kind, passing -1 where CmbStampaSel passes a 1-based
    ''' position.
    ''' </summary>
    Private Sub MnuStampaAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuStampaAll.Click
        Select Case TipoLista
            Case "I"
                DoStampa("INC", -1)
            Case "G"
                DoStampa("GUA", -1)
            Case "S"
                DoStampa("SPO", -1)
            Case "A"
                DoStampa("ATT", -1)
            Case "T"

        End Select
    End Sub

    Private Sub MnuStampaSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuStampaSel.Click
        Dim SelectedLocal As String
        Dim LanWin As Integer
        If IsNothing(aListMenu.SelectedRow) Then
            Exit Sub
        End If

        SelectedLocal = aListMenu.SelectedRow(aListMenu.SelectedRow.FieldCount - 1)

        ' Hint rows and locale rows have no job behind them, so nothing is printed for them.
        If SelectedLocal = "NONE" Or InStr(SelectedLocal, "LL") > 0 Then
            MsgBox("Nessun elemento selezionato!", MsgBoxStyle.Information)
            Exit Sub
        End If

        ' A search hides rows, so the job's 1-based position in its own list is found by the row's
        ' key.
        Select Case TipoLista
            Case "I"
                DoStampaIncassi(MyJobLocali(SelectedLocal))
            Case "G"
                For LanWin = 1 To MyJobGuasti.Count
                    ' If no key matches, the loop leaves LanWin at Count + 1.
                    If MyJobGuasti(LanWin).Key = SelectedLocal Then Exit For
                Next
                DoStampa("GUA", LanWin)
            Case "S"
                For LanWin = 1 To MyJobMove.Count
                    If MyJobMove(LanWin).Key = SelectedLocal Then Exit For
                Next
                DoStampa("SPO", LanWin)
            Case "A"
                For LanWin = 1 To MyJobAttivita.Count
                    If MyJobAttivita(LanWin).Key = SelectedLocal Then Exit For
                Next
                DoStampa("ATT", LanWin)
            Case "T"

        End Select

    End Sub

    Private Sub MnuSacchi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuSacchi.Click
        DoListaSacchi()
    End Sub
End Class
