''' <summary>
''' Shows one venue's collection data in a single list control, rebuilt for whichever of four views
''' the tab strip selects: the summary with warnings and totals, the devices, a view built by the
''' link helper, and faults, activities and moves. AttivaForm stores the locale, fills the header
''' and opens the "L" view. Tab clicks run Lista_Set and then Lista_Fill, and list button clicks go
''' through Lista_Select and, for the summary view, on to CellLocaliSelect. Handlers share four
''' pieces of state: TipoLista picks the view, RowSelected restores the highlighted row after a
''' refill, ToLoad asks the GotFocus handler to refill after a detail form, and MsgDisplayed limits
''' the warning box. Many edits end with the locale recomputing its progressives and derived
''' postings, then SAVE_Locale, which writes only when the locale reports changes, then Lista_Fill.
''' </summary>
Public Class fIncassoMain
    ''' <summary>
    ''' Every method reads this, so AttivaForm must run before anything else on the form.
    ''' </summary>
    Private CurLocale As md_clsLocale
    ''' <summary>
    ''' The three list helpers are each bound to aListMenuA in Lista_Set before they are used;
    ''' MyListaStampeAzioni serves both the "S" and the "X" view.
    ''' </summary>
    Private MyListaLocale As New ListaIncassiLocaleUtility
    Private MyListaApparecchi As New ListaIncassiApparecchiUtility
    Private MyListaStampeAzioni As New ListaLinkUtility
    ''' <summary>
    ''' One of "L", "A", "S" or "X"; it chooses the helper in Lista_Set, the fill routine in
    ''' Lista_Fill and the click routing in Lista_Select.
    ''' </summary>
    Private TipoLista As String
    ''' <summary>
    ''' Set True after a detail form for an existing fault, activity or move is opened, so the next
    ''' GotFocus refills the list; Lista_Fill clears it.
    ''' </summary>
    Private ToLoad As Boolean
    ''' <summary>
    ''' Row index reselected after each refill; Lista_Set resets it to -1, and an index the list
    ''' rejects is caught and ignored in Lista_Fill.
    ''' </summary>
    Private RowSelected As Integer
    ''' <summary>
    ''' Keeps the locale warning from popping up on every focus; the sospeso and LDS edits clear it
    ''' so the warning is shown again.
    ''' </summary>
    Private MsgDisplayed As Boolean

