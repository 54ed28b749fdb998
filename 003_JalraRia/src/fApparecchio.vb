' Shows one machine's data as a modal, tabbed list and lets the user edit it field by field.
' AttivaForm stores the machine and the locale, hides the tabs that do not apply to its category,
' builds the list, and then blocks in ShowDialog. Lista_Fill rebuilds every row for the current
' tab. Each row carries an action key in its last field. Clicks, button presses and Enter read
' that key and pass it to ProcessKey, which dispatches on the key prefix and usually opens a
' detail dialog. On save it writes back to the shared Apparecchio object, calls SetOn and refills.
' ListaSelRowIndex carries the selected row across these rebuilds.
Imports Renvaren.Controls.AdvancedList

Public Class fApparecchio

    ''' <summary>
    ''' btnSelected is the index of the active tab and picks the branch in Lista_Fill. Apparecchio
    ''' is the machine object this form reads and changes for its whole lifetime. The class-level
    ''' SelKey is shadowed by locals of the same name in the handlers.
    ''' </summary>
    Private SelKey As String, btnSelected As Integer, Apparecchio As md_clsApparecchio
    ''' <summary>
    ''' Helper that turns titles, amounts, info values and buttons into list rows. Lista_Set
    ''' configures it once, and Lista_Fill reuses it on each rebuild.
    ''' </summary>
    Private MyListaAdi As New ListaVariabiliIncassoUtility
    ''' <summary>
    ''' ListaSelRowIndex is the row re-selected after each Lista_Fill. LocaleKey is only passed on
    ''' to DoConteggio. AlreadyDone becomes True on the first Enter key press and is never set back.
    ''' </summary>
    Private ListaSelRowIndex As Integer, LocaleKey As String, AlreadyDone As Boolean

    ''' <summary>
    ''' Entry point. It must be called on a fresh form, because it ends in ShowDialog and returns
    ''' only when the form closes. Changes made here live in the Apparecchio instance the caller
    ''' passed in.
    ''' </summary>
    Public Sub AttivaForm(ByVal sbtnSelected As Integer, ByRef oApparecchhio As md_clsApparecchio, ByVal LocaleTitle As String, ByVal sLocaleKey As String)

        btnSelected = sbtnSelected
        Apparecchio = oApparecchhio
        Me.LblApparecchio.Text = Apparecchio.Nome + " " + Apparecchio.CodiceApparecchio
        Me.LocaleKey = sLocaleKey
        Me.LblLocale.Text = LocaleTitle
        ' The tab index is applied before any tab is hidden, so the caller's index is kept even if
        ' that tab is hidden next.
        Me.TblIncasso.SelectedIndex = btnSelected

        ' Category "CHA" keeps only the Change tab (index 3) and the Info tab (index 4). Every
        ' other category keeps tabs 0–2 and Info and loses Change.
        If Apparecchio.Categoria = "CHA" Then
            Me.TblIncasso.Items(0).Visible = False
            Me.TblIncasso.Items(1).Visible = False
            Me.TblIncasso.Items(2).Visible = False
        Else
            'Non sono un Change
            Me.TblIncasso.Items(3).Visible = False
        End If

        ' Sets up the list helper and fills the rows before the dialog appears.
        Lista_Set()

        MyLocalSettings.Logger.Trace("Scheda Apparecchio", "Aperta la scheda di " + Apparecchio.Etichetta, "G", 0, "", "")

        ' The wait cursor is cleared here because ShowDialog below blocks until the form closes.
        System.Windows.Forms.Cursor.Current = Cursors.Default

        Me.ShowDialog()


    End Sub

    ''' <summary>
    ''' One-time list setup: the image list, the target control and the two themes must be assigned
    ''' before Init, and Init must run before any row is added in Lista_Fill.
    ''' </summary>
    Private Sub Lista_Set()


        MyListaAdi.curImageList = Me.ImgLista
        MyListaAdi.curLista = Me.aListMenuA
        MyListaAdi.TemaMain = Tema.MainMenuItem
        MyListaAdi.TemaTitolo = Tema.ListaFooter
        MyListaAdi.Init()
        Lista_Fill()

    End Sub

    ''' <summary>
    ''' Rebuilds every row for the tab in btnSelected. The third argument of each Add call is the
    ''' action key read back by the click handlers. An empty key makes the row inert, because
    ''' ProcessKey exits on an empty key. After the rebuild it tries to re-select row
    ''' ListaSelRowIndex.
    ''' </summary>
    Private Sub Lista_Fill()

        Me.aListMenuA.DataRows.Clear()

        ' BeginUpdate and EndUpdate bracket the bulk add so the control redraws once instead of
        ' once per row.
        Me.aListMenuA.BeginUpdate()

        Dim i As Integer
        Dim c As Integer

        Select Case btnSelected

            Case 0 'Incasso

                MyListaAdi.AddTitolo("Contatori")
                ' Counters are indexed from 1 to TipoIncassoNumContatori. Each key is "CN_" plus
                ' the counter key; for example, counter key "7" gives "CN_7", and ProcessKey
                ' strips the prefix with Mid(Key, 4).
                For i = 1 To Apparecchio.TipoIncassoNumContatori
                    MyListaAdi.AddImportoDtl(Apparecchio.TipoIncassoNomeContatore(i), Apparecchio.Contatori(i).NewFormattato, "CN_" + Apparecchio.Contatori(i).Key, "Preced.", Apparecchio.Contatori(i).OldFormattato, Apparecchio.Contatori(i).Parziale)
                Next
                ' A positive total of "P" (previous) acconti adds a marker row, and further down
                ' it adds the "Utilizza Acconto" button and the Acconti section.
                If Apparecchio.Acconti.Totale("P", 0) > 0 Then MyListaAdi.AddInfo("Acconto presente", "SI", "")

                MyListaAdi.AddTitolo("Dati incasso")
                MyListaAdi.AddImporto("Incasso", Apparecchio.IncassoConScarto, "", False)
                MyListaAdi.AddImporto("Incasso Effettivo", Apparecchio.Incasso, "INC", False)
                MyListaAdi.AddImporto("Utile", Apparecchio.Utile, "", False)
                MyListaAdi.AddImporto("Cassetto", Apparecchio.Cassetto, "", False)

                If Apparecchio.Acconti.Totale("P", 0) > 0 Then MyListaAdi.AddInfoBtn("Utilizza Acconto", "Utilizza Acconto", "BTN_UAC", "3")

                ' Network, Preu and AAMS rows, and the Display section below, appear only for
                ' machines whose Comma is nolComma6.
                If Apparecchio.Comma = ndEnumCls.nolCommaEnum.nolComma6 Then
                    MyListaAdi.AddImporto("Rete (" & Apparecchio.TipoReteText & ")", Apparecchio.Rete, "", False)
                    MyListaAdi.AddImporto("Preu (" & Apparecchio.PercTassePreu & "%)", Apparecchio.Tasse, "", False)
                    MyListaAdi.AddImporto("AAMS (" & Apparecchio.PercTasseAAMS & "%)", Apparecchio.AAMS, "", False)
                End If

                MyListaAdi.AddImporto("Parte Locale", Apparecchio.ParteLocale, "", False)

                MyListaAdi.AddImporto("Parte Societa", Apparecchio.ParteSocieta, "", False)
                MyListaAdi.AddImporto("Esattore", Apparecchio.QuotaEsattore, "", False)
                ' Derived row, not a stored value: QuotaEsattore 30 plus ParteLocale 50 shows 80.
                MyListaAdi.AddImporto("Generale Esattore", Apparecchio.QuotaEsattore + Apparecchio.ParteLocale, "", False)

                ' Key "NOC" makes this row a toggle; each click flips NoConteggio between 0 and 1
                ' in ProcessKey.
                MyListaAdi.AddInfo("Importi non contati", MAIN_ByteToString(Apparecchio.NoConteggio), "NOC")

                If Apparecchio.Acconti.Totale("P", 0) > 0 Then
                    MyListaAdi.AddTitolo("Acconti")
                    MyListaAdi.AddImporto("Precedente", Apparecchio.Acconti("P").Importo, "", False)
                    MyListaAdi.AddImporto("Utilizzato", Apparecchio.Acconti("U").Importo, "ACU", False)
                End If

                MyListaAdi.AddTitolo("Variazioni")
                MyListaAdi.AddImporto("Bonus", Apparecchio.Bonus, "BON", False)
                MyListaAdi.AddImporto("Scarto", Apparecchio.Scarto, "", False)

                If Apparecchio.Comma = ndEnumCls.nolCommaEnum.nolComma6 Then
                    MyListaAdi.AddTitolo("Display Macchina")
                    MyListaAdi.AddImporto("Cassetto Teorico", Apparecchio.CassettoTeorico, "", False)
                    ' DSC and DSH are editable; saving either of them triggers
                    ' CalcolaRefillDaSaldo.
                    MyListaAdi.AddImporto("Cassetto Display", Apparecchio.DisplayCassetto, "DSC", False)
                    MyListaAdi.AddImporto("Hopper Display", Apparecchio.DisplaySaldoHopper, "DSH", False)
                End If

            Case 1 'Hopper

                MyListaAdi.AddTitolo("Variazioni Hopper")
                MyListaAdi.AddImporto("Refill Societa", Apparecchio.RefillSocieta, "RES", False)
                MyListaAdi.AddImporto("Refill Pagato", Apparecchio.RefillRimborsati, "REP", False)

                ' The "Refill Locale" row appears only while setting HOPNLO is 0.
                If MAIN_GetSetting("HOPNLO") = 0 Then
                    MyListaAdi.AddImporto("Refill Locale", Apparecchio.RefillLocale, "REL", False)
                End If

                MyListaAdi.AddInfo("Hopper Riconteggiato", MAIN_ByteToString(Apparecchio.HopperContato), "REC")
                MyListaAdi.AddInfo("Hopper Chiuso", MAIN_ByteToString(Apparecchio.HopperChiuso), "")

                ' Offers moving the company refill into a new acconto, but only when no new
                ' acconto exists yet and the company refill is positive. BTN_URF on the Acconti
                ' tab does the reverse under the opposite conditions.
                If (Apparecchio.Acconti("N").Importo = 0 And Apparecchio.RefillSocieta > 0) Then
                    MyListaAdi.AddInfoBtn("Preleva acconto", "Preleva acconto", "BTN_URA", "3")
                End If


                MyListaAdi.AddTitolo("Stato Carica")

                MyListaAdi.AddImporto("Carica Iniziale", Apparecchio.HopperCaricaIniziale, "", False)
                ' A nonzero HOPDV setting adds the company and locale split of the initial hopper
                ' load.
                If MAIN_GetSetting("HOPDV") <> 0 Then
                    MyListaAdi.AddImporto("Carica Iniziale Soc", Apparecchio.HopperCaricaInizialeSocieta, "", False)
                    MyListaAdi.AddImporto("Carica Iniziale Loc", Apparecchio.HopperCaricaInizialeLocale, "", False)
                End If
                MyListaAdi.AddImporto("Saldo Precedente", Apparecchio.HopperSaldoCorrente, "", False)
                MyListaAdi.AddImporto("Saldo Aggiornato", Apparecchio.HopperSaldoAggiornato, "", False)
                MyListaAdi.AddImporto("Saldo Refill", Apparecchio.HopperSaldoRefill, "", False)
                MyListaAdi.AddImporto("Refill da recuperare", Apparecchio.HopperSaldoRefillSoc, "", False)

                ' Rows with BTN_ keys are handled in the nested Select in ProcessKey, which reads
                ' the part after the underscore.
                MyListaAdi.AddInfoBtn("Chiudi Hopper", "Leggi", "BTN_HOC", "4")

            Case 2 'Acconti

                MyListaAdi.AddTitolo("Acconti")
                MyListaAdi.AddImporto("Precedente", Apparecchio.Acconti("P").Importo, "", False)
                MyListaAdi.AddImporto("Utilizzato", Apparecchio.Acconti("U").Importo, "ACU", False)
                MyListaAdi.AddImporto("Nuovo", Apparecchio.Acconti("N").Importo, "ACN", False)
                If Apparecchio.Acconti.Totale("P", 0) > 0 Then MyListaAdi.AddInfoBtn("Utilizza Acconto", "Utilizza Acconto", "BTN_UAC", "3")
                ' Offered only when the company refill is 0 and a new acconto is positive. It
                ' copies that acconto into RefillSocieta.
                If Apparecchio.RefillSocieta = 0 And Apparecchio.Acconti("N").Importo > 0 Then MyListaAdi.AddInfoBtn("Usa per refill", "Usa per refill", "BTN_URF", "3")
                MyListaAdi.AddInfo("Importi non contati", MAIN_ByteToString(Apparecchio.NoConteggio), "NOC")

            ' On the Change tab, the VES and VEL rows edit the same RefillSocieta and RefillLocale
            ' fields as the Hopper tab's RES and REL rows, under different labels.
            Case 3 'Change

                MyListaAdi.AddTitolo("Variazioni Change")
                MyListaAdi.AddImporto("Variazioni Societa", Apparecchio.RefillSocieta, "VES", False)
                MyListaAdi.AddImporto("Variazioni Locale", Apparecchio.RefillLocale, "VEL", False)
                MyListaAdi.AddImporto("Carica Precedente", Apparecchio.HopperSaldoCorrente, "", False)
                MyListaAdi.AddImporto("Carica Aggiornata", Apparecchio.HopperSaldoAggiornato, "", False)
                MyListaAdi.AddImporto("Variazioni da recuperare", Apparecchio.HopperSaldoRefillSoc, "", False)
                MyListaAdi.AddInfo("Hopper Riconteggiato", MAIN_ByteToString(Apparecchio.HopperContato), "REC")
                MyListaAdi.AddInfo("Hopper Chiuso", MAIN_ByteToString(Apparecchio.HopperChiuso), "")

                MyListaAdi.AddTitolo("Operazioni")
                MyListaAdi.AddInfoBtn("Chiudi Hopper", "Leggi", "BTN_HOC", "4")
                MyListaAdi.AddInfoBtn("Ricava variazione", "Ricava", "BTN_VCH", "3")
                MyListaAdi.AddInfoBtn("Inserisci Cambio", "Cambio", "BTN_VCC", "3")
                ' BTN_CHA opens dtlChange with an empty key to create an operation. The
                ' per-operation rows below use "CHA" plus the operation key to edit an existing
                ' one.
                MyListaAdi.AddInfoBtn("Aggiungi operazione", "Reset", "BTN_CHA", "4")

                ' Change entries are indexed from 1 to Count(). For example, operation key "3"
                ' yields row key "CHA3", which ProcessKey splits into "CHA" and "3".
                For c = 1 To Apparecchio.Change.Count()
                    MyListaAdi.AddImporto(Apparecchio.Change(c).TipoText, Apparecchio.Change(c).Importo, "CHA" + Apparecchio.Change(c).Key, False)
                Next

                MyListaAdi.AddTitolo("Esperanto")
                MyListaAdi.AddInfo("Reset Scheda", MAIN_FormatData(Apparecchio.EsperantoDataReset), "")
                MyListaAdi.AddImporto("Giacenza Banconote", Apparecchio.EsperantoSaldoBanconote, "EBI", False)
                MyListaAdi.AddImporto("Giacenza Monete", Apparecchio.EsperantoSaldoMonete, "EMI", False)

            ' The Info tab is mostly read-only. Its only actions are the utility buttons and the
            ' year-end counters.
            Case 4 'Info

                MyListaAdi.AddTitolo("Date")
                MyListaAdi.AddInfo("Installazione", MAIN_FormatData(Apparecchio.DataInstallazione), "")
                MyListaAdi.AddInfo("Incasso Precedente", MAIN_FormatData(Apparecchio.DataUltimoIncasso), "")
                MyListaAdi.AddInfo("Giorni da incasso", Apparecchio.GiorniDaUltimoIncassoText, "")
                If Apparecchio.Comma = ndEnumCls.nolCommaEnum.nolComma6 Then MyListaAdi.AddInfo("Ultima Lettura", MAIN_FormatData(Apparecchio.DataLetturaConcessionario), "")
                MyListaAdi.AddTitolo("Generali")
                MyListaAdi.AddInfo("Codice", Apparecchio.Codice, "")
                MyListaAdi.AddInfo("Tipo incasso", Apparecchio.TipoIncassoText, "")
                MyListaAdi.AddInfo("Comma", Apparecchio.CommaText, "")
                MyListaAdi.AddInfo("Percentuale", Apparecchio.PercDivisioneText, "")
                MyListaAdi.AddInfo("Perc Vincita", Apparecchio.PercentualeVincita & "%", "")
                ' Companies are looked up by the key "S" plus IdSocieta; concessionaires further
                ' down by "C" plus IdConcessionario.
                MyListaAdi.AddInfo("Societa", MyParameters.Societa("S" & Apparecchio.IdSocieta).NomeSocieta, "")
                If Apparecchio.Comma = ndEnumCls.nolCommaEnum.nolComma6 Then
                    MyListaAdi.AddTitolo("Dettagli rete")
                    MyListaAdi.AddInfo("Concessionario", MyParameters.Concessionari("C" & Apparecchio.IdConcessionario).NomeConcessionario, "")
                    MyListaAdi.AddInfo("Rete", Apparecchio.TipoReteText, "")
                    ' Year-end counters are shown only if at least one counter of type "FA"
                    ' exists, and they are read by the fixed keys "FA1" and "FA2". BTN_FAA is what
                    ' adds them.
                    If Apparecchio.Contatori.CountTipo("FA") > 0 Then
                        MyListaAdi.AddTitolo("Contatori Fine Anno")
                        MyListaAdi.AddImporto("Contatore IN (FA)", Apparecchio.Contatori("FA1").NewFormattato, "FA_" + Apparecchio.Contatori("FA1").Key, True)
                        MyListaAdi.AddImporto("Contatore OUT (FA)", Apparecchio.Contatori("FA2").NewFormattato, "FA_" + Apparecchio.Contatori("FA2").Key, True)
                    End If

                End If
                MyListaAdi.AddTitolo("Utility")
                MyListaAdi.AddInfoBtn("Fine Anno Aggiungi", "Reset", "BTN_FAA", "4")
                MyListaAdi.AddInfoBtn("Resetta incasso", "Reset", "BTN_RES", "4")
                MyListaAdi.AddInfoBtn("Chiudi Hopper", "Leggi", "BTN_HOC", "4")

        End Select

        Me.aListMenuA.EndUpdate()

        ' Re-selects and scrolls to the remembered row. If the index is past the end of the
        ' rebuilt list, the failure is only logged, so a tab with fewer rows never breaks the
        ' refresh.
        Try
            Me.aListMenuA.DataRows(ListaSelRowIndex).Selected = True
            Me.aListMenuA.EnsureVisible(Me.aListMenuA.DataRows(ListaSelRowIndex))
        Catch ex As Exception
            MyLocalSettings.Logger.WriteLog("Incasso apparecchio: non ho trovato la riga da selezionare (" & ListaSelRowIndex & ")")
        End Try

    End Sub

