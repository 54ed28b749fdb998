''' <summary>
''' Shows one list in three modes chosen by TipoLista: a per-venue collection summary with a grand
''' total ("R"), the intervention history of one device ("I") and the counted bags ("S"). It can
''' also print the summary as a complete or a condensed receipt. Each Attiva method sets TipoLista,
''' calls Lista_Set to clear aListMenu and bind it to the matching list utility, then calls
''' Lista_Fill to add rows from the shared MyJobLocali, MyJobSacchi and MyJobMovimenti collections
''' or from the passed interventions, and finally shows the form. Printing is enabled only by
''' AttivaRiepilogo. Each print builds text in CurTemplate through Stampa_Inizializza, sends it out
''' in Stampa_finalizza, then saves a spool copy.
''' </summary>
Public Class fRiepilogo

    ' Lavoriamo su liste ListaRiepilogoUtility
    Private MyListaRiepilogo As New ListaRiepilogoUtility
    ''' <summary>
    ''' Used only in "I" mode, where Lista_Fill adds one row per intervention.
    ''' </summary>
    Private MyListaInterventi As New ListaInterventiUtility
    ''' <summary>
    ''' Same utility type as MyListaRiepilogo but a separate instance for "S" mode; Lista_Set gives
    ''' it only the main theme, and Lista_Fill fills it with AddSacco.
    ''' </summary>
    Private MyListaSacchi As New ListaRiepilogoUtility
    ''' <summary>
    ''' Lista_Set resets this to -1 and nothing else in this form changes it; Lista_Fill tries to
    ''' select and scroll to this row.
    ''' </summary>
    Private RowSelected As Integer
    ''' <summary>
    ''' Holds "R", "I" or "S", set by the Attiva methods; Lista_Set and Lista_Fill branch on it, so
    ''' any other value leaves the list cleared and empty.
    ''' </summary>
    Private TipoLista As String

    ' da visua interventi
    Private MyInterventi As New md_colInterventi

    ''' <summary>
    ''' MyInterventi must be assigned before Lista_Fill, because the "I" branch loops over it from 1
    ''' to Count; an empty collection gives an empty list.
    ''' </summary>
    Public Sub AttivaListaInterventi(ByVal locMyInterventi As md_colInterventi)

        ' Set first, since both Lista_Set and Lista_Fill choose their branch from it.
        Me.TipoLista = "I"
        Me.MyInterventi = locMyInterventi

        ' stampa non attivata
        Me.MnuStampa.Enabled = False

        Me.Lista_Set()
        Me.Lista_Fill()
        ' The label shows the device name from the passed collection on a second line.
        Me.LblInfo.Text = "Storico interventi: " & ControlChars.NewLine & Me.MyInterventi.NomeApparecchio


        Me.Show()
    End Sub

    ''' <summary>
    ''' The only mode that enables the print menu; its Lista_Fill also runs BuildTotali, whose
    ''' totals the print handlers read.
    ''' </summary>
    Public Sub AttivaRiepilogo()


        Me.TipoLista = "R"
        Me.LblInfo.Text = "Riepilogo Generale"

        Me.Lista_Set()
        Me.Lista_Fill()
        Me.MnuStampa.Enabled = True


        Me.Show()
    End Sub
    ''' <summary>
    ''' Lists MyJobSacchi, one row per bag, with printing disabled.
    ''' </summary>
    Public Sub AttivaListaSacchi()

        Me.TipoLista = "S"
        Me.LblInfo.Text = "Lista Sacchi conteggiati"
        Me.Lista_Set()
        Me.Lista_Fill()
        Me.MnuStampa.Enabled = False

        Me.Show()
    End Sub

    ''' <summary>
    ''' Templates and rows are cleared before binding, so reopening the form in another mode starts
    ''' from an empty list; all three utilities receive the same ImgLista and aListMenu.
    ''' </summary>
    Private Sub Lista_Set()
        Me.aListMenu.Templates.Clear()
        Me.aListMenu.DataRows.Clear()

        ' No row is preselected after a rebuild.
        Me.RowSelected = -1

        Select Case Me.TipoLista
            Case "R"
                Me.MyListaRiepilogo.curImageList = Me.ImgLista
                Me.MyListaRiepilogo.curLista = Me.aListMenu

                ' Necessario dare colori diversi ai titoli
                Me.MyListaRiepilogo.TemaMain = Tema.MainMenuItem
                Me.MyListaRiepilogo.TemaTitolo = Tema.ListaFooter

                ' In each branch Init comes last, after the control, the image list and the themes
                ' are assigned.
                Me.MyListaRiepilogo.Init()
            Case "I"
                Me.MyListaInterventi.curImageList = Me.ImgLista
                Me.MyListaInterventi.curLista = Me.aListMenu
                Me.MyListaInterventi.TemaMain = Tema.MainMenuItem
                Me.MyListaInterventi.Init()
            Case "S"
                Me.MyListaSacchi.curImageList = Me.ImgLista
                Me.MyListaSacchi.curLista = Me.aListMenu
                Me.MyListaSacchi.TemaMain = Tema.MainMenuItem
                Me.MyListaSacchi.Init()


        End Select
        ' The list utilities anchor the list to nothing, which under Mono moves it as the form
        ' takes its size; here it keeps its place below the title.
        Me.aListMenu.Anchor = AnchorStyles.Top Or AnchorStyles.Left

    End Sub

    ''' <summary>
    ''' Assumes Lista_Set has already bound the utility for the current TipoLista.
    ''' </summary>
    Private Sub Lista_Fill()
        ' Pulisce la vecchia lista
        Me.aListMenu.DataRows.Clear()
        ' BeginUpdate and EndUpdate wrap every row add, so the list redraws once at the end.
        Me.aListMenu.BeginUpdate()
        Dim Locale As Integer
        Select Case Me.TipoLista
            Case "R"
                ' BuildTotali(False) recomputes MyJobLocali.Totali before the closing TOTALE row
                ' reads Totali("TESA"); only venues with CheckProgressivo above zero get a row.
                ' That TOTALE adds MyJobMovimenti.Totale called with an empty type argument.
                MyJobLocali.BuildTotali(False)
                For Locale = 1 To MyJobLocali.Count
                    If MyJobLocali(Locale).CheckProgressivo > 0 Then
                        Me.MyListaRiepilogo.AddIncasso(MyJobLocali(Locale))
                    End If
                Next
                ' aggiungi Totale
                Me.MyListaRiepilogo.AddImporto("TOTALE", MyJobLocali.Totali("TESA").Importo + MyJobMovimenti.Totale(""), "TOT", False)
            Case "I"
                ' The collections here are walked from 1 to Count, one row per item.
                For Locale = 1 To Me.MyInterventi.Count
                    Me.MyListaInterventi.AddIntervento(Me.MyInterventi(Locale))
                Next
            Case "S"
                ' Bags are added in collection order.
                For Locale = 1 To MyJobSacchi.Count
                    Me.MyListaSacchi.AddSacco(MyJobSacchi(Locale))
                Next

        End Select
        Me.aListMenu.EndUpdate()

        ' Select
        Try
            ' Selects and scrolls to RowSelected; if that index is not usable the empty Catch
            ' leaves the list shown without a selection.
            Me.aListMenu.DataRows(Me.RowSelected).Selected = True
            Me.aListMenu.EnsureVisible(Me.aListMenu.DataRows(Me.RowSelected))
        Catch
        End Try

    End Sub

    Private Sub MnuUscita_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuUscita.Click
        ' Menu actions are handed off to ModChiamate.
        ModChiamate.DoExit()
    End Sub

    Private Sub MnuSincronizzazione_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuSincronizzazione.Click
        ModChiamate.DoSincronizzazione()
    End Sub

    Private Sub MnuSetup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuSetup.Click
        ModChiamate.DoSetup()
    End Sub

    Private Sub MnuLogout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuLogout.Click
        ' Passes this form to DoLogin.
        ModChiamate.DoLogin(Me)
    End Sub

    Private Sub MnuBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuBack.Click
        ' Back closes only this form.
        Me.Close()
    End Sub

    Private Sub fRiepilogo_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try
            ' The list is 2 pixels narrower than the client area and runs from its own Top to the
            ' bottom, so it keeps its place under the title; any error here is ignored.
            Me.aListMenu.Width = Me.ClientSize.Width - 2
            Me.aListMenu.Height = Me.ClientSize.Height - Me.aListMenu.Top
        Catch
        End Try
    End Sub

    ' ################################################
    ' STAMPA RIEPILOGO Sintetico o completo
    ' ################################################
    Private CurTemplate As New md_clsStampe
    ''' <summary>
    ''' A new md_clsStampe per print drops the lines of the previous print; the column count comes
    ''' from the configured printer and is set before ClearData and CreatePrintManual.
    ''' </summary>
    Private Sub Stampa_Inizializza()
        Me.CurTemplate = New md_clsStampe
        Me.CurTemplate.SetNumColPrinter(MyLocalSettings.Stampante)
        Me.CurTemplate.ClearData()
        Me.CurTemplate.CreatePrintManual()
    End Sub
    ''' <summary>
    ''' Copies the text and the template's line, height and barcode command strings into clsPrint,
    ''' prints to the configured port, then logs after Print returns.
    ''' </summary>
    Private Sub Stampa_finalizza()
        Dim oPrint As New clsPrint
        oPrint.Stampante = MyLocalSettings.Stampante
        oPrint.PortaPrn = MyLocalSettings.PortaPrn
        oPrint.OutPutStream = Me.CurTemplate.GetText

        oPrint.Cmd_AltezzaNormale = Me.CurTemplate.Cmd_AltezzaNormale
        oPrint.Cmd_DoppiaAltezza = Me.CurTemplate.Cmd_DoppiaAltezza
        oPrint.Cmd_BarCodeStart = Me.CurTemplate.Cmd_BarCodeStart
        oPrint.Cmd_BarCodeEnd = Me.CurTemplate.Cmd_BarCodeEnd
        oPrint.Cmd_InizioLinea = Me.CurTemplate.Cmd_InizioLinea
        oPrint.Cmd_FineLinea = Me.CurTemplate.Cmd_FineLinea
        oPrint.Print()

        MyLocalSettings.Logger.WriteLog("Print: riepilogo printed")

    End Sub
    ''' <summary>
    ''' Complete receipt: a full block per venue, cash totals, then one section per movement type.
    ''' </summary>
    Private Sub MnuStampaC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuStampaC.Click
        'Stampa Complessiva
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        Me.Stampa_Inizializza()
        ' Only the title line passes "L" as the first AddLine argument; the rest pass "N".
        Me.CurTemplate.AddLine("L", Me.CurTemplate.CreateString("", "RIEPILOGO COMPLETO", "C"))
        Me.CurTemplate.AddLine("N", Me.CurTemplate.CreateString("Data: ", Date.Now, "L"))
        Me.CurTemplate.AddLine("N", Me.CurTemplate.CreateString("Esattore: ", MyLocalSettings.CurEsattoreNome, "L"))
        Me.CurTemplate.AddLine("N", Me.CurTemplate.CreateString("", "-------------", "L"))



        ' Venue numbers are collection positions, so skipped venues leave gaps: if venue 2 has
        ' CheckProgressivo 0, the receipt shows 1) then 3).
        Dim Locale, Riga As Integer
        Dim quotaMov, totRow As Double
        For Locale = 1 To MyJobLocali.Count
            If MyJobLocali(Locale).CheckProgressivo > 0 Then
                Me.CurTemplate.AddLine("N", Me.CurTemplate.CreateString(CType(Locale, String) & ") ", MyJobLocali(Locale).Nome, "L"))
                Me.CurTemplate.AddLine("N", Me.CurTemplate.CreateString("   ", MyJobLocali(Locale).Indirizzo, "L"))
                Me.CurTemplate.AddLine("N", Me.CurTemplate.CreateString(" Attivita: ", MyJobLocali(Locale).StatoAttivita, "L"))
                ' Every per-venue total on this receipt is requested with the same (0, 0)
                ' arguments.
                Me.CurTemplate.AddLine("N", Me.CurTemplate.CreateString(" Parte Societa': ", FormatNumber(MyJobLocali(Locale).IncassoSocieta(0, 0), 2), "R"))
                Me.CurTemplate.AddLine("N", Me.CurTemplate.CreateString(" Parte Locale: ", FormatNumber(MyJobLocali(Locale).IncassoLocale(0, 0), 2), "R"))
                Me.CurTemplate.AddLine("N", Me.CurTemplate.CreateString(" Tasse: ", FormatNumber(MyJobLocali(Locale).TotaleTasse(0, 0), 2), "R"))
                ' Acconti is a heading with a blank value; the Change, Prelevati and Utilizzati
                ' lines sit under it.
                Me.CurTemplate.AddLine("N", Me.CurTemplate.CreateString(" Acconti ", " ", "R"))
                Me.CurTemplate.AddLine("N", Me.CurTemplate.CreateString(" Change: ", FormatNumber(MyJobLocali(Locale).Apparecchi.ChangeCambiato, 2), "R"))
                ' Prelevati adds the venue's own "N" acconti to the device acconti of type "N",
                ' e.g. 50.00 + 20.00 prints 70.00; Utilizzati does the same with "U".
                Me.CurTemplate.AddLine("N", Me.CurTemplate.CreateString("  - Prelevati: ", FormatNumber(MyJobLocali(Locale).Acconti.Totale("N", 0) + MyJobLocali(Locale).TotaleAccontiApparecchi("N", 0, 0), 2), "R"))
                Me.CurTemplate.AddLine("N", Me.CurTemplate.CreateString("  - Utilizzati: ", FormatNumber(MyJobLocali(Locale).Acconti.Totale("U", 0) + MyJobLocali(Locale).TotaleAccontiApparecchi("U", 0, 0), 2), "R"))

                Me.CurTemplate.AddLine("N", Me.CurTemplate.CreateString(" Saldo Refill: ", FormatNumber(MyJobLocali(Locale).TotaleRefillSocieta(0, 0), 2), "R"))
                ' Sospesi.Totale is called with "S", "R" and "I" for the Sospesi, Rientri and
                ' Bonifici lines.
                Me.CurTemplate.AddLine("N", Me.CurTemplate.CreateString(" Sospesi: ", FormatNumber(MyJobLocali(Locale).Sospesi.Totale("S", 0, 0, 0), 2), "R"))
                Me.CurTemplate.AddLine("N", Me.CurTemplate.CreateString(" Rientri: ", FormatNumber(MyJobLocali(Locale).Sospesi.Totale("R", 0, 0, 0), 2), "R"))
                Me.CurTemplate.AddLine("N", Me.CurTemplate.CreateString(" Bonifici: ", FormatNumber(MyJobLocali(Locale).Sospesi.Totale("I", 0, 0, 0), 2), "R"))


                'Movimenti slegati
                quotaMov = MyJobMovimenti.TotaleLocale(MyJobLocali(Locale).IdDb, "V")
                ' Despite its name, totRow holds the venue's "U" movements, while quotaMov holds
                ' the "V" ones; both are matched by the venue's IdDb.
                totRow = MyJobMovimenti.TotaleLocale(MyJobLocali(Locale).IdDb, "U")
                Dim totSpese As Double = MyJobMovimenti.TotaleLocale(MyJobLocali(Locale).IdDb, "S")
                ' Versamenti, Utilizzi Fon and Spese lines print only when nonzero; Tot Esattore
                ' already holds them through the venue's SaldoCassa.
                If quotaMov <> 0 Then Me.CurTemplate.AddLine("N", Me.CurTemplate.CreateString(" Versamenti: ", FormatNumber(quotaMov, 2), "R"))
                If totRow <> 0 Then Me.CurTemplate.AddLine("N", Me.CurTemplate.CreateString(" Utilizzi Fon: ", FormatNumber(totRow, 2), "R"))
                If totSpese <> 0 Then Me.CurTemplate.AddLine("N", Me.CurTemplate.CreateString(" Spese: ", FormatNumber(totSpese, 2), "R"))

                ' Closes each venue block with its collector amount and a separator.
                Me.CurTemplate.AddLine("N", Me.CurTemplate.CreateString("Tot Esattore: ", FormatNumber(MyJobLocali(Locale).IncassoEsattore(0, 0), 2), "R"))
                Me.CurTemplate.AddLine("N", Me.CurTemplate.CreateString("", "---------------", "L"))

            End If
        Next

        ' Aggiungi saldi Acconti 
        Me.CurTemplate.AddLine("N", Me.CurTemplate.CreateString("SALDO ACCONTI: ", FormatNumber(MyJobLocali.Totali("TACC").Importo, 2), "R"))
        ' Totali is not rebuilt here; the values come from the last BuildTotali, which in this
        ' form runs in Lista_Fill for "R".
        Me.CurTemplate.AddLine("N", Me.CurTemplate.CreateString("SALDO REFILL: ", FormatNumber(MyJobLocali.Totali("TREF").Importo, 2), "R"))
        Me.CurTemplate.AddLine("N", Me.CurTemplate.CreateString("TOTALE SCONTI: ", FormatNumber(MyJobLocali.Totali("SCON").Importo, 2), "R"))
        Me.CurTemplate.AddLine("N", Me.CurTemplate.CreateString("", "---------------", "L"))
        Me.CurTemplate.AddLine("N", Me.CurTemplate.CreateString("TOTALE CASSA: ", FormatNumber(MyJobLocali.Totali("TESA").Importo, 2), "R"))
        Me.CurTemplate.AddLine("N", Me.CurTemplate.CreateString("", "---------------", "L"))

        ' VERSAMENTI
        If MyJobMovimenti.CountTipo("V") > 0 Then
            ' Each movement section prints only when CountTipo for its type is above zero; it
            ' scans all of MyJobMovimenti, prints description, amount and a separator per match,
            ' then the type total. Sections go V, S, P, U.
            Me.CurTemplate.AddLine("N", Me.CurTemplate.CreateString("", "VERSAMENTI", "L"))
            For Riga = 1 To MyJobMovimenti.Count
                If MyJobMovimenti(Riga).Tipo = "V" Then
                    Me.CurTemplate.AddLine("N", Me.CurTemplate.CreateString("", MyJobMovimenti(Riga).Descrizione, "L"))
                    Me.CurTemplate.AddLine("N", Me.CurTemplate.CreateString("", FormatNumber(MyJobMovimenti(Riga).Importo, 2), "R"))
                    Me.CurTemplate.AddLine("N", Me.CurTemplate.CreateString("", "-------------", "L"))
                End If
            Next
            'Tot parziale
            Me.CurTemplate.AddLine("N", Me.CurTemplate.CreateString("TOTALE VERSAMENTI: ", FormatNumber(MyJobMovimenti.Totale("V"), 2), "R"))

        End If
        ' SPESE
        If MyJobMovimenti.CountTipo("S") > 0 Then
            ' Same pattern for "S" movements.
            Me.CurTemplate.AddLine("N", Me.CurTemplate.CreateString("", "SPESE", "L"))
            For Riga = 1 To MyJobMovimenti.Count
                If MyJobMovimenti(Riga).Tipo = "S" Then
                    Me.CurTemplate.AddLine("N", Me.CurTemplate.CreateString("", MyJobMovimenti(Riga).Descrizione, "L"))
                    Me.CurTemplate.AddLine("N", Me.CurTemplate.CreateString("", FormatNumber(MyJobMovimenti(Riga).Importo, 2), "R"))
                    Me.CurTemplate.AddLine("N", Me.CurTemplate.CreateString("", "-------------", "L"))
                End If
            Next
            'Tot parziale
            Me.CurTemplate.AddLine("N", Me.CurTemplate.CreateString("TOTALE SPESE: ", FormatNumber(MyJobMovimenti.Totale("S"), 2), "R"))
        End If
        ' Same pattern for "P" movements under FONDI CASSA.
        If MyJobMovimenti.CountTipo("P") > 0 Then
            Me.CurTemplate.AddLine("N", Me.CurTemplate.CreateString("", "FONDI CASSA", "L"))
            For Riga = 1 To MyJobMovimenti.Count
                If MyJobMovimenti(Riga).Tipo = "P" Then
                    Me.CurTemplate.AddLine("N", Me.CurTemplate.CreateString("", MyJobMovimenti(Riga).Descrizione, "L"))
                    Me.CurTemplate.AddLine("N", Me.CurTemplate.CreateString("", FormatNumber(MyJobMovimenti(Riga).Importo, 2), "R"))
                    Me.CurTemplate.AddLine("N", Me.CurTemplate.CreateString("", "-------------", "L"))
                End If
            Next
            'Tot parziale
            Me.CurTemplate.AddLine("N", Me.CurTemplate.CreateString("TOTALE FONDI: ", FormatNumber(MyJobMovimenti.Totale("P"), 2), "R"))
        End If
        ' Same pattern for "U" movements.
        If MyJobMovimenti.CountTipo("U") > 0 Then
            Me.CurTemplate.AddLine("N", Me.CurTemplate.CreateString("", "UTILIZZI", "L"))
            For Riga = 1 To MyJobMovimenti.Count
                If MyJobMovimenti(Riga).Tipo = "U" Then
                    Me.CurTemplate.AddLine("N", Me.CurTemplate.CreateString("", MyJobMovimenti(Riga).Descrizione, "L"))
                    Me.CurTemplate.AddLine("N", Me.CurTemplate.CreateString("", FormatNumber(MyJobMovimenti(Riga).Importo, 2), "R"))
                    Me.CurTemplate.AddLine("N", Me.CurTemplate.CreateString("", "-------------", "L"))
                End If
            Next
            'Tot parziale
            Me.CurTemplate.AddLine("N", Me.CurTemplate.CreateString("TOTALE UTLIZZI: ", FormatNumber(MyJobMovimenti.Totale("U"), 2), "R"))
        End If
        ' Final cash: TESA plus the "V" and "S" totals asked for with 0 where the venue lines pass
        ' IdDb, plus all "P"; e.g. 1000.00 + 200.00 + 50.00 + 300.00 prints 1550.00. "U" totals
        ' are not added.
        Me.CurTemplate.AddLine("N", Me.CurTemplate.CreateString("TOTALE CASSA: ", FormatNumber(MyJobLocali.Totali("TESA").Importo + MyJobMovimenti.TotaleLocale(0, "V") + MyJobMovimenti.TotaleLocale(0, "S") + MyJobMovimenti.Totale("P"), 2), "R"))
        Me.CurTemplate.AddLine("N", Me.CurTemplate.CreateString("", "-------------", "L"))

        ' The version comes from the resources; two single-space lines end the receipt.
        Me.CurTemplate.AddLine("N", Me.CurTemplate.CreateString("JalraRia ver:", My.Resources.Versione, "L"))
        Me.CurTemplate.AddLine("N", Me.CurTemplate.CreateString("", " ", "L"))
        Me.CurTemplate.AddLine("N", Me.CurTemplate.CreateString("", " ", "L"))

        Me.Stampa_finalizza()
        ' The spool is saved after printing, as prn_rs_, then PrgressivoStampa, then an underscore
        ' and a yyyyMMddHHmm stamp, under AppPath\stuff\spool; both receipts use this prefix and
        ' differ only in the title passed to SaveSpool.
        Me.CurTemplate.SaveSpool(GenFileManager.AppPath & "\stuff\spool\prn_rs_" & CType(Me.CurTemplate.PrgressivoStampa, String) & "_" & Format(Date.Now, "yyyyMMddHHmm") & ".spool", "Riepilogo Generale")

        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Condensed receipt: per venue only name, activity and collector amount, and no movement
    ''' sections.
    ''' </summary>
    Private Sub MnuStampaS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuStampaS.Click
        'Stampa Sintetica
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Me.Stampa_Inizializza()
        Me.CurTemplate.AddLine("L", Me.CurTemplate.CreateString("", "RIEPILOGO SINTETICO", "C"))
        Me.CurTemplate.AddLine("N", Me.CurTemplate.CreateString("Data: ", Date.Now, "L"))
        Me.CurTemplate.AddLine("N", Me.CurTemplate.CreateString("Esattore: ", MyLocalSettings.CurEsattoreNome, "L"))
        Me.CurTemplate.AddLine("N", Me.CurTemplate.CreateString("", "-------------", "L"))

        Dim Locale As Integer
        For Locale = 1 To MyJobLocali.Count
            If MyJobLocali(Locale).CheckProgressivo > 0 Then
                Me.CurTemplate.AddLine("N", Me.CurTemplate.CreateString(CType(Locale, String) & ") ", MyJobLocali(Locale).Nome, "L"))
                Me.CurTemplate.AddLine("N", Me.CurTemplate.CreateString(" Attivita: ", MyJobLocali(Locale).StatoAttivita, "L"))
                ' FormatCurrency, unlike the complete receipt, adds the current culture's currency
                ' symbol.
                Me.CurTemplate.AddLine("N", Me.CurTemplate.CreateString(" Tot Esattore: ", FormatCurrency(MyJobLocali(Locale).IncassoEsattore(0, 0), 2), "R"))
                Me.CurTemplate.AddLine("N", Me.CurTemplate.CreateString("", "-------------", "L"))
            End If
        Next
        ' Aggiungi Totale
        Me.CurTemplate.AddLine("N", Me.CurTemplate.CreateString("TOTALE: ", FormatCurrency(MyJobLocali.Totali("TESA").Importo, 2), "R"))
        ' The TOTALE above is TESA alone, without the movement amounts the complete receipt adds;
        ' the version line here passes "R" where the complete receipt passes "L".
        Me.CurTemplate.AddLine("N", Me.CurTemplate.CreateString("", "-------------", "L"))
        Me.CurTemplate.AddLine("N", Me.CurTemplate.CreateString("JalraRia ver:", My.Resources.Versione, "R"))
        Me.CurTemplate.AddLine("N", Me.CurTemplate.CreateString("", " ", "L"))
        Me.CurTemplate.AddLine("N", Me.CurTemplate.CreateString("", " ", "L"))

        Me.Stampa_finalizza()
        ' Spool name and folder follow the same pattern as the complete receipt.
        Me.CurTemplate.SaveSpool(GenFileManager.AppPath & "\stuff\spool\prn_rs_" & CType(Me.CurTemplate.PrgressivoStampa, String) & "_" & Format(Date.Now, "yyyyMMddHHmm") & ".spool", "Riepilogo Sintetico")
        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

    Private Sub MenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem3.Click
        ' Opens the mission sheet through ModChiamate.
        ModChiamate.DoFoglioMissione()
    End Sub
End Class