#Region " Gestione Lista "
    ''' <summary>
    ''' The order matters: CurLocale must be set before the header and list read it, and TipoLista
    ''' before Lista_Set picks the helper.
    ''' </summary>
    Public Sub AttivaForm(ByRef oCurlocale As md_clsLocale)
        CurLocale = oCurlocale

        MainData_Set()


        TipoLista = "L"

        Lista_Set()
        Lista_Fill()

        ' Logged before the form is shown, so the trace is written even when AttivaForm is the
        ' only call.
        Call MyLocalSettings.Logger.Trace("Scheda Locale", "Aperta la scheda di " & CurLocale.Nome, "G")

        Me.Show()

    End Sub


    ''' <summary>
    ''' Also called by AggiornaLocale after the name and address fields have been overwritten.
    ''' </summary>
    Private Sub MainData_Set()

        LblLocaleNome.Text = CurLocale.Nome
        LblLocaleIndirizzo.Text = CurLocale.Localita & " - " & CurLocale.Indirizzo

    End Sub

    ''' <summary>
    ''' Clears only the rows and keeps the templates, so it relies on Lista_Set having already
    ''' configured the helper for the current TipoLista.
    ''' </summary>
    Private Sub Lista_Fill()
        aListMenuA.DataRows.Clear()
        aListMenuA.BeginUpdate()


        Select Case TipoLista
            Case "L"
                ListaLocale_Fill()
            Case "A"
                ListaApparecchi_Fill()
            Case "X"
                ListaAzioni_Fill()
        End Select

        aListMenuA.EndUpdate()
        ' Reselects the stored row; when RowSelected is -1 or past the last row the exception is
        ' swallowed and no row is selected.
        Try
            aListMenuA.DataRows(RowSelected).Selected = True
            aListMenuA.EnsureVisible(aListMenuA.DataRows(RowSelected))
        Catch
        End Try
        ' Reset here so that GotFocus does not refill a second time after a refill that has just
        ' happened.
        ToLoad = False
    End Sub

    ''' <summary>
    ''' Routes a list button click by the current view; for the summary and action views the item
    ''' key is read from the last field of the clicked data row.
    ''' </summary>
    Private Sub Lista_Select(ByVal e As Renvaren.Controls.AdvancedList.CellEventArgs)
        Dim tmpkey As String
        Select Case TipoLista
            Case "L"
                tmpkey = e.DataRow.StringData(e.DataRow.FieldCount - 1)
                RowSelected = e.RowIndex
                ' The cell index is passed as the button number, and CellLocaliSelect treats 1, 2,
                ' 3 and 4 differently.
                CellLocaliSelect(tmpkey, e.CellIndex)
            Case "A"
                ' Cells 0 to 4 do nothing; from cell 5 onwards tipo is CellIndex minus 5, so cell
                ' 7 gives 2, while any device with category "CHA" always gets 3.
                If e.CellIndex > 4 Then
                    Dim frm As New fApparecchio
                    Dim tipo As Integer
                    ' The row index is zero-based and the device collection one-based, hence the
                    ' +1; this holds only while rows appear in the order ListaApparecchi_Fill adds
                    ' them.
                    If CurLocale.Apparecchi.Item(e.RowIndex + 1).Categoria = "CHA" Then
                        tipo = 3
                    Else
                        tipo = e.CellIndex - 5
                    End If
                    RowSelected = e.RowIndex
                    Call frm.AttivaForm(tipo, CurLocale.Apparecchi.Item(e.RowIndex + 1), CurLocale.Nome, CurLocale.Key)
                    ' Once the device form returns, a changed locale has LDS withdrawal, return
                    ' and collection withdrawal recomputed in this order before it is saved.
                    If CurLocale.SomeThingAsChanged() Then
                        Call CurLocale.ExecutePrelievoLDS()
                        Call CurLocale.ExecuteRientro()
                        Call CurLocale.ExecutePrelievoIncasso()

                        ' With setting UAAL non-zero, advance payments are also applied
                        ' automatically, after the three postings and before the save.
                        If (MAIN_GetSetting("UAAL") <> 0) Then
                            Call MyLocalSettings.Logger.WriteLog("UTILIZZO AUTOMATICO ACCONTI [UAAL]")
                            Call CurLocale.ExecuteUtilizzoAcconti()
                        End If

                        Call SAVE_Locale()
                    End If
                    ' Runs whether or not anything changed, so the edited device row shows its new
                    ' values and RowSelected is reselected.
                    Lista_Fill()
                End If
            Case "X"
                tmpkey = e.DataRow.StringData(e.DataRow.FieldCount - 1)
                RowSelected = e.RowIndex

                ' Title button keys such as "ADD_GUA" have "GUA" at characters 5 to 7 and open a
                ' blank record; any other key is dispatched on its first character to the matching
                ' global collection.
                Select Case Mid(tmpkey, 5, 3)
                    Case "GUA"
                        Dim frm As New fdtlGuasto
                        Dim oguasto As New md_clsGuasto
                        ' A new fault or activity is prefilled only with this locale's database
                        ' id.
                        oguasto.IdLocale = CurLocale.IdDb
                        frm.AttivaForm(oguasto)
                    Case "ATT"
                        Dim frm As New fdtlAttivita
                        Dim oatt As New md_clsAttivita
                        oatt.Idlocale = CurLocale.IdDb
                        frm.AttivaForm(oatt)
                    Case "SPO"
                        Dim frm As New dtlSpostamento
                        Dim omove As New md_clsSpostamento
                        frm.AttivaForm(omove, CurLocale)
                    Case Else
                        Select Case Mid(tmpkey, 1, 1)
                            Case "G"
                                Dim frm As New fdtlGuasto
                                Dim oguasto As New md_clsGuasto
                                oguasto = MyJobGuasti.Item(tmpkey)
                                frm.AttivaForm(oguasto)
                                ' The item lives in a global job collection, so the list is
                                ' refreshed on the next focus rather than here.
                                ToLoad = True
                            Case "A"
                                Dim frm As New fdtlAttivita
                                Dim oatt As New md_clsAttivita
                                oatt = MyJobAttivita.Item(tmpkey)
                                frm.AttivaForm(oatt)
                                ToLoad = True
                            Case "S"
                                Dim frm As New dtlSpostamento
                                Dim omove As New md_clsSpostamento
                                omove = MyJobMove.Item(tmpkey)
                                ' Moves with direction "IN" or "CHA" are opened against their
                                ' destination locale and all others against their origin, each
                                ' looked up with key "L" followed by the id.
                                If omove.Direzione = "IN" Or omove.Direzione = "CHA" Then
                                    frm.AttivaForm(omove, MyJobLocali.Item("L" & omove.DestinazioneId))
                                Else
                                    frm.AttivaForm(omove, MyJobLocali.Item("L" & omove.ProvenienzaId))
                                End If
                                ToLoad = True
                        End Select
                End Select
        End Select
    End Sub

    ''' <summary>
    ''' Resets templates, rows and the selected row, binds the helper for TipoLista to the shared
    ''' list and image list, and moves the tab strip to the matching page.
    ''' </summary>
    Private Sub Lista_Set()
        aListMenuA.Templates.Clear()
        aListMenuA.DataRows.Clear()
        RowSelected = -1
        Select Case TipoLista
            Case "L"
                MyListaLocale.curImageList = ImgLista
                MyListaLocale.curLista = aListMenuA
                MyListaLocale.TemaMain = Tema.MainMenuItem
                MyListaLocale.TemaTitolo = Tema.ListaFooter
                MyListaLocale.Init()
                TblLocale.SelectedIndex = 0
            Case "A"
                MyListaApparecchi.curImageList = ImgApparecchi
                MyListaApparecchi.curLista = aListMenuA
                MyListaApparecchi.TemaMain = Tema.MainMenuItem
                MyListaApparecchi.Init(False)
                TblLocale.SelectedIndex = 1
            ' The "S" and "X" views configure the same helper identically and differ only in the
            ' tab index.
            Case "S"
                MyListaStampeAzioni.curImageList = ImgLista
                MyListaStampeAzioni.curLista = aListMenuA
                MyListaStampeAzioni.TemaMain = Tema.MainMenuItem
                MyListaStampeAzioni.TemaTitolo = Tema.ListaFooter
                MyListaStampeAzioni.Init()
                TblLocale.SelectedIndex = 2
            Case "X"
                MyListaStampeAzioni.curImageList = ImgLista
                MyListaStampeAzioni.curLista = aListMenuA
                MyListaStampeAzioni.TemaMain = Tema.MainMenuItem
                MyListaStampeAzioni.TemaTitolo = Tema.ListaFooter
                MyListaStampeAzioni.Init()
                TblLocale.SelectedIndex = 3
        End Select
    End Sub

#End Region



#Region " Componenti 'Apparecchi' "
    ''' <summary>
    ''' Adds the devices in collection order, from 1 to Count; Lista_Select maps a clicked row back
    ''' to a device by that same position.
    ''' </summary>
    Private Sub ListaApparecchi_Fill()
        Dim i As Integer


        For i = 1 To CInt(CurLocale.Apparecchi.Count())
            MyListaApparecchi.AddApparecchio(CurLocale.Apparecchi.Item(i))
        Next

    End Sub

    ''' <summary>
    ''' Each section (faults, activities, moves) is added only when MAIN_GetAutorizzazione returns
    ''' more than zero for its letter, and each title carries an "ADD_" key that Lista_Select uses
    ''' to create a new item.
    ''' </summary>
    Private Sub ListaAzioni_Fill()
        Dim i As Integer

        If MAIN_GetAutorizzazione("G") > 0 Then
            MyListaStampeAzioni.AddTitolo("Guasti", "ADD_GUA")
            For i = 1 To CInt(MyJobGuasti.Count)
                ' The global collections hold items for every locale, so only those whose locale
                ' id matches this one are listed.
                If MyJobGuasti.Item(i).IdLocale = CurLocale.IdDb Then
                    ' The row text comes from the device found by FindByCat using the fault's
                    ' device id and category.
                    MyListaStampeAzioni.AddInfoBtn(CurLocale.Apparecchi.FindByCat(MyJobGuasti.Item(i).ApparecchioId, MyJobGuasti.Item(i).ApparecchioCategoria), "GUASTO", MyJobGuasti.Item(i).Key, "2")
                End If
            Next
        End If

        If MAIN_GetAutorizzazione("A") > 0 Then
            MyListaStampeAzioni.AddTitolo("Attività", "ADD_ATT")
            For i = 1 To CInt(MyJobAttivita.Count)
                If MyJobAttivita.Item(i).Idlocale = CurLocale.IdDb Then
                    MyListaStampeAzioni.AddInfoBtn(MyJobAttivita.Item(i).Descrizione, "Attivita", MyJobAttivita.Item(i).Key, "2")
                End If
            Next
        End If

        If MAIN_GetAutorizzazione("S") > 0 Then
            MyListaStampeAzioni.AddTitolo("Spostamenti", "ADD_SPO")
            For i = 1 To CInt(MyJobMove.Count)
                ' A move appears as an install row when this locale is its destination and as a
                ' removal row when it is the origin, so a move with both ids equal to this locale
                ' is listed twice.
                If MyJobMove.Item(i).DestinazioneId = CurLocale.IdDb Then MyListaStampeAzioni.AddInfoBtn("Inst.: " & MyJobMove.Item(i).ProvenienzaText, " ", MyJobMove.Item(i).Key, "2")
                If MyJobMove.Item(i).ProvenienzaId = CurLocale.IdDb Then MyListaStampeAzioni.AddInfoBtn("Dins.: " & MyJobMove.Item(i).DestinazioneText, " ", MyJobMove.Item(i).Key, "2")
            Next

        End If

    End Sub