#Region "Handlers"

    ''' <summary>
    ''' A tab switch always restarts the selection at row 0, because the old index refers to the
    ''' previous tab's rows.
    ''' </summary>
    Private Sub TblIncasso_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TblIncasso.Click

        ListaSelRowIndex = 0
        btnSelected = Me.TblIncasso.SelectedIndex
        Lista_Fill()

    End Sub
    ''' <summary>
    ''' Button cells are always processed. The action key comes from the row's last field and the
    ''' label from field 1.
    ''' </summary>
    Private Sub aListMenuA_ButtonClick(ByVal sender As Object, ByVal e As Renvaren.Controls.AdvancedList.CellEventArgs) Handles aListMenuA.ButtonClick

        e.DataRow.Selected = True
        ListaSelRowIndex = e.RowIndex
        Dim SelKey As String = CType(e.DataRow(e.DataRow.FieldCount - 1), String)
        Dim Label As String = CType(e.DataRow(1), String)
        ProcessKey(SelKey, Label)

    End Sub
    ''' <summary>
    ''' A plain cell click always selects the row, but it acts on the key only while AlreadyDone is
    ''' False. Once Enter has been pressed, cell clicks stop triggering actions.
    ''' </summary>
    Private Sub aListMenuA_CellClick(ByVal sender As Object, ByVal e As Renvaren.Controls.AdvancedList.CellEventArgs) Handles aListMenuA.CellClick

        e.DataRow.Selected = True

        If AlreadyDone = False Then
            ListaSelRowIndex = e.RowIndex
            Dim SelKey As String = CType(e.DataRow(e.DataRow.FieldCount - 1), String)
            Dim Label As String = CType(e.DataRow(1), String)
            ProcessKey(SelKey, Label)
        End If

    End Sub

    ''' <summary>
    ''' Keeps the list filling the client area below its top edge, with a 4-pixel width margin and a
    ''' 2-pixel bottom margin. Any exception thrown while sizing is swallowed.
    ''' </summary>
    Private Sub fdtlIncasso_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

        'Workaround x bug painter
        Try
            Me.aListMenuA.Width = Me.ClientSize.Width - 4
            Me.aListMenuA.Height = Me.ClientSize.Height - Me.aListMenuA.Location.Y - 2
        Catch
        End Try

    End Sub