#End Region


#Region " Componenti 'Locale' "

    ''' <summary>
    ''' Builds the summary sections in a fixed order; section title keys ("ACC", "SOS", "LDS",
    ''' "SCO", "UTI", "VER") and command keys ("UAC", "USL", "ISO", "ISX") are what CellLocaliSelect
    ''' later dispatches on.
    ''' </summary>
    Private Sub ListaLocale_Fill()
        Dim i As Integer
        ' Counts the warnings added under "Avvisi"; the "Locale OK" line appears only when it
        ' stays at zero.
        Dim t As Integer

        MyListaLocale.AddTitolo("Avvisi")

        If CurLocale.Sospesi.Saldo() > 0 Then
            t += 1
            MyListaLocale.AddImporto("Recupero sospeso", CurLocale.Sospesi.Saldo(), , "5")
        End If

        'Recupero Hopper
        If CurLocale.SaldoRefillRecuperare > 0 Then
            t += 1
            MyListaLocale.AddImporto("Recupero hopper", CurLocale.SaldoRefillRecuperare, , "5")
        End If

        'Recupero LDS
        If CurLocale.LeggeStabilita.Count > 0 Then
            t += 1
            MyListaLocale.AddImporto("Recupero LDS", CurLocale.LeggeStabilita.DebitoTotale, , "5")
            MyListaLocale.AddInfo("  Modalità:", CurLocale.LeggeStabilita.ModoRecupero, "5")
        End If

        ' Shows IncassatiSospesiFreeCount as the figure, and the button then offers "ISO" to use
        ' the suspended collections when that count is above zero, or "ISX" to reset them
        ' otherwise.
        If CurLocale.Apparecchi.IncassatiSospesiCount > 0 Then
            t += 1
            MyListaLocale.AddImporto("Incasso sospeso (Num App)", CurLocale.Apparecchi.IncassatiSospesiFreeCount, True, "5")
            If CurLocale.Apparecchi.IncassatiSospesiFreeCount > 0 Then
                MyListaLocale.AddInfoBtn("Utilizza incasso", "", "ISO", "4")
            Else
                MyListaLocale.AddInfoBtn("Resetta incasso", "", "ISX", "4")
            End If
        End If
        ' A positive bPrelevaTutto adds a warning that a bank transfer is expected.
        If CurLocale.bPrelevaTutto > 0 Then
            t += 1
            MyListaLocale.AddInfo("Pagamento", "Previsto bonifico", "7")
        End If


        If t = 0 Then
            MyListaLocale.AddInfo("Locale OK", "non ci sono avvisi", "6")
        End If

        MyListaLocale.AddTitolo("Totali")
        MyListaLocale.AddImporto("Esattore", CurLocale.IncassoEsattore, , "2")
        MyListaLocale.AddImporto("Incassi", CurLocale.IncassoLocale, , "2")
        ' Tax total is PREU plus AAMS plus network share.
        MyListaLocale.AddImporto("Tasse", CurLocale.TotalePREU + CurLocale.TotaleAAMS + CurLocale.TotaleRete(), , "2")
        ' Net advances are general (N minus U) plus device (N minus U); for example general 100 N
        ' and 30 U with device 50 N and 0 U gives 120.
        MyListaLocale.AddImporto("Acconti (Gen e App)", CType(CurLocale.Acconti.Totale("N") - CurLocale.Acconti.Totale("U") + CurLocale.Apparecchi.TotaleAcconti("N") - CurLocale.Apparecchi.TotaleAcconti("U"), Double), , "2")
        ' The company refill is shown with its sign flipped among the totals, while the "Hopper /
        ' Refill" section further down shows it unchanged.
        MyListaLocale.AddImporto("Refill", CType(CurLocale.TotaleRefillSocieta() * -1, Double), , "2")
        MyListaLocale.AddImporto("Sospesi", CurLocale.Sospesi.Totale("S"), , "2")
        MyListaLocale.AddImporto("Rientri", CurLocale.Sospesi.Totale("R"), , "2")
        MyListaLocale.AddImporto("Bonifici", CurLocale.Sospesi.Totale("I"), , "2")
        ' Bank deposits and fund use come from the global movement list, filtered by this locale's
        ' id and by type "V" or "U".
        MyListaLocale.AddImporto("Versamenti banca", CType(MyJobMovimenti.TotaleLocale(CurLocale.IDDB, "V"), Double), , "2")
        MyListaLocale.AddImporto("Utilizzo Fondo", CType(MyJobMovimenti.TotaleLocale(CurLocale.IDDB, "U"), Double), , "2")


        MyListaLocale.AddTitolo("Totali Incasso")
        MyListaLocale.AddImporto("Entrate", CurLocale.TotaleEntrate, , "2")
        MyListaLocale.AddImporto("Uscite", CurLocale.TotaleUscite, , "2")
        MyListaLocale.AddImporto("Lordo", CurLocale.TotaleLordo, , "2")
        MyListaLocale.AddImporto("Parte Locale", CurLocale.IncassoLocale, , "2")
        MyListaLocale.AddImporto("Parte Locale Cash", CurLocale.IncassoLocaleEffettivo, , "2")
        MyListaLocale.AddImporto("Parte Società", CurLocale.IncassoSocieta, , "2")

        MyListaLocale.AddTitolo("Tasse e oneri")
        MyListaLocale.AddImporto("Rete", CurLocale.TotaleRete, , "2")
        MyListaLocale.AddImporto("PREU", CurLocale.TotalePREU, , "2")
        MyListaLocale.AddImporto("AAMS", CurLocale.TotaleAAMS, , "2")

        MyListaLocale.AddTitolo("Acconti", True, "ACC")
        ' The device advance line appears only when P minus U is non-zero, so negative balances
        ' are shown too.
        If (CurLocale.TotaleAccontiApparecchi("P") - CurLocale.TotaleAccontiApparecchi("U") <> 0) Then MyListaLocale.AddImporto("Acconti Apparecchi", CurLocale.TotaleAccontiApparecchi("P") - CurLocale.TotaleAccontiApparecchi("U"), , "2")

        ' The "UAC" button is offered only when general advances paid exceed those used.
        If CurLocale.Acconti.Totale("P") - CurLocale.Acconti.Totale("U") > 0 Then
            MyListaLocale.AddInfoBtn("Utilizza  acconto", "", "UAC", "4")
        End If
        For i = 1 To CInt(CurLocale.Acconti.Count())
            MyListaLocale.AddAcconto(CurLocale.Acconti.Item(i))
        Next

        'prelevi
        MyListaLocale.AddTitolo("Sospesi / Rientri", True, "SOS")
        ' Offered only when the cash part for the locale is negative; CellLocaliSelect checks this
        ' again before creating the sospeso.
        If CurLocale.IncassoLocaleEffettivo < 0 Then
            MyListaLocale.AddInfoBtn("Crea Sospeso per LDS", "", "USL", "4")
        End If
        ' Sospesi of type "L" are left out here and listed in the LDS section below, so each
        ' sospeso appears in exactly one section.
        For i = 1 To CInt(CurLocale.Sospesi.Count())
            If CurLocale.Sospesi.Item(i).Tipo <> "L" Then
                MyListaLocale.AddSospeso(CurLocale.Sospesi.Item(i))
            End If
        Next

        ' The LDS section, with its "LDS" title key, exists only when the locale has at least one
        ' LDS entry.
        If CurLocale.LeggeStabilita.Count > 0 Then
            MyListaLocale.AddTitolo("Recuperi LDS", True, "LDS")
            MyListaLocale.AddImporto("Debito Totale", CurLocale.LeggeStabilita.DebitoTotale, , "2")
            MyListaLocale.AddImporto("Versato Precedente", CurLocale.LeggeStabilita.VersatoTotale, , "2")
            For i = 1 To CInt(CurLocale.Sospesi.Count())
                If CurLocale.Sospesi.Item(i).Tipo = "L" Then
                    MyListaLocale.AddSospeso(CurLocale.Sospesi.Item(i))
                End If
            Next
        End If

        MyListaLocale.AddTitolo("Arrotondamenti", True, "SCO")
        For i = 1 To CInt(CurLocale.Sconti.Count())
            MyListaLocale.AddSconto(CurLocale.Sconti.Item(i))
        Next

        MyListaLocale.AddTitolo("Utilizzi Fondi cassa", True, "UTI")
        ' The global movement list is scanned once for fund use ("U") and once more below for bank
        ' deposits ("V").
        For i = 1 To CInt(MyJobMovimenti.Count)
            If MyJobMovimenti.Item(i).Tipo = "U" And MyJobMovimenti.Item(i).IdLocale = CurLocale.IdDb Then
                MyListaLocale.AddMovimento(MyJobMovimenti.Item(i), "UTI")
            End If
        Next

        MyListaLocale.AddTitolo("Versamenti in banca", True, "VER")
        For i = 1 To CInt(MyJobMovimenti.Count)
            If MyJobMovimenti.Item(i).Tipo = "V" And MyJobMovimenti.Item(i).IdLocale = CurLocale.IdDb Then
                MyListaLocale.AddMovimento(MyJobMovimenti.Item(i), "VER")
            End If
        Next


        MyListaLocale.AddTitolo("Hopper / Refill")
        MyListaLocale.AddImporto("Refill Società", CurLocale.TotaleRefillSocieta(), , "2")
        MyListaLocale.AddImporto("Refill Locale", CurLocale.TotaleRefillLocale(), , "2")
        MyListaLocale.AddImporto("Refill da recuperare", CurLocale.SaldoRefillRecuperare, , "2")
        MyListaLocale.AddTitolo("Altre Informazioni")
        ' The receipt number is converted with CDbl and shown through AddImporto with the True
        ' flag.
        MyListaLocale.AddImporto("Bolletta Numero", CDbl(CurLocale.BollettaIncasso), True, "2")
        MyListaLocale.AddInfo("Ultimo Incasso (Com)", MAIN_FormatData(CurLocale.DataUltimoIncasso), "2")
        MyListaLocale.AddInfo("Ultimo Incasso (R)", MAIN_FormatData(CurLocale.DataUltimoIncassoReale), "2")
        MyListaLocale.AddInfo("Codice", CurLocale.VESE, "2")
        MyListaLocale.AddInfo("Telefono", CurLocale.Telefono, "2")
        MyListaLocale.AddInfo("Cellulare", CurLocale.SMSNumber, "2")
        MyListaLocale.AddInfo("IBAN", CurLocale.IBAN, "2")
        MyListaLocale.AddInfo("Partita IVA", CurLocale.PI, "2")
        MyListaLocale.AddInfo("Note", CurLocale.Note, "2")
        ' The company is looked up with key "S" followed by IdSocieta; concatenating "" turns a
        ' Nothing name into an empty string.
        MyListaLocale.AddInfo("Società", MyParameters.Societa.Item("S" & CurLocale.IdSocieta).NomeSocieta & "", "2")
        MyListaLocale.AddInfo("Apparecchi", CurLocale.Apparecchi.Count(), "2")
    End Sub

    ''' <summary>
    ''' Does nothing unless the locale reports changes; ResetChanges at the end makes a second call
    ''' a no-op until the next edit.
    ''' </summary>
    Private Sub SAVE_Locale()
        If CurLocale.SomeThingAsChanged Then
            'Se è cambiato qualcosa forzo INC per indicare che è un locale incasso
            If MyLocaliLst.Item("L" & CurLocale.IdDb).TipoUtilizzo = "" Then MyLocaliLst.Item("L" & CurLocale.IdDb).TipoUtilizzo = "INC\"
            'Confermo il salvataggio della locale
            CurLocale.SkipOnSave = False
            ' SkipOnSave is cleared just before this call so the work file is written with this
            ' locale included.
            Call GenFileManager.SaveFileWork("Salvataggio Form Locale " & CurLocale.Nome)
            ' The collection date is stamped only the first time, formatted as year, month, day,
            ' hour and minute, so 14:05 ends in "1405".
            If CurLocale.DataIncasso = "" Then CurLocale.DataIncasso = Format(Date.Now, "yyyyMMddHHmm")

            CurLocale.ResetChanges()

        End If
    End Sub

#End Region

#Region " Comandi e Bottoni "


    ''' <summary>
    ''' Saves before closing so that pending edits reach the work file.
    ''' </summary>
    Private Sub MnuBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuBack.Click
        SAVE_Locale()
        Me.Close()
    End Sub

    Private Sub MnuUscita_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuUscita.Click
        SAVE_Locale()
        Call DoExit()
    End Sub

    ''' <summary>
    ''' Refills when a detail form has flagged ToLoad, then shows the locale warning at most once
    ''' until MsgDisplayed is cleared again.
    ''' </summary>
    Private Sub fIncassoMain_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.GotFocus
        If ToLoad Then Lista_Fill()

        If Not MsgDisplayed Then
            MsgDisplayed = True
            Dim ww As String
            ww = CurLocale.Warning
            If ww <> "" Then
                MsgBox("Attenzione!" & vbNewLine & ww, MsgBoxStyle.Critical)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Stretches the list to the client area below its own top edge, two pixels narrower than the
    ''' form; exceptions during layout are ignored.
    ''' </summary>
    Private Sub fIncassoMain_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Try
            aListMenuA.Width = Me.ClientSize.Width - 2
            aListMenuA.Height = Me.ClientSize.Height - aListMenuA.Top
        Catch

        End Try
    End Sub
    ''' <summary>
    ''' Handles summary-view buttons: 2 runs a command, 1 and 3 open a detail form (1 also moves the
    ''' reselected row down by one), and 4 deletes after confirmation. Every path ends with
    ''' progressives recomputed, a save and a refill.
    ''' </summary>
    Private Sub CellLocaliSelect(ByVal Key As String, ByVal BtnNumber As Integer)

        Dim tmpKey As String = ""
        Dim CurTable As String = ""

        Cursor.Current = Cursors.WaitCursor


        ' Keys shorter than four characters are whole codes such as "UAC" or a title key, and
        ' leave tmpKey empty; longer keys split into a three-character table and an item key, so
        ' "SOS12" gives "SOS" and "12".
        If Len(Key) < 4 Then
            CurTable = Key
        Else
            tmpKey = Mid(Key, 4)
            CurTable = Mid(Key, 1, 3)
        End If


        ' Command buttons switch on the full Key, not on CurTable.
        If BtnNumber = 2 Then
            Select Case Key
                Case "UAC"
                    Call MyLocalSettings.Logger.Trace("Contabilita Locale", "Utilizzo acconti per " & CurLocale.Nome, "I")
                    Call CurLocale.ExecuteUtilizzoAcconti()
                    Call CurLocale.Acconti.RefreshProgressivo()
                    Call CurLocale.VerificaProgressivi()
                Case "USL"
                    If CurLocale.IncassoLocaleEffettivo() < 0 Then
                        Call MyLocalSettings.Logger.Trace("Contabilita Locale", "Creazione sospeso compensantivo " & CurLocale.Nome, "I")
                        ' Creates or reuses the "S" sospeso and sets it to the magnitude of the
                        ' negative cash part, so -40 becomes 40.
                        CurLocale.Sospesi.AddIfNotExist("S").Importo = (CurLocale.IncassoLocaleEffettivo() * -1)
                    End If
                    Call CurLocale.VerificaProgressivi()
                Case "ISO"
                    Call MyLocalSettings.Logger.Trace("Contabilita Locale", "Utilizzo incassi sospesi per " & CurLocale.Nome, "I")
                    Call CurLocale.ExecuteIncassoSospeso()
                    Call CurLocale.VerificaProgressivi()
                Case "ISX"
                    Call MyLocalSettings.Logger.Trace("Contabilita Locale", "Reset incassi sospesi per " & CurLocale.Nome, "D")
                    Call CurLocale.ResetIncassoSospeso()
                    Call CurLocale.VerificaProgressivi()
            End Select
        End If
        ' ToLoad is cleared because the refill at the end of this method already covers these
        ' edits.
        If BtnNumber = 3 Or BtnNumber = 1 Then
            If BtnNumber = 1 Then RowSelected += 1
            ToLoad = False
            Select Case CurTable
                Case "ACC"
                    Dim frmA As New fdtlAcconto
                    frmA.AttivaForm(tmpKey, CurLocale.Acconti, CurLocale.Nome, True, CurLocale.IdSocieta)
                    Call CurLocale.Acconti.RefreshProgressivo()
                    Call CurLocale.VerificaProgressivi()
                Case "SOS"
                    Dim frm As New fdtlSospeso
                    frm.AttivaForm(tmpKey, CurLocale.Sospesi, CurLocale.Nome, CurLocale.IdSocieta, "R")
                    ' For ordinary sospesi the collection withdrawal is recomputed only with
                    ' setting ANTRIE above zero; the LDS branch below does it unconditionally.
                    ' Both skip it for type "I" or when the sospesi are unchanged.
                    If (MAIN_GetSetting("ANTRIE") > 0) Then
                        If frm.SospesoCorrente.Tipo <> "I" And CurLocale.Sospesi.IsChanged <> 0 Then CurLocale.ExecutePrelievoIncasso()
                    End If
                    Call CurLocale.Sospesi.RefreshProgressivo()
                    Call CurLocale.VerificaProgressivi()

                    ' Lets the locale warning show again on the next focus, since editing sospesi
                    ' can change it.
                    MsgDisplayed = False
                Case "LDS"
                    Dim frm As New fdtlSospeso
                    frm.AttivaForm(tmpKey, CurLocale.Sospesi, CurLocale.Nome, CurLocale.IdSocieta, "L")
                    If frm.SospesoCorrente.Tipo <> "I" And CurLocale.Sospesi.IsChanged <> 0 Then CurLocale.ExecutePrelievoIncasso()
                    Call CurLocale.Sospesi.RefreshProgressivo()
                    Call CurLocale.VerificaProgressivi()

                    MsgDisplayed = False
                Case "SCO"
                    Dim frmS As New fdtlSconto
                    frmS.AttivaForm(tmpKey, CurLocale.Sconti, CurLocale.Nome, True, CurLocale.IdSocieta)
                    Call CurLocale.Sconti.RefreshProgressivo()
                    Call CurLocale.VerificaProgressivi()
                    ' After a discount edit, LDS withdrawal and collection withdrawal are
                    ' recomputed in that order.
                    Call CurLocale.ExecutePrelievoLDS()
                    Call CurLocale.ExecutePrelievoIncasso()
                Case "UTI", "VER"
                    Dim frmm As New fdtlMovimento
                    Dim omm As New md_clsMovimento
                    ' Button 1 creates a new movement typed "U" or "V" from the table and tied to
                    ' this locale; button 3 edits the existing one from the global list.
                    If BtnNumber = 1 Then
                        If CurTable = "UTI" Then
                            omm.Tipo = "U"
                        Else
                            omm.Tipo = "V"
                        End If

                        omm.IdLocale = CurLocale.IdDb
                    Else
                        omm = MyJobMovimenti.Item(tmpKey)
                    End If
                    frmm.AttivaForm(omm)
            End Select
        End If

        ' Deleting needs an item key, so title rows with only a table code cannot be deleted.
        If BtnNumber = 4 And tmpKey <> "" Then
            If MsgBox("Vuoi cancellare l'elemento selezionato?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                Select Case CurTable
                    Case "ACC"
                        ' The trace reads the item's text and amount, so it must run before
                        ' Remove.
                        Call MyLocalSettings.Logger.Trace("Contabilita Locale", "Cancellato Acconto " & CurLocale.Nome & " " & CurLocale.Acconti.Item(tmpKey).TipoText, "D", , CurLocale.Acconti.Item(tmpKey).Importo)
                        CurLocale.Acconti.Remove(tmpKey)
                        ' Marks the collection changed so the save at the end of the method has
                        ' something to write.
                        CurLocale.Acconti.IsChanged = 1
                        Call CurLocale.VerificaProgressivi()
                    Case "SOS"
                        Call MyLocalSettings.Logger.Trace("Contabilita Locale", "Cancellato Sospeso " & CurLocale.Nome & " " & CurLocale.Sospesi.Item(tmpKey).TipoText, "D", , CurLocale.Sospesi.Item(tmpKey).Importo)
                        CurLocale.Sospesi.Remove(tmpKey)
                        CurLocale.Sospesi.IsChanged = 1
                        Call CurLocale.VerificaProgressivi()
                    Case "SCO"
                        Call MyLocalSettings.Logger.Trace("Contabilita Locale", "Cancellato Sconto " & CurLocale.Nome & " " & CurLocale.Sconti.Item(tmpKey).TipoText, "D", , CurLocale.Sconti.Item(tmpKey).Importo)
                        CurLocale.Sconti.Remove(tmpKey)
                        CurLocale.Sconti.IsChanged = 1
                        Call CurLocale.VerificaProgressivi()
                    Case "VER", "UTI"
                        Call MyLocalSettings.Logger.Trace("Contabilita Locale", "Cancellato Movimento " & CurLocale.Nome & " " & MyJobMovimenti.Item(tmpKey).Tipo, "D", , MyJobMovimenti.Item(tmpKey).Importo)
                        ' Movements are removed from the global list, not from a collection of the
                        ' locale.
                        MyJobMovimenti.Remove(tmpKey)
                End Select
            End If
        End If

        ' Runs for every button number, including clicks that matched no branch.
        Call CurLocale.VerificaProgressivi()
        Call SAVE_Locale()
        Call Lista_Fill()

        Cursor.Current = Cursors.Default

    End Sub
    ''' <summary>
    ''' Tab indexes 0 to 3 map to "L", "A", "S" and "X"; any other index keeps the previous view,
    ''' which is then rebuilt.
    ''' </summary>
    Private Sub TblLocale_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TblLocale.Click

        Select Case TblLocale.SelectedIndex
            Case 0
                TipoLista = "L"
            Case 1
                TipoLista = "A"
            Case 2
                TipoLista = "S"
            Case 3
                TipoLista = "X"
        End Select

        Call Lista_Set()
        Call Lista_Fill()
        Dim ua As Integer
    End Sub

    ''' <summary>
    ''' Every list button click goes through Lista_Select, which routes it by TipoLista.
    ''' </summary>
    Private Sub aListMenuA_ButtonClick(ByVal sender As Object, ByVal e As Renvaren.Controls.AdvancedList.CellEventArgs) Handles aListMenuA.ButtonClick

        Call Lista_Select(e)

    End Sub

    Private Sub MnuRiepilogo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuRiepilogo.Click
        SAVE_Locale()
        Call DoRiepilogo()
    End Sub

    ''' <summary>
    ''' Refills after synchronising, since the sync can change the locale's data.
    ''' </summary>
    Private Sub MnuSincronizzazione_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuSincronizzazione.Click
        SAVE_Locale()
        Call DoSincronizzazione()
        Lista_Fill()
    End Sub

    ''' <summary>
    ''' Matches imported readings to this locale's devices by case-insensitive Identificativo;
    ''' readings are scanned from last to first, so when two readings match one device the earliest
    ''' one wins because it is applied last.
    ''' </summary>
    Private Sub MnuLetture_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuLetture.Click
        Dim ct As Integer = 0
        Dim LoopApp As Integer
        For LoopLet As Integer = MyJobLetture.Count To 1 Step -1
            For LoopApp = 1 To CurLocale.Apparecchi.Count()

                If MyJobLetture.Item(LoopLet).Identificativo.ToLower = CurLocale.Apparecchi.Item(LoopApp).Identificativo.ToLower Then

                    ' A counter becomes the new value divided by 100 times the counter's price;
                    ' for example 12345 at price 0.5 gives 61.725.
                    CurLocale.Apparecchi.Item(LoopApp).Contatori("C1").cnNew = CDbl(MyJobLetture.Item(LoopLet).CNTOTIN) / 100 * CurLocale.Apparecchi.Item(LoopApp).Contatori("C1").Prezzo
                    CurLocale.Apparecchi.Item(LoopApp).Contatori("C2").cnNew = CDbl(MyJobLetture.Item(LoopLet).CNTOTOUT) / 100 * CurLocale.Apparecchi.Item(LoopApp).Contatori("C2").Prezzo
                    ' 1 marks a value taken from these readings; the QR code import sets 2.
                    CurLocale.Apparecchi.Item(LoopApp).LetturaAutomatica = 1
                    CurLocale.Apparecchi.Item(LoopApp).Refresh()
                    CurLocale.Apparecchi.Item(LoopApp).SetOn()
                    ct += 1
                    Exit For

                End If
            Next
        Next
        ' Recomputes progressives, then LDS withdrawal, return and collection withdrawal in that
        ' order; no save happens here.
        Call CurLocale.VerificaProgressivi()
        Call CurLocale.ExecutePrelievoLDS()
        Call CurLocale.ExecuteRientro()
        Call CurLocale.ExecutePrelievoIncasso()

        ' ct counts readings that matched a device, set against all readings held, including those
        ' of other locales.
        MsgBox("Sono state utilizzate " & CStr(ct) & " su " & CStr(MyJobLetture.Count) & " Letture AWP!", MsgBoxStyle.Information)

        If ct > 0 Then Lista_Fill()

    End Sub

    ''' <summary>
    ''' Same matching and conversion as the reading import, but the counters are parsed from each QR
    ''' code's Info string into a new clsQRCode.
    ''' </summary>
    Private Sub MenuQrCode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuQrCode.Click
        Dim ct As Integer = 0
        Dim LoopApp As Integer
        Dim NewObject As clsQRCode
        For LoopLet As Integer = MyJobQrCode.Count To 1 Step -1
            For LoopApp = 1 To CurLocale.Apparecchi.Count()

                If MyJobQrCode.Item(LoopLet).Identificativo.ToLower = CurLocale.Apparecchi.Item(LoopApp).Identificativo.ToLower Then
                    NewObject = New clsQRCode
                    NewObject.ReadFromString(MyJobQrCode.Item(LoopLet).Info)
                    CurLocale.Apparecchi.Item(LoopApp).Contatori("C1").cnNew = CDbl(NewObject.COININ) / 100 * CurLocale.Apparecchi.Item(LoopApp).Contatori("C1").Prezzo
                    CurLocale.Apparecchi.Item(LoopApp).Contatori("C2").cnNew = CDbl(NewObject.COINOUT) / 100 * CurLocale.Apparecchi.Item(LoopApp).Contatori("C2").Prezzo
                    CurLocale.Apparecchi.Item(LoopApp).LetturaAutomatica = 2
                    CurLocale.Apparecchi.Item(LoopApp).Refresh()
                    CurLocale.Apparecchi.Item(LoopApp).SetOn()
                    ct += 1
                    Exit For

                End If
            Next
        Next
        Call CurLocale.VerificaProgressivi()
        Call CurLocale.ExecutePrelievoLDS()
        Call CurLocale.ExecuteRientro()
        Call CurLocale.ExecutePrelievoIncasso()

        MsgBox("Sono stati utilizzati " & CStr(ct) & " su " & CStr(MyJobQrCode.Count) & " QrCode!", MsgBoxStyle.Information)

        If ct > 0 Then Lista_Fill()

    End Sub

    Private Sub MnuStampa_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuStampa.Click
        SAVE_Locale()
        Call DoStampaIncassi(CurLocale)
    End Sub

    ''' <summary>
    ''' After confirmation the service returns XML; an empty reply ends the method silently, and a
    ''' reply without a LOCALI/L node is reported and logged raw.
    ''' </summary>
    Private Sub MnuAggiorna_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuAggiorna.Click
        If MsgBox("Vuoi aggiornare il locale con i nuovi dati richiesti dal Money Gate?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Moeny Dro") = MsgBoxResult.No Then Exit Sub

        Dim xmlOut As String = silWS_GetLocaleForUpdate(CurLocale.IdDb)
        If xmlOut <> "" Then
            Dim xmlDoc As New System.Xml.XmlDocument
            Dim nd As System.Xml.XmlNode
            Dim NewLocale As md_clsLocale
            Call xmlDoc.LoadXml(xmlOut)
            nd = xmlDoc.SelectSingleNode("LOCALI/L")
            If nd Is Nothing Then
                MsgBox("Non è stato possibile aggiornare il locale", MsgBoxStyle.Information)
                Call MyLocalSettings.Logger.WriteLog("WS GETLOCALE [" & xmlOut & "]")
                Exit Sub
            End If

            NewLocale = New md_clsLocale
            ' The parsed locale overwrites the fresh instance created on the line before.
            NewLocale = GenFileManager.GetLocaleClsFromXML(xmlDoc.SelectSingleNode("LOCALI/L"))
            Call AggiornaLocale(NewLocale)

        End If


    End Sub

    ''' <summary>
    ''' Copies the scalar fields from the downloaded locale, then merges advances, sospesi and
    ''' devices by key: ClearUnused runs first, and only keys not already present are added, so
    ''' existing items keep their local values.
    ''' </summary>
    Private Sub AggiornaLocale(ByRef LocaleSorg As md_clsLocale)
        Dim i As Integer
        CurLocale.BarCode = LocaleSorg.BarCode
        CurLocale.bIncassaTuttoComma7 = LocaleSorg.bIncassaTuttoComma7
        CurLocale.bPrelevaTutto = LocaleSorg.bPrelevaTutto
        CurLocale.CAP = LocaleSorg.CAP
        CurLocale.Chiusura = LocaleSorg.Chiusura
        CurLocale.DataIncassoPrecedente = LocaleSorg.DataIncassoPrecedente
        CurLocale.Denominazione = LocaleSorg.Denominazione
        CurLocale.Email = LocaleSorg.Email
        CurLocale.IBAN = LocaleSorg.IBAN
        CurLocale.IdAgente = LocaleSorg.IdAgente
        CurLocale.IdProfilo = LocaleSorg.IdProfilo
        CurLocale.IdSocieta = LocaleSorg.IdSocieta
        CurLocale.Indirizzo = LocaleSorg.Indirizzo
        CurLocale.IndirizzoFiscale = LocaleSorg.IndirizzoFiscale
        CurLocale.Latitudine = LocaleSorg.Latitudine
        CurLocale.Longitudine = LocaleSorg.Longitudine
        CurLocale.Localita = LocaleSorg.Localita
        CurLocale.LocalitaFiscale = LocaleSorg.LocalitaFiscale
        CurLocale.Nome = LocaleSorg.Nome
        CurLocale.Note = LocaleSorg.Note
        CurLocale.PercentualeAltri = LocaleSorg.PercentualeAltri
        CurLocale.PercentualeC6 = LocaleSorg.PercentualeC6
        CurLocale.PercentualeHopper = LocaleSorg.PercentualeHopper
        CurLocale.PercentualeRete = LocaleSorg.PercentualeRete
        CurLocale.PercentualeSulNetto = LocaleSorg.PercentualeSulNetto
        CurLocale.PI = LocaleSorg.PI
        CurLocale.Provincia = LocaleSorg.Provincia
        CurLocale.SMSNumber = LocaleSorg.SMSNumber
        CurLocale.Telefono = LocaleSorg.Telefono
        CurLocale.VESE = LocaleSorg.VESE

        CurLocale.Zona = LocaleSorg.Zona
        'Per acconti, sospesi, apparecchi e leggeStabilita verifico sia se ci sono elementi nuovi da aggiungere che quelli da rimuovere

        'Acconti
        CurLocale.Acconti.ClearUnused()
        For i = 1 To CInt(LocaleSorg.Acconti.Count())
            If Not CurLocale.Acconti.KeyExist(LocaleSorg.Acconti.Item(i).Key) Then CurLocale.Acconti.Add(LocaleSorg.Acconti.Item(i))
        Next
        'Legge Stabilita

        'Il pacco ha sempre tutti i dati che potrebbero essere cambiati
        CurLocale.LeggeStabilita = New md_colLeggeStabilita
        For i = 1 To CInt(LocaleSorg.LeggeStabilita.Count())
            CurLocale.LeggeStabilita.Add(LocaleSorg.LeggeStabilita.Item(i))
        Next

        'Sospesi or rientri
        CurLocale.Sospesi.ClearUnused()
        For i = 1 To CInt(LocaleSorg.Sospesi.Count())
            If Not CurLocale.Sospesi.KeyExist(LocaleSorg.Sospesi.Item(i).Key) Then CurLocale.Sospesi.Add(LocaleSorg.Sospesi.Item(i))
        Next

        CurLocale.Apparecchi.ClearUnused()
        For i = 1 To CInt(LocaleSorg.Apparecchi.Count())
            If Not CurLocale.Apparecchi.KeyExist(LocaleSorg.Apparecchi.Item(i).Key) Then CurLocale.Apparecchi.Add(LocaleSorg.Apparecchi.Item(i))
        Next

        ' Refreshes the header and list and writes the work file directly, without SAVE_Locale, so
        ' SkipOnSave, DataIncasso and the change flags stay untouched.
        Call MainData_Set()
        Call Lista_Fill()

        Call GenFileManager.SaveFileWork("Aggiorna locale")

        MsgBox("Locale Aggiornato", MsgBoxStyle.Information)

    End Sub

    ''' <summary>
    ''' Refills afterwards because the counting run works on the same locale, passed by key.
    ''' </summary>
    Private Sub MnuConteggio_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuConteggio.Click
        Call DoConteggio(CurLocale.Key)
        Lista_Fill()
    End Sub

    ''' <summary>
    ''' No refill follows this form.
    ''' </summary>
    Private Sub MnuLeggiRete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuLeggiRete.Click
        Dim frm As New fLetture
        Call frm.AttivaForm(CurLocale)

    End Sub

    ''' <summary>
    ''' Shows the configuration string in a message box.
    ''' </summary>
    Private Sub MenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem5.Click
        MsgBox(StringaConfigurazione)
    End Sub

#End Region


End Class