#End Region


    ''' <summary>
    ''' Central dispatcher for every row action. Most branches follow one pattern: open a dialog
    ''' pre-filled with the current value, show it modally, and only if Saved write the value back,
    ''' call SetOn and refill the list. Etichetta is the clicked row's label, used as a dialog
    ''' caption.
    ''' </summary>
    Private Sub ProcessKey(ByVal Key As String, ByVal Etichetta As String)

        If Key = "" Then Exit Sub

        ' While the machine has a suspended incasso, every action is refused with a beep and
        ' nothing changes.
        If Apparecchio.IdIncassoSospeso > 0 Then
            Beep()
            Exit Sub
        End If

        ' The first three characters pick the branch, so "BTN_RES" matches "BTN" and never the
        ' refill case "RES".
        Select Case Mid(Key, 1, 3)

            Case "CN_"

                Dim dtlCont As New dtlContatore
                ' Mid(Key, 4) recovers the counter key ("CN_12" gives "12"). After a save,
                ' Refresh, SetOn and ControllaIncasso run before the refill, so the rebuilt rows
                ' show recomputed totals.
                dtlCont.AttivaFormMultipla(Apparecchio.Contatori(Mid(Key, 4)), Etichetta, Apparecchio)
                dtlCont.ShowDialog()
                If dtlCont.Saved Then
                    Apparecchio.Refresh()
                    Apparecchio.SetOn()
                    Apparecchio.ControllaIncasso()
                    Lista_Fill()
                End If

            Case "FA_"

                Dim dtlCont As New dtlContatore
                ' Year-end counters use the single-counter edit dialog. After a save the user is
                ' warned if the machine has no incasso yet (Progressivo 0).
                dtlCont.AttivaFormEdit(Apparecchio.Contatori(Mid(Key, 4)), Etichetta)
                dtlCont.ShowDialog()
                If dtlCont.Saved Then
                    Lista_Fill()
                    If Apparecchio.Progressivo = 0 Then
                        MsgBox("Devi inserire un incasso per poter salvare questo contatore!")
                    End If
                End If
            Case "INC"

                Dim dtlIncasso As New dtlIncasso
                dtlIncasso.AttivaForm(Apparecchio, Etichetta)
                dtlIncasso.ShowDialog()
                If dtlIncasso.Saved Then
                    Apparecchio.Refresh()
                    Apparecchio.SetOn()
                    Lista_Fill()
                End If

            Case "ACU"

                Dim DtlImporto As New dtlImporto
                DtlImporto.Importo = Apparecchio.Acconti("U").Importo
                DtlImporto.AttivaForm("Inserire l'acconto da utilizzare, sulla macchina è presente un acconto di: " & Apparecchio.Acconti("P").ImportoValuta, "Acconto Utilizzato", Apparecchio.Etichetta)
                DtlImporto.ShowDialog()
                ' With CHKACC above 0, this check runs after the dialog closes and before Saved is
                ' tested. For example, a "P" total of 100 with 150 entered shows the error and
                ' exits without writing.
                If MAIN_GetSetting("CHKACC") > 0 Then
                    If DtlImporto.Importo > Apparecchio.Acconti.Totale("P", 0) Then
                        MsgBox("Non puoi utilizzare un acconto maggiore del saldo precedentemente prelevato", MsgBoxStyle.Critical)
                        Exit Sub
                    End If
                End If
                If DtlImporto.Saved Then
                    ' AddIfNotExist ensures a "U" entry exists before its amount is set. IsChanged
                    ' = 1 flags the acconti collection as modified.
                    Apparecchio.Acconti.AddIfNotExist("U").Importo = DtlImporto.Importo
                    Apparecchio.Acconti.IsChanged = 1
                    Apparecchio.SetOn()
                    Lista_Fill()
                End If

            Case "ACN"

                Dim DtlImporto As New dtlImporto
                DtlImporto.Importo = Apparecchio.Acconti("N").Importo
                DtlImporto.AttivaForm("Inserire l'acconto prelevato dall'apparecchio", "Nuovo Acconto", Apparecchio.Etichetta)
                DtlImporto.ShowDialog()
                If DtlImporto.Saved Then
                    ' Same as ACU but for the "N" (new) acconto, with no upper bound check.
                    Apparecchio.Acconti.AddIfNotExist("N").Importo = DtlImporto.Importo
                    Apparecchio.Acconti.IsChanged = 1
                    Apparecchio.SetOn()
                    Lista_Fill()
                End If

            Case "BON"

                Dim DtlImporto As New dtlImporto
                DtlImporto.Importo = Apparecchio.Bonus
                DtlImporto.AttivaForm("Inserire il valore del Bonus da riconscere al locale su questo apparecchio", "Bonus Apparecchio", Apparecchio.Etichetta)
                DtlImporto.ShowDialog()
                If DtlImporto.Saved Then
                    Apparecchio.Bonus = DtlImporto.Importo
                    Apparecchio.SetOn()
                    Lista_Fill()
                End If

            Case "DSC"

                Dim DtlImporto As New dtlImporto
                DtlImporto.Importo = Apparecchio.DisplayCassetto
                DtlImporto.AttivaForm("Inserire il valore del Cassetto riportato dal display dell'apparecchio", "Display Casseto", Apparecchio.Etichetta)
                DtlImporto.ShowDialog()
                If DtlImporto.Saved Then
                    Apparecchio.DisplayCassetto = DtlImporto.Importo
                    ' Either display value feeds CalcolaRefillDaSaldo, so the refill is recomputed
                    ' before SetOn and the refill.
                    Apparecchio.CalcolaRefillDaSaldo()
                    Apparecchio.SetOn()
                    Lista_Fill()
                End If

            Case "DSH"

                Dim DtlImporto As New dtlImporto
                DtlImporto.Importo = Apparecchio.DisplaySaldoHopper
                DtlImporto.AttivaForm("Inserire il valore del Saldo hopper riportato dal display dell'apparecchio", "Display Saldo Hopper", Apparecchio.Etichetta)
                DtlImporto.ShowDialog()
                If DtlImporto.Saved Then
                    Apparecchio.DisplaySaldoHopper = DtlImporto.Importo
                    Apparecchio.CalcolaRefillDaSaldo()
                    Apparecchio.SetOn()
                    Lista_Fill()
                End If

            Case "REL"

                Dim DtlRefill As New dtlRefill
                DtlRefill.Importo = Apparecchio.RefillLocale
                DtlRefill.AttivaForm("Inserire il valore del Refill effettuato dal Locale e di SUA compenetenza e specificare se effettuato o recuperato", "Refill Locale", Apparecchio.Etichetta)
                DtlRefill.ShowDialog()
                If DtlRefill.Saved Then
                    Apparecchio.RefillLocale = DtlRefill.Importo
                    Apparecchio.SetOn()
                    Lista_Fill()
                End If


            Case "RES"

                Dim DtlRefill As New dtlRefill
                DtlRefill.Importo = Apparecchio.RefillSocieta
                DtlRefill.AttivaForm("Inserire il valore del Refill della Società e specificare se effettuato o recuperato", "Refill Societa", Apparecchio.Etichetta)
                DtlRefill.ShowDialog()
                If DtlRefill.Saved Then
                    Apparecchio.RefillSocieta = DtlRefill.Importo
                    Apparecchio.SetOn()
                    Lista_Fill()
                End If


            Case "REP"

                Dim DtlRefill As New dtlRefill
                DtlRefill.Importo = Apparecchio.RefillRimborsati
                DtlRefill.AttivaForm("Inserire il valore del Refill rimborsato all'esercente", "Refill Pagati", Apparecchio.Etichetta)
                DtlRefill.ShowDialog()
                If DtlRefill.Saved Then
                    Apparecchio.RefillRimborsati = DtlRefill.Importo
                    Apparecchio.SetOn()
                    Lista_Fill()
                End If

            ' Toggle: 0 becomes 1, and any other value becomes 0.
            Case "REC"

                'Ho premuto hopper contato
                If Apparecchio.HopperContato = 0 Then
                    'Il flag era false lo metto a 1
                    Apparecchio.HopperContato = 1
                Else
                    Apparecchio.HopperContato = 0
                End If
                Apparecchio.SetOn()
                Lista_Fill()

            ' Same toggle rule as REC, applied to NoConteggio.
            Case "NOC"

                'Ho premuto Importi non contati
                If Apparecchio.NoConteggio = 0 Then
                    'Il flag era false lo metto a 1
                    Apparecchio.NoConteggio = 1
                Else
                    Apparecchio.NoConteggio = 0
                End If
                Apparecchio.SetOn()

                Lista_Fill()

            ' Same field as REL (RefillLocale), offered under the Change tab's wording.
            Case "VEL"

                Dim DtlRefill As New dtlRefill
                DtlRefill.Importo = Apparecchio.RefillLocale
                DtlRefill.AttivaForm("Inserire il valore della Variazione del Locale e specificare se effettuata o recuperata", "Variazione Locale", Apparecchio.Etichetta)
                DtlRefill.ShowDialog()
                If DtlRefill.Saved Then
                    Apparecchio.RefillLocale = DtlRefill.Importo
                    Apparecchio.SetOn()
                    Lista_Fill()
                End If


            ' Same field as RES (RefillSocieta), offered under the Change tab's wording.
            Case "VES"

                Dim DtlRefill As New dtlRefill
                DtlRefill.Importo = Apparecchio.RefillSocieta
                DtlRefill.AttivaForm("Inserire il valore del Variazione della Società e specificare se effettuata o recuperata", "Variazione Societa", Apparecchio.Etichetta)
                DtlRefill.ShowDialog()
                If DtlRefill.Saved Then
                    Apparecchio.RefillSocieta = DtlRefill.Importo
                    Apparecchio.SetOn()
                    Lista_Fill()
                End If


            ' Opens the existing Change operation whose key follows the "CHA" prefix.
            Case "CHA"

                Dim ofrmvoci As New dtlChange
                ofrmvoci.AttivaForm(Mid(Key, 4), Apparecchio, "Operazione")
                ofrmvoci.ShowDialog()
                If ofrmvoci.Saved Then
                    Apparecchio.SetOn()
                    Lista_Fill()
                End If

            Case "EBI"

                Dim DtlImporto As New dtlImporto
                DtlImporto.Importo = Apparecchio.EsperantoSaldoBanconote
                DtlImporto.AttivaForm("Inserire l'importo del saldo Banconote impostato sul change", "Saldo Banconote", Apparecchio.Etichetta)
                DtlImporto.ShowDialog()
                If DtlImporto.Saved Then
                    ' Only a saved banknote balance updates the reset timestamp, stored as year,
                    ' month, day, hour and minute digits. Saving the coin balance leaves it
                    ' unchanged.
                    Apparecchio.EsperantoDataReset = Format(Date.Now, "yyyyMMddHHmm")
                    Apparecchio.EsperantoSaldoBanconote = DtlImporto.Importo
                    Apparecchio.SetOn()
                    Lista_Fill()
                End If

            Case "EMI"

                Dim DtlImporto As New dtlImporto
                DtlImporto.Importo = Apparecchio.EsperantoSaldoMonete
                DtlImporto.AttivaForm("Inserire l'importo del saldo Monete impostato sul change", "Saldo Monete", Apparecchio.Etichetta)
                DtlImporto.ShowDialog()
                If DtlImporto.Saved Then
                    Apparecchio.EsperantoSaldoMonete = DtlImporto.Importo
                    Apparecchio.SetOn()
                    Lista_Fill()
                End If

            ' Mid(Key, 5) skips "BTN_", so "BTN_HOC" gives "HOC". These actions change data at
            ' once, without an edit dialog, except CHA and VCC.
            Case "BTN"

                Select Case Mid(Key, 5)

                    Case "URA"

                        MyLocalSettings.Logger.Trace("Contabilita apparecchio", "Creato acconto da refill " & Apparecchio.Etichetta, "I", 0, CStr(Apparecchio.RefillSocieta), "")
                        ' This branch sets the new acconto to the company refill and flags the
                        ' acconti as changed. It does not call SetOn.
                        Apparecchio.Acconti.AddIfNotExist("N").Importo = Apparecchio.RefillSocieta
                        Apparecchio.Acconti.IsChanged = 1
                        Lista_Fill()

                    Case "URF"

                        MyLocalSettings.Logger.Trace("Contabilita apparecchio", "Creato refill da acconto " & Apparecchio.Etichetta, "I", 0, CStr(Apparecchio.Acconti("N").Importo), "")
                        ' Inverse of URA: the new acconto amount becomes the company refill.
                        Apparecchio.RefillSocieta = Apparecchio.Acconti("N").Importo
                        Apparecchio.SetOn()
                        Lista_Fill()

                    Case "UAC"

                        MyLocalSettings.Logger.Trace("Contabilita apparecchio", "Attivato utilizzo di acconti" & Apparecchio.Etichetta, "I", 0, CStr(Apparecchio.Acconti("N").Importo), "")
                        ' The acconto calculation is left to ExecuteUtilizzoAcconti, and the
                        ' refill then shows its result.
                        Apparecchio.ExecuteUtilizzoAcconti()
                        Lista_Fill()

                    Case "CHA"

                        Dim ofrmvoci As New dtlChange
                        ' An empty key makes dtlChange create a new operation rather than edit
                        ' one.
                        ofrmvoci.AttivaForm("", Apparecchio, "Nuova operazione")
                        ofrmvoci.ShowDialog()
                        If ofrmvoci.Saved Then
                            Apparecchio.SetOn()
                            Lista_Fill()
                        End If

                    Case "VCH"

                        ' The company variation is set to the change total computed by
                        ' Change.Totale with an empty argument.
                        Apparecchio.RefillSocieta = Apparecchio.Change.Totale("")
                        Apparecchio.SetOn()
                        Lista_Fill()
                        MsgBox("Variazione Change calcolata")


                    Case "VCC"

                        Dim DtlImporto As New dtlImporto
                        DtlImporto.Importo = 0
                        DtlImporto.AttivaForm("Inserire l'importo prelevato in Banconote, il sistema creerà anche un movimento di inserimento di Monete di pari valore", "Importo complessivo intervento", Apparecchio.Etichetta)
                        DtlImporto.ShowDialog()
                        If DtlImporto.Saved Then
                            ' The amount entered is passed to Change.DoMovimento. The dialog
                            ' prompt tells the user that a matching coin movement will also be
                            ' created.
                            Apparecchio.Change.DoMovimento(DtlImporto.Importo)
                            Apparecchio.SetOn()
                            Lista_Fill()
                        End If

                    Case "RES"

                        ' Reset is called with "Manuale" as its argument, the list is refilled,
                        ' and a confirmation is shown.
                        Apparecchio.Reset("Manuale")
                        Lista_Fill()
                        MsgBox("Reset Effettuato")

                    Case "FAA"

                        ' Success is judged afterwards by counting "FA" counters, not by a return
                        ' value. A count of 0 shows the "not in this period" message.
                        Apparecchio.AddContatoriFineAnno()
                        Lista_Fill()
                        If Apparecchio.Contatori.CountTipo("FA") > 0 Then
                            MsgBox("Aggiunti contatori fine anno.")
                        Else
                            MsgBox("I contatori fine anno non possono essere gestiti in questo periodo.")
                        End If

                    Case "HOC"

                        MyLocalSettings.Logger.Trace("Contabilita apparecchio", "Attivata chiusura hopper " & Apparecchio.Etichetta, "I", 0, "", "")
                        Apparecchio.HopperChiuso = 1
                        ' The refill becomes the negated recovery amount, so a recovery of 40
                        ' stores −40 in RefillSocieta.
                        Apparecchio.RefillSocieta = Apparecchio.HopperRecuperoDaChiusura * -1
                        Apparecchio.SetOn()
                        Lista_Fill()
                        MsgBox("Chiusura Hopper effettuata")

                    ' LEG and QRC are accepted but do nothing here.
                    Case "LEG"


                    Case "QRC"

                        'Non fare nulla, ci penserà la label


                End Select

        End Select

    End Sub


    ''' <summary>
    ''' Keyboard path to ProcessKey, reading the key and label from the selected row. With no row
    ''' selected, accessing SelectedRow throws, and the exception is swallowed so nothing happens.
    ''' </summary>
    Private Sub LISTA_Select()

        Try

            Me.ListaSelRowIndex = Me.aListMenuA.SelectedRow.Index

            Dim SelKey As String = CType(Me.aListMenuA.SelectedRow(Me.aListMenuA.SelectedRow.FieldCount - 1), String)

            Dim Label As String = CType(Me.aListMenuA.SelectedRow(1), String)

            ProcessKey(SelKey, Label)

        Catch ex As Exception
            'Se non seleziono niente non faccio niente
        End Try

    End Sub


    Private Sub aListMenuA_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles aListMenuA.KeyPress

        ' Enter (character 13) sets AlreadyDone before processing, which from then on stops
        ' CellClick from acting.
        If e.KeyChar = Chr(13) Then
            AlreadyDone = True
            LISTA_Select()
        End If

    End Sub

#Region "Menu"

    Private Sub MnuBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuBack.Click

        ' Closing the form ends the ShowDialog call in AttivaForm.
        Me.Close()

    End Sub
    Private Sub MnuRiepilogo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        DoRiepilogo()

    End Sub
    Private Sub MnuSincronizzazione_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        DoSincronizzazione()

    End Sub
    Private Sub MnuAzioni_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuAzioni.Click

        ' Runs the count for this locale and machine, then refills so the list reflects any values
        ' DoConteggio changed.
        DoConteggio(Me.LocaleKey, Apparecchio.Key)
        Lista_Fill()

    End Sub

#End Region

End Class
