''' <summary>
''' The form lists the templates of one report area and merges the matching job data into the chosen
''' template. It then spools the result and prints the selected number of copies.
''' </summary>
Public Class fStampa
    ''' <summary>
    ''' This is the area code matched against each template's Area, for example "INC" or "GUA".
    ''' </summary>
    Dim TipoStampa As String
    ''' <summary>
    ''' Set only by RowSelect, which loads a fresh template each time a row is chosen. Stampa
    ''' returns at once while it is still Nothing, and every CreateStampa routine writes into it and
    ''' then calls its CreatePrint.
    ''' </summary>
    Dim CurTemplate As md_clsStampe
    ''' <summary>
    ''' Wraps the list control aListMenuA. Init wires it to the image list and themes, then adds one
    ''' entry for each template file whose Area matches TipoStampa.
    ''' </summary>
    Dim MyListaPrint As New ListaStampeUtility
    ''' <summary>
    ''' A value of -1 means all items; otherwise it is the 1-based item to print.
    ''' </summary>
    Dim ElementoSelected As Integer = 0
    ''' <summary>
    ''' This is set by Stampa just before CreateStampa_Movimenti runs.
    ''' </summary>
    Dim MovimentoTipo As String = ""
    'creazione interfaccia grafica

    Private Sub Init()
        ' Any positive stored value ticks the box. MnuBack stores it back as 0 or 1.
        If MyLocalSettings.StampaSoloIncassati > 0 Then ChkIncasso.Checked = True
        ' Init must run after TipoStampa is set, because both the template filter and the window
        ' title below depend on it. Each Attiva routine sets TipoStampa first.
        MyLocalSettings.Logger.Trace("Stampe", "Aperta la funzione di stampa", "G", 0, "", "")
        ' The list control, the image list and both themes are all assigned before
        ' MyListaPrint.Init is called.
        MyListaPrint.curImageList = ImgLista
        MyListaPrint.curLista = aListMenuA

        MyListaPrint.TemaInfo = Tema.ListaInfoItem
        MyListaPrint.TemaMain = Tema.ListaMainItem
        MyListaPrint.Init()

        Dim objFile As System.IO.FileInfo
        ' Templates are looked up as *.mdp files in stuff\print under the application path.
        ' GetFiles is called with a pattern only, so subfolders are not searched.
        Dim objDir As New System.IO.DirectoryInfo(GenFileManager.AppPath & "\stuff\print")
        Dim l As md_clsStampe
        ' Only IOException is caught. A missing folder or a read failure ends the scan quietly,
        ' and the templates already added stay listed. Any other exception from LoadFile is not
        ' caught here.
        Try
            ' Every template is loaded in full only to read its Area. Only templates whose Area
            ' equals TipoStampa are listed.
            For Each objFile In objDir.GetFiles("*.mdp")
                ' A new object is made for each file, so the Area compared is the one read by this
                ' file's LoadFile call.
                l = New md_clsStampe
                l.LoadFile(objFile.FullName)
                ' If no file matches, the list stays empty and CurTemplate is never set, so Stampa
                ' returns without printing.
                If l.Area = TipoStampa Then
                    ' Title and description are shown. The full path is what RowSelect reads back
                    ' from the row's last field and loads again, so the chosen template is parsed
                    ' a second time.
                    MyListaPrint.AddStampa(l.Title, l.Description, objFile.FullName)
                End If
            Next
        Catch ex As System.IO.IOException
        End Try

        ' The padding keeps the type code in the last six characters, where Stampa and RowSelect
        ' read it.
        CmbTipoApparecchio.Items.Add("(tutti)                                    ALL")
        ' Every code fits in six characters, and ALLNC is the longest at five. A code of seven or
        ' more characters would lose its leading characters when read back.
        CmbTipoApparecchio.Items.Add("Tutti senza i Change                       ALLNC")
        CmbTipoApparecchio.Items.Add("Solo Comma 6                               C6")
        CmbTipoApparecchio.Items.Add("Solo Altri Giochi                          C7")
        CmbTipoApparecchio.Items.Add("Solo Change                                CHA")
        ' An unknown type keeps the designer title "Stampe".
        Select Case TipoStampa
            ' The codes here match the cases in Stampa's Select Case, so adding a print type means
            ' extending both.
            Case "INC" : Me.Text = "Stampa Incassi"
            Case "GUA" : Me.Text = "Stampa Guasti"
            Case "ATT" : Me.Text = "Stampa Attività"
            Case "SPO" : Me.Text = "Stampa Spostamenti"
            Case "VER" : Me.Text = "Stampa Versamenti"
            Case "NOT" : Me.Text = "Stampa Nota Spese"
            Case "FON" : Me.Text = "Stampa Fondi Cassa"
            Case "MOR" : Me.Text = "Stampa Movimenti Ricambi"
            Case "QRC" : Me.Text = "Stampa QrCode"
            Case "LET" : Me.Text = "Stampa Letture"
        End Select
    End Sub
    ''' <summary>
    ''' Fills both filter combos with every company and concessionaire in MyParameters, each list
    ''' headed by an all entry. AttivaStampaIncassi builds its own restricted lists instead and does
    ''' not call this.
    ''' </summary>
    Private Sub BASE_LoadParameters()
        ' Each item ends with its id after at least 30 spaces, so the id can be read back from the
        ' last five characters. Collections are 1-based.
        cmbSocieta.Items.Add("(Tutte)" & StrDup(40, " ") & "0")
        ' With an empty Societa collection the loop does not run, and only the (Tutte) entry
        ' remains.
        For i As Integer = 1 To MyParameters.Societa.Count
            cmbSocieta.Items.Add(MyParameters.Societa(i).NomeSocieta & StrDup(30, " ") & MyParameters.Societa(i).IdSocieta)
        Next
        ' Selecting index 0 leaves SelectedIndex at 0 rather than -1. The incasso routines
        ' therefore take the branch that reads the id from the selected item, which for this entry
        ' is 0.
        cmbSocieta.SelectedIndex = 0

        ' The concessionaire combo is built the same way. Its all entry has 40 spaces before the
        ' 0, so it also reads back as 0.
        CmbConcessionario.Items.Add("(Tutti)" & StrDup(40, " ") & "0")
        For i As Integer = 1 To MyParameters.Concessionari.Count
            CmbConcessionario.Items.Add(MyParameters.Concessionari(i).NomeConcessionario & StrDup(30, " ") & MyParameters.Concessionari(i).IdConcessionario)
        Next
        CmbConcessionario.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Elemento is a 1-based item index, or -1 to print every item of the chosen type.
    ''' </summary>
    Public Sub AttivaStampaGenerica(ByVal lTipoStampa As String, ByVal Elemento As Integer)
        ' TipoStampa and ElementoSelected are stored before Init runs. Init filters the template
        ' list and picks the title from TipoStampa, and the print routines later read
        ' ElementoSelected to choose one item or all of them.
        TipoStampa = lTipoStampa
        ElementoSelected = Elemento
        ' The full company and concessionaire lists are loaded here, unlike in
        ' AttivaStampaIncassi, and before Init.
        BASE_LoadParameters()
        Init()
    End Sub
    ''' <summary>
    ''' The combos are filled only with the companies and concessionaires listed on this locale, not
    ''' the full parameter lists.
    ''' </summary>
    Public Sub AttivaStampaIncassi(ByRef CurLocale As md_clsLocale)
        ' The print type is fixed to INC, so only collection templates are listed and Stampa takes
        ' its INC branch.
        TipoStampa = "INC"
        Dim i As Integer, strResult As String
        Dim lscelta As String = ""
        ' The locale's Index becomes ElementoSelected, which Stampa uses as the key into
        ' MyJobLocali. A non-negative value sends it to the single-locale receipt, while -1 would
        ' select the all-locales list instead.
        ElementoSelected = CurLocale.Index

        cmbSocieta.Items.Add("(Tutte)" & StrDup(40, " ") & "0")
        ' SocietaIds is a comma-separated id list.
        lscelta = "," & CurLocale.SocietaIds & ","
        ' Only companies whose id appears in the locale's list are added. They appear in the order
        ' of MyParameters.Societa, not the order of SocietaIds.
        For i = 1 To MyParameters.Societa.Count
            ' Both the list and the probe are wrapped in commas so an id only matches as a whole
            ' token. For example, ",12,3," contains ",3," but not ",1,".
            If InStr(lscelta, "," & MyParameters.Societa(i).IdSocieta & ",") > 0 Then
                cmbSocieta.Items.Add(MyParameters.Societa(i).NomeSocieta & StrDup(30, " ") & MyParameters.Societa(i).IdSocieta)
            End If
        Next

        ' Two items means "(Tutte)" plus exactly one company, so that company is preselected. With
        ' none or several, the choice stays on "(Tutte)".
        If cmbSocieta.Items.Count = 2 Then
            ' Index 1 is the only company, so its id becomes the company filter in
            ' CreateStampa_Incassi.
            cmbSocieta.SelectedIndex = 1
        Else
            ' Index 0 is the all entry. When no company of the locale matched, it is the only
            ' item.
            cmbSocieta.SelectedIndex = 0
        End If

        ' The concessionaire list is filtered the same way, using the comma-wrapped
        ' ConcessionariIds.
        lscelta = "," & CurLocale.ConcessionariIds & ","
        CmbConcessionario.Items.Add("(Tutti)" & StrDup(40, " ") & "0")
        For i = 1 To MyParameters.Concessionari.Count
            If InStr(lscelta, "," & MyParameters.Concessionari(i).IdConcessionario & ",") > 0 Then
                CmbConcessionario.Items.Add(MyParameters.Concessionari(i).NomeConcessionario & StrDup(30, " ") & MyParameters.Concessionari(i).IdConcessionario)
            End If
        Next
        ' Unlike the company combo, the concessionaire always starts on (Tutti), even when the
        ' locale has only one. CreateStampa_Incassi therefore applies no concessionaire filter
        ' until the user picks one.
        CmbConcessionario.SelectedIndex = 0
        ' BASE_LoadParameters is not called, so the combos keep only the locale's own companies
        ' and concessionaires when Init runs.
        Init()
    End Sub


    ''' <summary>
    ''' Stores the only-collected checkbox as 1 or 0 before closing the form, so the next Init
    ''' restores it.
    ''' </summary>
    Private Sub MnuBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuBack.Click
        ' A Byte holds the 0 or 1 written to StampaSoloIncassati. A stored value of 2 still ticks
        ' the box in Init; leaving it ticked then gives tmpInt 1, which differs from 2, so the
        ' setting is rewritten as 1.
        Dim tmpInt As Byte = 0
        If ChkIncasso.Checked Then tmpInt = 1
        ' The settings file is rewritten only when the box no longer matches the stored value.
        If tmpInt <> MyLocalSettings.StampaSoloIncassati Then
            ' The value is stored before saveFileIni is called, so the saved file holds the new
            ' value.
            MyLocalSettings.StampaSoloIncassati = tmpInt
            MyLocalSettings.saveFileIni()
        End If
        ' The form closes whether or not the settings were saved.
        Me.Close()
    End Sub

    ''' <summary>
    ''' These are header fields common to every print type. All are written at row 0, sub-row 0.
    ''' </summary>
    Private Sub CreateStampa_Generale()
        ' The print number is drawn only while it is zero. Later prints from the same loaded
        ' template keep the number already assigned, unless something resets it.
        If CurTemplate.PrgressivoStampa = 0 Then CurTemplate.PrgressivoStampa = MyLocalSettings.getNextScontrino
        ' The three time fields come from separate reads of Date.Now. Dates use a two-digit day
        ' and month with a four-digit year, and times use 24-hour hours and minutes.
        CurTemplate.AddData("ESDATA", Format$(Date.Now, "dd/MM/yyyy"), 0, 0)
        CurTemplate.AddData("ESDATAORA", Format$(Date.Now, "dd/MM/yyyy HH:mm"), 0, 0)
        CurTemplate.AddData("ESORA", Format$(Date.Now, "HH:mm"), 0, 0)
        ' The serial and collector name come straight from local settings. Only the vehicle plate
        ' below needs a lookup that can fail, so it alone is guarded.
        CurTemplate.AddData("EGSERIAL", MyLocalSettings.Seriale, 0, 0)
        CurTemplate.AddData("EGCODESA", MyLocalSettings.CurEsattoreNome, 0, 0)
        CurTemplate.AddData("EGNOMESA", MyLocalSettings.CurEsattoreNome, 0, 0)
        ' The print number drawn above goes into the header. Stampa reuses it in the spool file
        ' name and the trace entry.
        CurTemplate.AddData("EGPROGPRN", CurTemplate.PrgressivoStampa, 0, 0)
        Try
            ' The vehicle is keyed as "A" plus its code. If the vehicle is unknown, or the lookup
            ' throws, the plate prints as "-".
            If MyParameters.Automezzi.KeyExist("A" & MyLocalSettings.CurAutomezzo) Then
                ' The plate is read with the same key that KeyExist tested.
                CurTemplate.AddData("EGAUTO", MyParameters.Automezzi("A" & MyLocalSettings.CurAutomezzo).Targa, 0, 0)
            Else
                CurTemplate.AddData("EGAUTO", "-", 0, 0)
            End If
        Catch ex As Exception
            CurTemplate.AddData("EGAUTO", "-", 0, 0)
        End Try
    End Sub
    ''' <summary>
    ''' Lists spare-part movements one per row, either the single selected item or the whole
    ''' MyJobRicambiMove collection.
    ''' </summary>
    Private Sub CreateStampa_MovimentiRicambio()
        Dim O As md_clsRicambioMovimento
        Dim i As Integer
        Dim stRow As Integer
        Dim EnRow As Integer
        ' Riga is not set explicitly, but as a local Integer it starts at 0. The first item
        ' therefore goes to row 0, while the collection itself is read from index 1.
        Dim Riga As Integer
        ' Any ElementoSelected of 0 or more is taken as a single 1-based index. Both bounds are
        ' set to it, so the loop runs once.
        If ElementoSelected > -1 Then
            stRow = ElementoSelected
            EnRow = ElementoSelected
        Else
            stRow = 1
            ' With an empty collection the loop from 1 to 0 does not run. CreatePrint still merges
            ' a page that holds only the common header fields.
            EnRow = MyJobRicambiMove.Count
        End If
        For i = stRow To EnRow
            O = MyJobRicambiMove.Item(i)
            CurTemplate.AddData("MRIDATA", MAIN_FormatData(O.DataOra), Riga, 0)
            CurTemplate.AddData("MRIPROV", O.CodiceProvenienza, Riga, 0)
            CurTemplate.AddData("MRIDEST", O.CodiceDestinazione, Riga, 0)
            CurTemplate.AddData("MRIRIC", O.CodiceRicambio, Riga, 0)
            ' Quantity and movement type go in as stored, without the formatting applied to the
            ' date.
            CurTemplate.AddData("MRIQTA", O.Quantita, Riga, 0)
            CurTemplate.AddData("MRITP", O.TipoMovimento, Riga, 0)
            Riga = Riga + 1
        Next
        MyLocalSettings.Logger.WriteLog("Print movimento ricambio: data loaded for printing")
        ' CreatePrint runs after every row is added. Stampa relies on it having run before
        ' SaveSpool and GetText, which it calls next.
        CurTemplate.CreatePrint()
        MyLocalSettings.Logger.WriteLog("Print movimento ricambio: merge complete")
    End Sub
    ''' <summary>
    ''' Shared by the VER, FON and NOT prints. Stampa first sets MovimentoTipo to V, P or S, and
    ''' that value chooses both the rows and the totals.
    ''' </summary>
    Private Sub CreateStampa_Movimenti()
        Dim O As md_clsMovimento
        Dim i As Integer
        Dim stRow As Integer
        Dim EnRow As Integer
        Dim Riga As Integer
        ' A negative ElementoSelected means every item, 1 to Count. Otherwise only that 1-based
        ' item is printed. If that single item is of another type, no rows are added.
        If ElementoSelected > -1 Then
            stRow = ElementoSelected
            EnRow = ElementoSelected
        Else
            stRow = 1
            EnRow = MyJobMovimenti.Count
        End If
        For i = stRow To EnRow
            ' The cash-fund type "P" also takes rows of type "U". Riga advances only for kept
            ' rows, so the printed rows stay contiguous even when other types are interleaved.
            If MyJobMovimenti.Item(i).Tipo = MovimentoTipo Or (MovimentoTipo = "P" And MyJobMovimenti.Item(i).Tipo = "U") Then
                ' For example, with MovimentoTipo P and items of types P, V and U, the P item goes
                ' to row 0, the V item is skipped and the U item goes to row 1.
                O = MyJobMovimenti.Item(i)
                CurTemplate.AddData("MOVDATA", MAIN_FormatData(O.Data), Riga, 0)
                ' An IdLocale of 0 marks a movement with no locale and prints an empty cell. Any
                ' other id is looked up in MyLocaliLst under the key L followed by the id.
                If O.IdLocale <> 0 Then
                    CurTemplate.AddData("MOVLOC", MyLocaliLst.Item("L" & O.IdLocale).Nome, Riga, 0)
                Else
                    CurTemplate.AddData("MOVLOC", "", Riga, 0)
                End If
                ' The cause text is found from the cause id together with the movement's own Tipo,
                ' so a U row kept under P is looked up as type U.
                CurTemplate.AddData("MOVCAU", MyParameters.Causali.Find(O.IdCausale, O.Tipo), Riga, 0)
                CurTemplate.AddData("MOVPRO", O.Progressivo, Riga, 0)
                CurTemplate.AddData("MOVTXT", O.Descrizione, Riga, 0)
                CurTemplate.AddData("MOVRIF", O.Riferimento, Riga, 0)
                ' Only the amount uses FormatCurrency, which adds the regional currency symbol.
                ' The total below uses FormatNumber, so it prints without the symbol.
                CurTemplate.AddData("MOVIMP", FormatCurrency(O.Importo, 2), Riga, 0)
                Riga = Riga + 1
            End If
        Next
        ' The total and count are asked of the whole collection for MovimentoTipo and do not
        ' depend on the rows the loop kept. A single-item print therefore still shows the totals
        ' for every movement of that type.
        CurTemplate.AddData("MOVTOT", FormatNumber(MyJobMovimenti.Totale(MovimentoTipo), 2), 0, 0)
        CurTemplate.AddData("MOVNUM", CStr(MyJobMovimenti.CountTipo(MovimentoTipo)), 0, 0)
        MyLocalSettings.Logger.WriteLog("Print Movimenti: data loaded for printing [" & MovimentoTipo & "]")
        CurTemplate.CreatePrint()
        MyLocalSettings.Logger.WriteLog("Print Movimenti: merge complete")
    End Sub
    ''' <summary>
    ''' Lists QR code records one per row, with the same single-or-all selection as the other list
    ''' prints.
    ''' </summary>
    Private Sub CreateStampa_QrCode()
        Dim O As md_clsQrCode
        Dim i As Integer
        Dim stRow As Integer
        Dim EnRow As Integer
        Dim Riga As Integer
        If ElementoSelected > -1 Then
            stRow = ElementoSelected
            EnRow = ElementoSelected
        Else
            stRow = 1
            EnRow = MyJobQrCode.Count
        End If
        For i = stRow To EnRow
            O = MyJobQrCode.Item(i)
            ' Read is called on each item before its fields are taken, so the values written below
            ' are those present after that call.
            O.Read()
            CurTemplate.AddData("QRCDATA", MAIN_FormatData(O.Data), Riga, 0)
            CurTemplate.AddData("QRCTIPO", O.Tipo, Riga, 0)
            CurTemplate.AddData("QRCIDE", O.Identificativo, Riga, 0)
            ' The two counters go in as they are, without number formatting.
            CurTemplate.AddData("QRCCN1", O.ContatoreIN, Riga, 0)
            CurTemplate.AddData("QRCCN2", O.ContatoreOUT, Riga, 0)
            Riga = Riga + 1
        Next
        MyLocalSettings.Logger.WriteLog("Print QrCode: data loaded for printing")
        CurTemplate.CreatePrint()
        MyLocalSettings.Logger.WriteLog("Print QrCode: merge complete")
    End Sub
    ''' <summary>
    ''' Lists meter readings from MyJobLetture one per row, using the same single-or-all range.
    ''' </summary>
    Private Sub CreateStampa_Letture()
        Dim O As md_clsLettura
        Dim i As Integer
        Dim stRow As Integer
        Dim EnRow As Integer
        Dim Riga As Integer
        If ElementoSelected > -1 Then
            stRow = ElementoSelected
            EnRow = ElementoSelected
        Else
            stRow = 1
            EnRow = MyJobLetture.Count
        End If
        For i = stRow To EnRow
            O = MyJobLetture.Item(i)
            ' Only the reading date is formatted. Type, identifier and the two totals go in as
            ' stored.
            CurTemplate.AddData("LETTDATA", MAIN_FormatData(O.DataLettura), Riga, 0)
            CurTemplate.AddData("LETTTIPO", O.Tipo, Riga, 0)
            CurTemplate.AddData("LETIDE", O.Identificativo, Riga, 0)
            CurTemplate.AddData("LETCN1", O.CNTOTIN, Riga, 0)
            CurTemplate.AddData("LETCN2", O.CNTOTOUT, Riga, 0)
            Riga = Riga + 1
        Next
        MyLocalSettings.Logger.WriteLog("Print Leture: data loaded for printing")
        CurTemplate.CreatePrint()
        MyLocalSettings.Logger.WriteLog("Print Leture: merge complete")
    End Sub
    ''' <summary>
    ''' Lists machine moves from MyJobMove one per row, together with their counters and hopper
    ''' balances.
    ''' </summary>
    Private Sub CreateStampa_Spostamento()
        Dim lSpo As md_clsSpostamento
        Dim i As Integer
        Dim stRow As Integer
        Dim EnRow As Integer
        Dim Riga As Integer
        If ElementoSelected > -1 Then
            stRow = ElementoSelected
            EnRow = ElementoSelected
        Else
            stRow = 1
            EnRow = MyJobMove.Count
        End If
        For i = stRow To EnRow
            lSpo = MyJobMove.Item(i)
            CurTemplate.AddData("SPOPRO", lSpo.Progressivo, Riga, 0)
            ' The planned date uses the date-only format, while the actual move time uses the
            ' date-and-time format.
            CurTemplate.AddData("SPODATAP", MAIN_FormatData(lSpo.DataPianificazione), Riga, 0)
            CurTemplate.AddData("SPODATAE", MAIN_FormatDataOra(lSpo.DataOraMovimento), Riga, 0)
            CurTemplate.AddData("SPODTIPO", lSpo.TipoText, Riga, 0)
            CurTemplate.AddData("SPODEST", lSpo.DestinazioneText, Riga, 0)
            CurTemplate.AddData("SPOPROV", lSpo.ProvenienzaText, Riga, 0)
            CurTemplate.AddData("SPOMAC", lSpo.ApparecchioText, Riga, 0)
            CurTemplate.AddData("SPONOTE", lSpo.Note, Riga, 0)
            ' Duration is passed without formatting.
            CurTemplate.AddData("SPODUR", lSpo.Durata, Riga, 0)
            ' The counter tags are written only when the counters exist, so a move with fewer than
            ' two leaves those cells unset.
            If lSpo.Contatori.Count > 0 Then CurTemplate.AddData("SPOCN1", lSpo.Contatori(1).cnNew, Riga, 0)
            If lSpo.Contatori.Count > 1 Then CurTemplate.AddData("SPOCN2", lSpo.Contatori(2).cnNew, Riga, 0)
            ' The total hopper balance is HS plus HL. For example, 40.00 + 15.50 gives "55.50".
            CurTemplate.AddData("SPOHOPSAL", FormatNumber(lSpo.ContatoriHopper.Saldo("HS") + lSpo.ContatoriHopper.Saldo("HL"), 2), Riga, 0)
            ' The two hopper parts are also written separately, each formatted to two decimals.
            CurTemplate.AddData("SPOHOPSALS", FormatNumber(lSpo.ContatoriHopper.Saldo("HS"), 2), Riga, 0)
            CurTemplate.AddData("SPOHOPSALL", FormatNumber(lSpo.ContatoriHopper.Saldo("HL"), 2), Riga, 0)
            Riga = Riga + 1
        Next
        MyLocalSettings.Logger.WriteLog("Print Spostamento: data loaded for printing")
        CurTemplate.CreatePrint()
        MyLocalSettings.Logger.WriteLog("Print Spostamento: merge complete")
    End Sub
    ''' <summary>
    ''' Lists activities from MyJobAttivita one per row.
    ''' </summary>
    Private Sub CreateStampa_Attivita()
        Dim lAtt As md_clsAttivita
        Dim i As Integer
        Dim stRow As Integer
        Dim EnRow As Integer
        Dim Riga As Integer
        If ElementoSelected > -1 Then
            stRow = ElementoSelected
            EnRow = ElementoSelected
        Else
            stRow = 1
            EnRow = MyJobAttivita.Count
        End If
        For i = stRow To EnRow
            lAtt = MyJobAttivita.Item(i)
            ' The locale name comes from MyLocaliLst, while the machine description below comes
            ' from MyJobLocali. The activity's locale id must therefore be a key in both
            ' collections.
            CurTemplate.AddData("ATTLOC", MyLocaliLst.Item("L" & lAtt.Idlocale).Nome, Riga, 0)
            CurTemplate.AddData("ATTPRO", lAtt.Progressivo, Riga, 0)
            CurTemplate.AddData("ATTDATA", MAIN_FormatDataOra(lAtt.DataOra), Riga, 0)
            ' The machine is found within its locale by its id and type.
            CurTemplate.AddData("ATTAPP", MyJobLocali.Item("L" & lAtt.Idlocale).Apparecchi.Find(lAtt.ApparecchioId, lAtt.ApparecchioTipo), Riga, 0)
            CurTemplate.AddData("ATTTXT", lAtt.Descrizione, Riga, 0)
            CurTemplate.AddData("ATTTIME", lAtt.TempoImpiegato, Riga, 0)
            ' The cause is looked up with the fixed type ATT, not with a type stored on the
            ' activity.
            CurTemplate.AddData("ATTCAU", MyParameters.Causali.Find(lAtt.IdCausale, "ATT"), Riga, 0)
            Riga = Riga + 1
        Next
        MyLocalSettings.Logger.WriteLog("Print Attivita: data loaded for printing")
        CurTemplate.CreatePrint()
        MyLocalSettings.Logger.WriteLog("Print Attivita: merge complete")
    End Sub
    ''' <summary>
    ''' Lists faults from MyJobGuasti one per row, with the same two locale lookups as the activity
    ''' print.
    ''' </summary>
    Private Sub CreateStampa_Guasti()
        Dim lGuas As md_clsGuasto
        Dim i As Integer
        Dim stRow As Integer
        Dim EnRow As Integer
        Dim Riga As Integer
        If ElementoSelected > -1 Then
            stRow = ElementoSelected
            EnRow = ElementoSelected
        Else
            stRow = 1
            EnRow = MyJobGuasti.Count
        End If
        For i = stRow To EnRow
            lGuas = MyJobGuasti.Item(i)
            CurTemplate.AddData("GUALOC", MyLocaliLst.Item("L" & lGuas.IdLocale).Nome, Riga, 0)
            CurTemplate.AddData("GUAPRO", lGuas.Progressivo, Riga, 0)
            ' Opening and closing times both use the date-and-time format.
            CurTemplate.AddData("GUAAPE", MAIN_FormatDataOra(lGuas.DataOraApertura), Riga, 0)
            CurTemplate.AddData("GUACLO", MAIN_FormatDataOra(lGuas.DataOraChiusura), Riga, 0)
            CurTemplate.AddData("GUASTATUS", lGuas.StatoGuasto, Riga, 0)
            CurTemplate.AddData("GUASTAMA", lGuas.StatoMacchinaText, Riga, 0)
            ' Here the machine is found through FindByCat, by id and category, rather than by id
            ' and type as in the activity print.
            CurTemplate.AddData("GUASTAWP", MyJobLocali.Item("L" & lGuas.IdLocale).Apparecchi.FindByCat(lGuas.ApparecchioId, lGuas.ApparecchioCategoria), Riga, 0)
            CurTemplate.AddData("GUATXT", lGuas.Descrizione, Riga, 0)
            CurTemplate.AddData("GUANOTE", lGuas.NoteIntervento, Riga, 0)
            CurTemplate.AddData("GUARIF", lGuas.RiferimentoTK, Riga, 0)
            CurTemplate.AddData("GUALIV", lGuas.LivelloUrgenza, Riga, 0)
            Riga = Riga + 1
        Next
        MyLocalSettings.Logger.WriteLog("Print Guasti: data loaded for printing")
        CurTemplate.CreatePrint()
        MyLocalSettings.Logger.WriteLog("Print Guasti: merge complete")
    End Sub
    ''' <summary>
    ''' Builds the collection receipt for one locale. Header fields go to row 0, each machine that
    ''' passes the filters gets its own row with counter and change lines as sub-rows, and the
    ''' locale totals go back on row 0.
    ''' </summary>
    Private Sub CreateStampa_Incassi(ByRef MyLocale As md_clsLocale)
        Dim j As Integer, k As Integer
        Dim IdSocieta As Long = 0
        Dim IdConcessionario As Long = 0
        ' CntApp is one more than the next free row. Each kept machine writes to row CntApp - 1,
        ' and CntApp then advances.
        Dim CntApp As Integer
        CntApp = 1
        ' FilterText was set by Stampa from the machine-type combo just before this call.
        MyLocalSettings.Logger.WriteLog("Print incassi: start merge incassi specifici [" & CurTemplate.FilterText & "]")
        ' The combo normally has a selection here, because both Attiva routines select an item.
        ' The Else branch covers a combo left with no selection.
        If cmbSocieta.SelectedIndex > -1 Then
            ' The company id is read from the last five characters of the item, so ids must stay
            ' within five digits. For example, "Alfa" followed by 30 spaces and "123" gives "
            ' 123", which is trimmed to "123", giving the key "S123". The "(Tutte)" item yields
            ' "0" and so looks up "S0".
            Dim GenDett As md_clsSocieta = MyParameters.Societa("S" & Trim(Strings.Right(cmbSocieta.SelectedItem, 5)))
            ' Company header fields share row 0, sub-row 0 with the locale header written further
            ' down.
            CurTemplate.AddData("SOCNAME", GenDett.NomeSocieta, 0, 0)
            CurTemplate.AddData("SOCIND", GenDett.Indirizzo, 0, 0)
            CurTemplate.AddData("SOCLOCA", GenDett.Localita, 0, 0)
            CurTemplate.AddData("SOCPI", GenDett.PI, 0, 0)
            ' IdSocieta drives the machine filter and every company-filtered total below. It is
            ' left at 0 only in the Else branch.
            IdSocieta = GenDett.IdSocieta
        Else
            'stampa societa copertura
            Dim GenDett As md_clsSocieta = MyParameters.Societa("S" & MyLocale.IdSocieta)
            CurTemplate.AddData("SOCNAME", GenDett.NomeSocieta, 0, 0)
            CurTemplate.AddData("SOCIND", GenDett.Indirizzo, 0, 0)
            CurTemplate.AddData("SOCLOCA", GenDett.Localita, 0, 0)
            CurTemplate.AddData("SOCPI", GenDett.PI, 0, 0)
        End If

        ' Unlike the company combo, index 0 ("(Tutti)") is skipped here. IdConcessionario then
        ' stays 0, which disables the concessionaire part of the filter below, and the CONC tags
        ' are not filled.
        If CmbConcessionario.SelectedIndex > 0 Then
            ' The concessionaire id is read the same way as the company id, from the last five
            ' characters, and is prefixed with C.
            Dim GenDett As md_clsConcessionario = MyParameters.Concessionari("C" & Trim(Strings.Right(CmbConcessionario.SelectedItem, 5)))
            IdConcessionario = GenDett.IdConcessionario
            CurTemplate.AddData("CONCNAME", GenDett.NomeConcessionario, 0, 0)
            CurTemplate.AddData("CONCMAC", GenDett.Macro, 0, 0)
            CurTemplate.AddData("CONCIND", GenDett.Indirizzo, 0, 0)
            CurTemplate.AddData("CONCGIG", GenDett.CIG, 0, 0)
            CurTemplate.AddData("CONCPI", GenDett.PI, 0, 0)
        End If

        ' All locale header fields go to row 0, sub-row 0.
        CurTemplate.AddData("BCLOC", MyLocale.GetBarCode, 0, 0)
        CurTemplate.AddData("LOCNAME", MyLocale.Nome, 0, 0)
        CurTemplate.AddData("LOCDEN", MyLocale.Denominazione, 0, 0)
        CurTemplate.AddData("LOCIND", MyLocale.Indirizzo, 0, 0)
        CurTemplate.AddData("LOCLOC", MyLocale.Localita, 0, 0)
        CurTemplate.AddData("LOCINDF", MyLocale.IndirizzoFiscale, 0, 0)
        CurTemplate.AddData("LOCLOCF", MyLocale.LocalitaFiscale, 0, 0)
        CurTemplate.AddData("LOCCAP", MyLocale.CAP, 0, 0)
        CurTemplate.AddData("LOCPRO", MyLocale.Provincia, 0, 0)
        CurTemplate.AddData("LOCPI", MyLocale.PI, 0, 0)
        CurTemplate.AddData("LOCIBAN", MyLocale.IBAN, 0, 0)
        CurTemplate.AddData("LOCZON", MyLocale.Zona, 0, 0)
        CurTemplate.AddData("LOCINCGG", MyLocale.GiorniDaUltimoIncasso, 0, 0)
        CurTemplate.AddData("LOCVESE", MyLocale.VESE, 0, 0)
        CurTemplate.AddData("LOCEMAIL", MyLocale.Email, 0, 0)
        CurTemplate.AddData("LOCCHIU", MyLocale.Chiusura, 0, 0)
        ' Percentages are joined with a space and a percent sign, with no rounding applied here.
        CurTemplate.AddData("LOCPERCHOP", MyLocale.PercentualeHopper & " %", 0, 0)
        CurTemplate.AddData("LOCPERCC6", MyLocale.PercentualeC6 & " %", 0, 0)
        CurTemplate.AddData("LOCPERCALT", MyLocale.PercentualeAltri & " %", 0, 0)
        CurTemplate.AddData("LOCPERCTP", MyLocale.ModoDivisioneText, 0, 0)
        CurTemplate.AddData("LOCPERCRET", MyLocale.PercentualeRete & " %", 0, 0)
        ' LOCSOC names the locale's own company, even when a different company is chosen in the
        ' combo.
        CurTemplate.AddData("LOCSOC", MyParameters.Societa("S" & MyLocale.IdSocieta).NomeSocieta, 0, 0)
        CurTemplate.AddData("LOCAGE", MyParameters.Agenti("A" & MyLocale.IdAgente).NomeAgente, 0, 0)

        ' Machines are visited in collection order from index 1, and rows are created only for
        ' those that pass the test.
        For j = 1 To MyLocale.Apparecchi.Count
            ' A machine is kept only if all of these hold: its company matches, or no company is
            ' chosen (0); its concessionaire matches, or none is chosen (0); the "only collected"
            ' box is off or StatoAttivita is non-empty; TipoIncasso is not negative; and it passes
            ' the type filter. CntApp counts kept machines only, so their row indexes stay
            ' contiguous from 0.
            If ((MyLocale.Apparecchi.Item(j).IdSocieta = IdSocieta) Or IdSocieta = 0) And ((MyLocale.Apparecchi.Item(j).IdConcessionario = IdConcessionario) Or IdConcessionario = 0) And ((ChkIncasso.Checked = False) Or (MyLocale.Apparecchi.Item(j).StatoAttivita <> "")) And MyLocale.Apparecchi.Item(j).TipoIncasso > -1 And MyLocale.Apparecchi.Item(j).TipoStampa(CurTemplate.FilterText) Then
                ' Every field of a kept machine uses row CntApp - 1 and sub-row 0, so the first
                ' kept machine lands on row 0.
                CurTemplate.AddData("APPETICHE", MyLocale.Apparecchi.Item(j).Etichetta, CntApp - 1, 0)
                CurTemplate.AddData("APPENOME", MyLocale.Apparecchi.Item(j).Nome, CntApp - 1, 0)
                CurTemplate.AddData("APPECODE", MyLocale.Apparecchi.Item(j).Codice, CntApp - 1, 0)
                CurTemplate.AddData("APPDTINS", MAIN_FormatData(MyLocale.Apparecchi.Item(j).DataInstallazione), CntApp - 1, 0)
                CurTemplate.AddData("APPDTUINC", MAIN_FormatData(MyLocale.Apparecchi.Item(j).DataUltimoIncasso), CntApp - 1, 0)
                CurTemplate.AddData("APPDTLET", MAIN_FormatData(MyLocale.Apparecchi.Item(j).DataLetturaConcessionario), CntApp - 1, 0)
                CurTemplate.AddData("APPIDE", MyLocale.Apparecchi.Item(j).Identificativo, CntApp - 1, 0)
                CurTemplate.AddData("APPCAT", MyLocale.Apparecchi.Item(j).Categoria, CntApp - 1, 0)
                CurTemplate.AddData("APPCOMMA", MyLocale.Apparecchi.Item(j).CommaText, CntApp - 1, 0)
                CurTemplate.AddData("APPTIPOINC", MyLocale.Apparecchi.Item(j).TipoIncassoText, CntApp - 1, 0)
                ' Company, associate and concessionaire names are looked up for each machine,
                ' using the keys S, A and C followed by the machine's own ids.
                CurTemplate.AddData("APPSOC", MyParameters.Societa("S" & MyLocale.Apparecchi.Item(j).IdSocieta).NomeSocieta, CntApp - 1, 0)
                CurTemplate.AddData("APPASSO", MyParameters.Associati("A" & MyLocale.Apparecchi.Item(j).IdAssociato).NomeAssociato, CntApp - 1, 0)
                CurTemplate.AddData("APPCONCEN", MyParameters.Concessionari("C" & MyLocale.Apparecchi.Item(j).IdConcessionario).NomeConcessionario, CntApp - 1, 0)
                CurTemplate.AddData("APPCONCEM", MyParameters.Concessionari("C" & MyLocale.Apparecchi.Item(j).IdConcessionario).Macro, CntApp - 1, 0)
                CurTemplate.AddData("APPPERTAX", MyLocale.Apparecchi.Item(j).PercTassePreu & " %", CntApp - 1, 0)
                CurTemplate.AddData("APPPERAAM", MyLocale.Apparecchi.Item(j).PercTasseAAMS & " %", CntApp - 1, 0)
                CurTemplate.AddData("APPPERVIN", MyLocale.Apparecchi.Item(j).PercDivisioneText, CntApp - 1, 0)
                CurTemplate.AddData("APPRETEINF", MyLocale.Apparecchi.Item(j).TipoReteText, CntApp - 1, 0)
                CurTemplate.AddData("APPPERHOP", MyLocale.Apparecchi.Item(j).PercHopper & " %", CntApp - 1, 0)

                CurTemplate.AddData("APPDTINC", MAIN_FormatData(MyLocale.Apparecchi.Item(j).DataIncasso), CntApp - 1, 0)
                CurTemplate.AddData("APPGGINC", MyLocale.Apparecchi.Item(j).GiorniDaUltimoIncassoText, CntApp - 1, 0)
                CurTemplate.AddData("APPPROINC", MyLocale.Apparecchi.Item(j).Progressivo, CntApp - 1, 0)
                ' Flag fields go through MAIN_ByteToString rather than being printed as raw
                ' numbers.
                CurTemplate.AddData("APPIMPCON", MAIN_ByteToString(MyLocale.Apparecchi.Item(j).NoConteggio), CntApp - 1, 0)
                CurTemplate.AddData("APPLETTAUT", MAIN_ByteToString(MyLocale.Apparecchi.Item(j).LetturaAutomatica), CntApp - 1, 0)


                ' Money values are formatted to two decimals with FormatNumber, so the output
                ' follows the regional grouping and decimal separators.
                CurTemplate.AddData("APPINC", FormatNumber(MyLocale.Apparecchi.Item(j).Incasso, 2), CntApp - 1, 0)
                CurTemplate.AddData("APPINCT", FormatNumber(MyLocale.Apparecchi.Item(j).IncassoConScarto, 2), CntApp - 1, 0)
                CurTemplate.AddData("APPUTILE", FormatNumber(MyLocale.Apparecchi.Item(j).Utile, 2), CntApp - 1, 0)
                CurTemplate.AddData("APPTOTE", FormatNumber(MyLocale.Apparecchi.Item(j).TotEntrate, 2), CntApp - 1, 0)
                CurTemplate.AddData("APPTOTU", FormatNumber(MyLocale.Apparecchi.Item(j).TotUscite, 2), CntApp - 1, 0)
                CurTemplate.AddData("APPSCARTO", FormatNumber(MyLocale.Apparecchi.Item(j).Scarto, 2), CntApp - 1, 0)
                CurTemplate.AddData("APPTPSCARTO", MyLocale.Apparecchi.Item(j).TipoScarto, CntApp - 1, 0)
                CurTemplate.AddData("APPBONUS", FormatNumber(MyLocale.Apparecchi.Item(j).Bonus, 2), CntApp - 1, 0)
                CurTemplate.AddData("APPPREU", FormatNumber(MyLocale.Apparecchi.Item(j).Tasse, 2), CntApp - 1, 0)
                CurTemplate.AddData("APPAAMS", FormatNumber(MyLocale.Apparecchi.Item(j).AAMS, 2), CntApp - 1, 0)
                CurTemplate.AddData("APPRETE", FormatNumber(MyLocale.Apparecchi.Item(j).Rete, 2), CntApp - 1, 0)
                ' Total charges are Tasse + AAMS + Rete. For example, 12.50 + 1.00 + 0.50 gives
                ' "14.00".
                CurTemplate.AddData("APPTAXA", FormatNumber(MyLocale.Apparecchi.Item(j).Tasse + MyLocale.Apparecchi.Item(j).AAMS + MyLocale.Apparecchi.Item(j).Rete, 2), CntApp - 1, 0)
                CurTemplate.AddData("APPCASTE", FormatNumber(MyLocale.Apparecchi.Item(j).CassettoTeorico, 2), CntApp - 1, 0)
                CurTemplate.AddData("APPPEREFVI", FormatNumber(MyLocale.Apparecchi.Item(j).PercentualeVincita, 2), CntApp - 1, 0)
                CurTemplate.AddData("APPDISC", FormatNumber(MyLocale.Apparecchi.Item(j).DisplayCassetto, 2), CntApp - 1, 0)
                CurTemplate.AddData("APPDISH", FormatNumber(MyLocale.Apparecchi.Item(j).DisplaySaldoHopper, 2), CntApp - 1, 0)

                ' The shares for company, locale and collector are read from the machine as they
                ' are. None of them is derived here.
                CurTemplate.AddData("APPTOTSOC", FormatNumber(MyLocale.Apparecchi.Item(j).ParteSocieta, 2), CntApp - 1, 0)
                CurTemplate.AddData("APPTOTLOC", FormatNumber(MyLocale.Apparecchi.Item(j).ParteLocale, 2), CntApp - 1, 0)
                CurTemplate.AddData("APPTOTESA", FormatNumber(MyLocale.Apparecchi.Item(j).QuotaEsattore, 2), CntApp - 1, 0)

                ' The machine's advance totals are read separately for the three kinds P, U and N.
                CurTemplate.AddData("APPACCP", FormatNumber(MyLocale.Apparecchi.Item(j).Acconti.Totale("P"), 2), CntApp - 1, 0)
                CurTemplate.AddData("APPACCU", FormatNumber(MyLocale.Apparecchi.Item(j).Acconti.Totale("U"), 2), CntApp - 1, 0)
                CurTemplate.AddData("APPACCN", FormatNumber(MyLocale.Apparecchi.Item(j).Acconti.Totale("N"), 2), CntApp - 1, 0)

                CurTemplate.AddData("APPHOPSAG", FormatNumber(MyLocale.Apparecchi.Item(j).HopperSaldoCorrente, 2), CntApp - 1, 0)
                CurTemplate.AddData("APPHOPSAS", FormatNumber(MyLocale.Apparecchi.Item(j).HopperSaldoSoc, 2), CntApp - 1, 0)
                CurTemplate.AddData("APPHOPSAL", FormatNumber(MyLocale.Apparecchi.Item(j).HopperSaldoLoc, 2), CntApp - 1, 0)
                CurTemplate.AddData("APPHOPSAGA", FormatNumber(MyLocale.Apparecchi.Item(j).HopperSaldoAggiornato, 2), CntApp - 1, 0)
                CurTemplate.AddData("APPHOPSASA", FormatNumber(MyLocale.Apparecchi.Item(j).HopperSaldoAggiornatoSoc, 2), CntApp - 1, 0)
                CurTemplate.AddData("APPHOPSALA", FormatNumber(MyLocale.Apparecchi.Item(j).HopperSaldoAggiornatoLoc, 2), CntApp - 1, 0)
                CurTemplate.AddData("APPHOPREFT", FormatNumber(MyLocale.Apparecchi.Item(j).RefillTotale, 2), CntApp - 1, 0)
                CurTemplate.AddData("APPHOPREFS", FormatNumber(MyLocale.Apparecchi.Item(j).RefillSocieta, 2), CntApp - 1, 0)
                CurTemplate.AddData("APPHOPREFL", FormatNumber(MyLocale.Apparecchi.Item(j).RefillLocale, 2), CntApp - 1, 0)
                CurTemplate.AddData("APPHOPREFR", FormatNumber(MyLocale.Apparecchi.Item(j).RefillRimborsati, 2), CntApp - 1, 0)

                ' The hopper flags use the same byte-to-text conversion as the earlier flags.
                CurTemplate.AddData("APPHOPCON", MAIN_ByteToString(MyLocale.Apparecchi.Item(j).HopperContato), CntApp - 1, 0)
                CurTemplate.AddData("APPHOPCHI", MAIN_ByteToString(MyLocale.Apparecchi.Item(j).HopperChiuso), CntApp - 1, 0)

                ' Counter k is shown as sub-row k-1 of the machine's row. Contatori must hold at
                ' least TipoIncassoNumContatori items, because it is indexed up to that count.
                For k = 1 To MyLocale.Apparecchi.Item(j).TipoIncassoNumContatori
                    ' For example, a machine with three counters fills sub-rows 0, 1 and 2 of its
                    ' own row.
                    CurTemplate.AddData("CONINAME", MyLocale.Apparecchi.Item(j).TipoIncassoNomeContatore(k), CntApp - 1, k - 1)
                    CurTemplate.AddData("CONIOLD", MyLocale.Apparecchi.Item(j).Contatori.Item(k).OldFormattato, CntApp - 1, k - 1)
                    CurTemplate.AddData("CONINEW", MyLocale.Apparecchi.Item(j).Contatori.Item(k).NewFormattato, CntApp - 1, k - 1)
                    CurTemplate.AddData("CONIPAR", MyLocale.Apparecchi.Item(j).Contatori.Item(k).Parziale, CntApp - 1, k - 1)
                    CurTemplate.AddData("CONIVAL", MyLocale.Apparecchi.Item(j).Contatori.Item(k).Valore, CntApp - 1, k - 1)
                Next

                CurTemplate.AddData("CHASAI", FormatNumber(MyLocale.Apparecchi.Item(j).Change.Totale, 2), CntApp - 1, 0)
                CurTemplate.AddData("CHATOI", FormatNumber(MyLocale.Apparecchi.Item(j).Change.Totale("I"), 2), CntApp - 1, 0)
                CurTemplate.AddData("CHATOP", FormatNumber(MyLocale.Apparecchi.Item(j).Change.Totale("R"), 2), CntApp - 1, 0)
                ' Change lines also start at sub-row 0, under their own tags CHADIM, CHADTA and
                ' CHADTP, with one line per change entry.
                For k = 1 To MyLocale.Apparecchi.Item(j).Change.Count
                    CurTemplate.AddData("CHADIM", FormatNumber(MyLocale.Apparecchi.Item(j).Change(k).Importo, 2), CntApp - 1, k - 1)
                    CurTemplate.AddData("CHADTA", MyLocale.Apparecchi.Item(j).Change(k).Taglio, CntApp - 1, k - 1)
                    CurTemplate.AddData("CHADTP", MyLocale.Apparecchi.Item(j).Change(k).TipoText, CntApp - 1, k - 1)
                Next
                ' After the loop, CntApp - 1 equals the number of machines printed.
                CntApp = CntApp + 1
            End If
        Next
        ' The locale computes the totals below from the company and concessionaire ids alone. The
        ' type filter and the only-collected box narrow the machine rows but are not passed to
        ' these calls.
        CurTemplate.AddData("TOTDATAINC", MAIN_FormatData(MyLocale.DataIncasso), 0, 0)
        CurTemplate.AddData("TOTENT", FormatNumber(MyLocale.TotaleEntrate(IdSocieta, IdConcessionario), 2), 0, 0)
        CurTemplate.AddData("TOTUSC", FormatNumber(MyLocale.TotaleUscite(IdSocieta, IdConcessionario), 2), 0, 0)
        CurTemplate.AddData("TOTINC", FormatNumber(MyLocale.TotaleLordo(IdSocieta, IdConcessionario), 2), 0, 0)
        CurTemplate.AddData("TOTSCARTI", FormatNumber(MyLocale.TotaleScarti(IdSocieta, IdConcessionario), 2), 0, 0)
        CurTemplate.AddData("TOTUTILE", FormatNumber(MyLocale.TotaleUtile(IdSocieta, IdConcessionario), 2), 0, 0)

        ' Discounts are totalled with an empty type, for the chosen company and concessionaire.
        CurTemplate.AddData("TOTSCONTI", FormatNumber(MyLocale.Sconti.Totale("", IdSocieta, IdConcessionario), 2), 0, 0)

        ' TOTNUMAPPC6 counts machines of class NSL and TOTNUMAPPVLT counts class VLT, both
        ' filtered by company and concessionaire.
        CurTemplate.AddData("TOTNUMAPPC6", MyLocale.Apparecchi.CountSpecial(IdSocieta, IdConcessionario, "NSL"), 0, 0)
        CurTemplate.AddData("TOTNUMAPPVLT", MyLocale.Apparecchi.CountSpecial(IdSocieta, IdConcessionario, "VLT"), 0, 0)
        ' The C7 and CHA counts pass 0 for the concessionaire, so they count across every
        ' concessionaire of the company.
        CurTemplate.AddData("TOTNUMAPPC7", MyLocale.Apparecchi.CountSpecial(IdSocieta, 0, "C7"), 0, 0)
        CurTemplate.AddData("TOTNUMAPPCHA", MyLocale.Apparecchi.CountSpecial(IdSocieta, 0, "CHA"), 0, 0)

        ' The collected count and the collected-with-suspension count are filtered like the other
        ' totals.
        CurTemplate.AddData("TOTAPPINC", MyLocale.Apparecchi.IncassatiCount(IdSocieta, IdConcessionario), 0, 0)
        CurTemplate.AddData("TOTAPPINCSOS", MyLocale.Apparecchi.IncassatiSospesiCount(IdSocieta, IdConcessionario), 0, 0)
        CurTemplate.AddData("TOTPREU", FormatNumber(MyLocale.TotalePREU(IdSocieta, IdConcessionario), 2), 0, 0)
        CurTemplate.AddData("TOTAAMS", FormatNumber(MyLocale.TotaleAAMS(IdSocieta, IdConcessionario), 2), 0, 0)
        CurTemplate.AddData("TOTRETE", FormatNumber(MyLocale.TotaleRete(IdSocieta, IdConcessionario), 2), 0, 0)
        CurTemplate.AddData("TOTTAX", FormatNumber(MyLocale.TotaleTassePure(IdSocieta, IdConcessionario), 2), 0, 0)
        CurTemplate.AddData("TOTONERI", FormatNumber(MyLocale.TotaleTasse(IdSocieta, IdConcessionario), 2), 0, 0)
        ' TOTPTLOCALE and TOTPTLOCALEN come from two different locale methods, IncassoLocale and
        ' IncassoLocaleEffettivo.
        CurTemplate.AddData("TOTPTLOCALE", FormatNumber(MyLocale.IncassoLocale(IdSocieta, IdConcessionario), 2), 0, 0)
        CurTemplate.AddData("TOTPTLOCALEN", FormatNumber(MyLocale.IncassoLocaleEffettivo(IdSocieta, IdConcessionario), 2), 0, 0)
        CurTemplate.AddData("TOTPTSOCIETA", FormatNumber(MyLocale.IncassoSocieta(IdSocieta, IdConcessionario), 2), 0, 0)
        ' The operator's share is the company share plus total charges. For example, 800.00 +
        ' 150.00 gives "950.00".
        CurTemplate.AddData("TOTPTGESTORE", FormatNumber(MyLocale.IncassoSocieta(IdSocieta, IdConcessionario) + MyLocale.TotaleTasse(IdSocieta, IdConcessionario), 2), 0, 0)
        CurTemplate.AddData("TOTINCC6L", FormatNumber(MyLocale.IncassoLocaleC6(IdSocieta, IdConcessionario), 2), 0, 0)
        CurTemplate.AddData("TOTINCC6S", FormatNumber(MyLocale.IncassoSocietaC6(IdSocieta, IdConcessionario), 2), 0, 0)
        ' These totals are filtered by company only.
        CurTemplate.AddData("TOTINCALTRIL", FormatNumber(MyLocale.IncassoLocaleNonC6(IdSocieta), 2), 0, 0)
        CurTemplate.AddData("TOTINCALTRIS", FormatNumber(MyLocale.IncassoSocietaNonC6(IdSocieta), 2), 0, 0)
        ' These are the totals of Sospesi types "I" and "B" for the company, with zero passed for
        ' the remaining two arguments.
        CurTemplate.AddData("TOTBONIFICO", FormatNumber(MyLocale.Sospesi.Totale("I", IdSocieta, 0, 0), 2), 0, 0)
        CurTemplate.AddData("TOTBONATT", FormatNumber(MyLocale.Sospesi.Totale("B", IdSocieta, 0, 0), 2), 0, 0)
        ' The collector total uses both filters, unlike the advance and suspension totals below,
        ' which pass only the company.
        CurTemplate.AddData("TOTESATTORE", FormatNumber(MyLocale.IncassoEsattore(IdSocieta, IdConcessionario), 2), 0, 0)
        ' The GEN advances are the locale's own, while the APP variants below sum the machines'
        ' advances for the same company.
        CurTemplate.AddData("TOTACCSALGEN", FormatNumber(MyLocale.Acconti.Saldo(IdSocieta), 2), 0, 0)
        CurTemplate.AddData("TOTACCPREGEN", FormatNumber(MyLocale.Acconti.Totale("P", IdSocieta), 2), 0, 0)
        CurTemplate.AddData("TOTACCNEWGEN", FormatNumber(MyLocale.Acconti.Totale("N", IdSocieta), 2), 0, 0)
        CurTemplate.AddData("TOTACCUTIGEN", FormatNumber(MyLocale.Acconti.Totale("U", IdSocieta), 2), 0, 0)
        CurTemplate.AddData("TOTACCSALAPP", FormatNumber(MyLocale.Apparecchi.SaldoAcconti(IdSocieta), 2), 0, 0)
        CurTemplate.AddData("TOTACCPREAPP", FormatNumber(MyLocale.Apparecchi.TotaleAcconti("P", IdSocieta), 2), 0, 0)
        CurTemplate.AddData("TOTACCNEWAPP", FormatNumber(MyLocale.Apparecchi.TotaleAcconti("N", IdSocieta), 2), 0, 0)
        CurTemplate.AddData("TOTACCUTIAPP", FormatNumber(MyLocale.Apparecchi.TotaleAcconti("U", IdSocieta), 2), 0, 0)
        ' The locale's advance balance is the machines' balance plus the locale's own balance.
        CurTemplate.AddData("TOTACCLOC", FormatNumber(MyLocale.Apparecchi.SaldoAcconti(IdSocieta) + MyLocale.Acconti.Saldo(IdSocieta), 2), 0, 0)
        ' Suspension totals are read by kind: P for TOTSOSLOC, S for TOTSOSNEW and R for TOTRIE.
        CurTemplate.AddData("TOTSOSATT", FormatNumber(MyLocale.Sospesi.Saldo(IdSocieta), 2), 0, 0)
        CurTemplate.AddData("TOTSOSLOC", FormatNumber(MyLocale.Sospesi.Totale("P", IdSocieta), 2), 0, 0)
        CurTemplate.AddData("TOTSOSNEW", FormatNumber(MyLocale.Sospesi.Totale("S", IdSocieta), 2), 0, 0)
        CurTemplate.AddData("TOTRIE", FormatNumber(MyLocale.Sospesi.Totale("R", IdSocieta), 2), 0, 0)
        ' Each kind is read again with a third argument k from 1 to 3, giving three detail values
        ' per kind beside the totals above.
        For k = 1 To 3
            ' The tag names are built by appending k, giving SOSDTL1 to SOSDTL3 and likewise for
            ' the others.
            CurTemplate.AddData("SOSDTL" & k, FormatNumber(MyLocale.Sospesi.Totale("S", IdSocieta, k), 2), 0, 0)
            CurTemplate.AddData("SOPDTL" & k, FormatNumber(MyLocale.Sospesi.Totale("P", IdSocieta, k), 2), 0, 0)
            CurTemplate.AddData("RIEDTL" & k, FormatNumber(MyLocale.Sospesi.Totale("R", IdSocieta, k), 2), 0, 0)
            CurTemplate.AddData("TOTSOSATT" & k, FormatNumber(MyLocale.Sospesi.Saldo(IdSocieta, k), 2), 0, 0)
        Next
        ' The stability-law figures come from LeggeStabilita without any company filter.
        CurTemplate.AddData("LDSDEB", FormatNumber(MyLocale.LeggeStabilita.DebitoTotale, 2), 0, 0)
        CurTemplate.AddData("LDSVERP", FormatNumber(MyLocale.LeggeStabilita.VersatoTotale, 2), 0, 0)
        ' The "L" Sospesi totals pass 0 as the company, so they are not filtered by the chosen
        ' company.
        CurTemplate.AddData("LDSVERA", FormatNumber(MyLocale.Sospesi.Totale("L", 0), 2), 0, 0)
        ' The total paid adds the L suspensions to VersatoTotale. For example, 120.00 + 300.00
        ' gives 420.00.
        CurTemplate.AddData("LDSVERT", FormatNumber(MyLocale.Sospesi.Totale("L", 0) + MyLocale.LeggeStabilita.VersatoTotale, 2), 0, 0)
        ' The residual is the stability-law residual minus the "L" payments. For example, 500.00 -
        ' 120.00 gives "380.00".
        CurTemplate.AddData("LDSRESI", FormatNumber(MyLocale.LeggeStabilita.Residuo - MyLocale.Sospesi.Totale("L", 0), 2), 0, 0)
        CurTemplate.AddData("LDSMDR", MyLocale.LeggeStabilita.ModoRecupero, 0, 0)
        ' The net figure uses IncassoLocale called without company or concessionaire.
        CurTemplate.AddData("LDSNET", FormatNumber(MyLocale.IncassoLocale - MyLocale.Sospesi.Totale("L", 0), 2), 0, 0)
        ' Refill and change totals use both filters.
        CurTemplate.AddData("TOTREFS", FormatNumber(MyLocale.TotaleRefillSocieta(IdSocieta, IdConcessionario), 2), 0, 0)
        CurTemplate.AddData("TOTREFL", FormatNumber(MyLocale.TotaleRefillLocale(IdSocieta, IdConcessionario), 2), 0, 0)
        CurTemplate.AddData("TOTCHAI", FormatNumber(MyLocale.TotaleChangeIntrodotto(IdSocieta, IdConcessionario), 2), 0, 0)
        CurTemplate.AddData("TOTCHAP", FormatNumber(MyLocale.TotaleChangeRitirato(IdSocieta, IdConcessionario), 2), 0, 0)
        CurTemplate.AddData("TOTCHASA", FormatNumber(MyLocale.TotaleChangeSaldoAttuale(IdSocieta, IdConcessionario), 2), 0, 0)
        CurTemplate.AddData("TOTCHASP", FormatNumber(MyLocale.TotaleChangeSaldoPrecedente(IdSocieta, IdConcessionario), 2), 0, 0)
        ' TXTBONIFICO carries the locale's message text, placed at row 0.
        CurTemplate.AddData("TXTBONIFICO", MyLocale.MsgAntiriciclaggio, 0, 0)

        MyLocalSettings.Logger.WriteLog("Print Incassi: data loaded for printing")
        ' The merge runs once for the whole receipt, after all header, row and total data is in.
        CurTemplate.CreatePrint()
        MyLocalSettings.Logger.WriteLog("Print Incassi: merge complete")
    End Sub
    ''' <summary>
    ''' Builds one list that covers every locale in MyJobLocali. Each locale is a row, its kept
    ''' machines are sub-rows of that row, and its totals sit on the locale's row.
    ''' </summary>
    Private Sub CreateStampa_IncassiGen()
        Dim i As Integer, j As Integer
        Dim IdSocieta As Long = 0
        Dim IdConcessionario As Long = 0
        Dim CntApp As Integer
        Dim MyLocale As md_clsLocale
        MyLocalSettings.Logger.WriteLog("Print incassi: start merge incassi tutti [" & CurTemplate.FilterText & "]")
        ' With no company selected, the company header fields are blanked and IdSocieta stays 0.
        ' The single-locale print instead falls back to the locale's own company.
        If cmbSocieta.SelectedIndex > -1 Then
            Dim GenDett As md_clsSocieta = MyParameters.Societa("S" & Trim(Strings.Right(cmbSocieta.SelectedItem, 5)))
            CurTemplate.AddData("SOCNAME", GenDett.NomeSocieta, 0, 0)
            CurTemplate.AddData("SOCIND", GenDett.Indirizzo, 0, 0)
            CurTemplate.AddData("SOCLOCA", GenDett.Localita, 0, 0)
            CurTemplate.AddData("SOCPI", GenDett.PI, 0, 0)
            ' The chosen company filters the machines and totals of every locale in the loop.
            IdSocieta = GenDett.IdSocieta
        Else
            CurTemplate.AddData("SOCNAME", "", 0, 0)
            CurTemplate.AddData("SOCIND", "", 0, 0)
            CurTemplate.AddData("SOCLOCA", "", 0, 0)
            CurTemplate.AddData("SOCPI", "", 0, 0)
        End If

        ' Any selection, including "(Tutti)", goes through the id lookup here; the "(Tutti)" item
        ' yields key "C0".
        If CmbConcessionario.SelectedIndex > -1 Then
            ' IdConcessionario takes the id of the record returned by the C lookup; for the all
            ' entry, that is the record stored under C0.
            Dim GenDett As md_clsConcessionario = MyParameters.Concessionari("C" & Trim(Strings.Right(CmbConcessionario.SelectedItem, 5)))
            IdConcessionario = GenDett.IdConcessionario

            CurTemplate.AddData("CONCNAME", GenDett.NomeConcessionario, 0, 0)
            CurTemplate.AddData("CONCMAC", GenDett.Macro, 0, 0)
            CurTemplate.AddData("CONCIND", GenDett.Indirizzo, 0, 0)
            CurTemplate.AddData("CONCGIG", GenDett.CIG, 0, 0)
            CurTemplate.AddData("CONCPI", GenDett.PI, 0, 0)
        End If
        ' Locales are 1-based in MyJobLocali but are written to the template as 0-based rows i.
        ' Each kept machine then becomes a sub-row of its locale.
        For i = 0 To MyJobLocali.Count - 1
            MyLocale = MyJobLocali.Item(i + 1)
            ' CntApp restarts at 1 for each locale, so each locale's machines begin at sub-row 0.
            CntApp = 1
            CurTemplate.AddData("BCLOC", MyLocale.GetBarCode, i, 0)
            CurTemplate.AddData("LOCNAME", MyLocale.Nome, i, 0)
            CurTemplate.AddData("LOCDEN", MyLocale.Denominazione, i, 0)
            CurTemplate.AddData("LOCIND", MyLocale.Indirizzo, i, 0)
            CurTemplate.AddData("LOCLOC", MyLocale.Localita, i, 0)
            CurTemplate.AddData("LOCINDF", MyLocale.IndirizzoFiscale, i, 0)
            CurTemplate.AddData("LOCLOCF", MyLocale.LocalitaFiscale, i, 0)
            CurTemplate.AddData("LOCCAP", MyLocale.CAP, i, 0)
            CurTemplate.AddData("LOCPRO", MyLocale.Provincia, i, 0)
            CurTemplate.AddData("LOCPI", MyLocale.PI, i, 0)
            CurTemplate.AddData("LOCIBAN", MyLocale.IBAN, i, 0)
            CurTemplate.AddData("LOCZON", MyLocale.Zona, i, 0)
            CurTemplate.AddData("LOCINCGG", MyLocale.GiorniDaUltimoIncasso, i, 0)
            CurTemplate.AddData("LOCVESE", MyLocale.VESE, i, 0)
            CurTemplate.AddData("LOCEMAIL", MyLocale.Email, i, 0)
            CurTemplate.AddData("LOCCHIU", MyLocale.Chiusura, i, 0)
            CurTemplate.AddData("LOCPERCHOP", MyLocale.PercentualeHopper & " %", i, 0)
            CurTemplate.AddData("LOCPERCC6", MyLocale.PercentualeC6 & " %", i, 0)
            CurTemplate.AddData("LOCPERCALT", MyLocale.PercentualeAltri & " %", i, 0)
            CurTemplate.AddData("LOCPERCTP", MyLocale.ModoDivisioneText, i, 0)
            CurTemplate.AddData("LOCPERCRET", MyLocale.PercentualeRete & " %", i, 0)
            ' As in the single-locale print, LOCSOC names the locale's own company regardless of
            ' the filter.
            CurTemplate.AddData("LOCSOC", MyParameters.Societa("S" & MyLocale.IdSocieta).NomeSocieta, i, 0)
            CurTemplate.AddData("LOCAGE", MyParameters.Agenti("A" & MyLocale.IdAgente).NomeAgente, i, 0)

            For j = 1 To MyLocale.Apparecchi.Count
                ' This is the same machine filter as the single-locale print. Here the machine
                ' index goes in the fourth argument, because the locale occupies the row.
                If ((MyLocale.Apparecchi.Item(j).IdSocieta = IdSocieta) Or IdSocieta = 0) And ((MyLocale.Apparecchi.Item(j).IdConcessionario = IdConcessionario) Or IdConcessionario = 0) And ((ChkIncasso.Checked = False) Or (MyLocale.Apparecchi.Item(j).StatoAttivita <> "")) And MyLocale.Apparecchi.Item(j).TipoIncasso > -1 And MyLocale.Apparecchi.Item(j).TipoStampa(CurTemplate.FilterText) Then
                    ' Machine fields use row i for the locale and sub-row CntApp - 1 for the
                    ' machine. For example, the second kept machine of the third locale goes to
                    ' row 2, sub-row 1.
                    CurTemplate.AddData("APPETICHE", MyLocale.Apparecchi.Item(j).Etichetta, i, CntApp - 1)
                    CurTemplate.AddData("APPENOME", MyLocale.Apparecchi.Item(j).Nome, i, CntApp - 1)
                    CurTemplate.AddData("APPECODE", MyLocale.Apparecchi.Item(j).Codice, i, CntApp - 1)
                    CurTemplate.AddData("APPDTINS", MAIN_FormatData(MyLocale.Apparecchi.Item(j).DataInstallazione), i, CntApp - 1)
                    CurTemplate.AddData("APPDTUINC", MAIN_FormatData(MyLocale.Apparecchi.Item(j).DataUltimoIncasso), i, CntApp - 1)
                    CurTemplate.AddData("APPDTLET", MAIN_FormatData(MyLocale.Apparecchi.Item(j).DataLetturaConcessionario), i, CntApp - 1)
                    CurTemplate.AddData("APPIDE", MyLocale.Apparecchi.Item(j).Identificativo, i, CntApp - 1)
                    CurTemplate.AddData("APPCAT", MyLocale.Apparecchi.Item(j).Categoria, i, CntApp - 1)
                    CurTemplate.AddData("APPCOMMA", MyLocale.Apparecchi.Item(j).CommaText, i, CntApp - 1)
                    CurTemplate.AddData("APPTIPOINC", MyLocale.Apparecchi.Item(j).TipoIncassoText, i, CntApp - 1)
                    CurTemplate.AddData("APPSOC", MyParameters.Societa("S" & MyLocale.Apparecchi.Item(j).IdSocieta).NomeSocieta, i, CntApp - 1)
                    CurTemplate.AddData("APPASSO", MyParameters.Associati("A" & MyLocale.Apparecchi.Item(j).IdAssociato).NomeAssociato, i, CntApp - 1)
                    CurTemplate.AddData("APPCONCEN", MyParameters.Concessionari("C" & MyLocale.Apparecchi.Item(j).IdConcessionario).NomeConcessionario, i, CntApp - 1)
                    CurTemplate.AddData("APPCONCEM", MyParameters.Concessionari("C" & MyLocale.Apparecchi.Item(j).IdConcessionario).Macro, i, CntApp - 1)
                    CurTemplate.AddData("APPPERTAX", MyLocale.Apparecchi.Item(j).PercTassePreu & " %", i, CntApp - 1)
                    CurTemplate.AddData("APPPERAAM", MyLocale.Apparecchi.Item(j).PercTasseAAMS & " %", i, CntApp - 1)
                    CurTemplate.AddData("APPPERVIN", MyLocale.Apparecchi.Item(j).PercDivisioneText, i, CntApp - 1)
                    CurTemplate.AddData("APPRETEINF", MyLocale.Apparecchi.Item(j).TipoReteText, i, CntApp - 1)
                    CurTemplate.AddData("APPPERHOP", MyLocale.Apparecchi.Item(j).PercHopper & " %", i, CntApp - 1)

                    CurTemplate.AddData("APPDTINC", MAIN_FormatData(MyLocale.Apparecchi.Item(j).DataIncasso), i, CntApp - 1)
                    CurTemplate.AddData("APPGGINC", MyLocale.Apparecchi.Item(j).GiorniDaUltimoIncassoText, i, CntApp - 1)
                    CurTemplate.AddData("APPPROINC", MyLocale.Apparecchi.Item(j).Progressivo, i, CntApp - 1)
                    CurTemplate.AddData("APPIMPCON", MAIN_ByteToString(MyLocale.Apparecchi.Item(j).NoConteggio), i, CntApp - 1)
                    CurTemplate.AddData("APPLETTAUT", MAIN_ByteToString(MyLocale.Apparecchi.Item(j).LetturaAutomatica), i, CntApp - 1)

                    CurTemplate.AddData("APPINC", FormatNumber(MyLocale.Apparecchi.Item(j).Incasso, 2), i, CntApp - 1)
                    CurTemplate.AddData("APPINCT", FormatNumber(MyLocale.Apparecchi.Item(j).IncassoConScarto, 2), i, CntApp - 1)
                    CurTemplate.AddData("APPUTILE", FormatNumber(MyLocale.Apparecchi.Item(j).Utile, 2), i, CntApp - 1)
                    CurTemplate.AddData("APPTOTE", FormatNumber(MyLocale.Apparecchi.Item(j).TotEntrate, 2), i, CntApp - 1)
                    CurTemplate.AddData("APPTOTU", FormatNumber(MyLocale.Apparecchi.Item(j).TotUscite, 2), i, CntApp - 1)
                    CurTemplate.AddData("APPSCARTO", FormatNumber(MyLocale.Apparecchi.Item(j).Scarto, 2), i, CntApp - 1)
                    CurTemplate.AddData("APPTPSCARTO", MyLocale.Apparecchi.Item(j).TipoScarto, i, CntApp - 1)
                    CurTemplate.AddData("APPBONUS", FormatNumber(MyLocale.Apparecchi.Item(j).Bonus, 2), i, CntApp - 1)
                    CurTemplate.AddData("APPPREU", FormatNumber(MyLocale.Apparecchi.Item(j).Tasse, 2), i, CntApp - 1)
                    CurTemplate.AddData("APPAAMS", FormatNumber(MyLocale.Apparecchi.Item(j).AAMS, 2), i, CntApp - 1)
                    CurTemplate.AddData("APPRETE", FormatNumber(MyLocale.Apparecchi.Item(j).Rete, 2), i, CntApp - 1)
                    CurTemplate.AddData("APPTAXA", FormatNumber(MyLocale.Apparecchi.Item(j).Tasse + MyLocale.Apparecchi.Item(j).AAMS + MyLocale.Apparecchi.Item(j).Rete, 2), i, CntApp - 1)
                    CurTemplate.AddData("APPCASTE", FormatNumber(MyLocale.Apparecchi.Item(j).CassettoTeorico, 2), i, CntApp - 1)
                    CurTemplate.AddData("APPPEREFVI", FormatNumber(MyLocale.Apparecchi.Item(j).PercentualeVincita, 2), i, CntApp - 1)
                    CurTemplate.AddData("APPDISC", FormatNumber(MyLocale.Apparecchi.Item(j).DisplayCassetto, 2), i, CntApp - 1)
                    CurTemplate.AddData("APPDISH", FormatNumber(MyLocale.Apparecchi.Item(j).DisplaySaldoHopper, 2), i, CntApp - 1)

                    CurTemplate.AddData("APPTOTSOC", FormatNumber(MyLocale.Apparecchi.Item(j).ParteSocieta, 2), i, CntApp - 1)
                    CurTemplate.AddData("APPTOTLOC", FormatNumber(MyLocale.Apparecchi.Item(j).ParteLocale, 2), i, CntApp - 1)
                    CurTemplate.AddData("APPTOTESA", FormatNumber(MyLocale.Apparecchi.Item(j).QuotaEsattore, 2), i, CntApp - 1)

                    CurTemplate.AddData("APPACCP", FormatNumber(MyLocale.Apparecchi.Item(j).Acconti.Totale("P"), 2), i, CntApp - 1)
                    CurTemplate.AddData("APPACCU", FormatNumber(MyLocale.Apparecchi.Item(j).Acconti.Totale("U"), 2), i, CntApp - 1)
                    CurTemplate.AddData("APPACCN", FormatNumber(MyLocale.Apparecchi.Item(j).Acconti.Totale("N"), 2), i, CntApp - 1)

                    CurTemplate.AddData("APPHOPSAG", FormatNumber(MyLocale.Apparecchi.Item(j).HopperSaldoCorrente, 2), i, CntApp - 1)
                    CurTemplate.AddData("APPHOPSAS", FormatNumber(MyLocale.Apparecchi.Item(j).HopperSaldoSoc, 2), i, CntApp - 1)
                    CurTemplate.AddData("APPHOPSAL", FormatNumber(MyLocale.Apparecchi.Item(j).HopperSaldoLoc, 2), i, CntApp - 1)
                    CurTemplate.AddData("APPHOPSAGA", FormatNumber(MyLocale.Apparecchi.Item(j).HopperSaldoAggiornato, 2), i, CntApp - 1)
                    CurTemplate.AddData("APPHOPSASA", FormatNumber(MyLocale.Apparecchi.Item(j).HopperSaldoAggiornatoSoc, 2), i, CntApp - 1)
                    CurTemplate.AddData("APPHOPSALA", FormatNumber(MyLocale.Apparecchi.Item(j).HopperSaldoAggiornatoLoc, 2), i, CntApp - 1)
                    CurTemplate.AddData("APPHOPREFT", FormatNumber(MyLocale.Apparecchi.Item(j).RefillTotale, 2), i, CntApp - 1)
                    CurTemplate.AddData("APPHOPREFS", FormatNumber(MyLocale.Apparecchi.Item(j).RefillSocieta, 2), i, CntApp - 1)
                    CurTemplate.AddData("APPHOPREFL", FormatNumber(MyLocale.Apparecchi.Item(j).RefillLocale, 2), i, CntApp - 1)
                    CurTemplate.AddData("APPHOPREFR", FormatNumber(MyLocale.Apparecchi.Item(j).RefillRimborsati, 2), i, CntApp - 1)

                    CurTemplate.AddData("APPHOPCON", MAIN_ByteToString(MyLocale.Apparecchi.Item(j).HopperContato), i, CntApp - 1)
                    CurTemplate.AddData("APPHOPCHI", MAIN_ByteToString(MyLocale.Apparecchi.Item(j).HopperChiuso), i, CntApp - 1)

                    ' Only the change totals are written. Counter and change detail lines are not
                    ' written in this list, because the sub-row already holds the machine index.
                    CurTemplate.AddData("CHASAI", FormatNumber(MyLocale.Apparecchi.Item(j).Change.Totale, 2), i, CntApp - 1)
                    CurTemplate.AddData("CHATOI", FormatNumber(MyLocale.Apparecchi.Item(j).Change.Totale("I"), 2), i, CntApp - 1)
                    CurTemplate.AddData("CHATOP", FormatNumber(MyLocale.Apparecchi.Item(j).Change.Totale("R"), 2), i, CntApp - 1)
                    CntApp = CntApp + 1
                End If
            Next
            ' The locale's totals go to its own row i at sub-row 0, with the same filters and tags
            ' as the single-locale print.
            CurTemplate.AddData("TOTDATAINC", MAIN_FormatData(MyLocale.DataIncasso), i, 0)
            CurTemplate.AddData("TOTENT", FormatNumber(MyLocale.TotaleEntrate(IdSocieta, IdConcessionario), 2), i, 0)
            CurTemplate.AddData("TOTUSC", FormatNumber(MyLocale.TotaleUscite(IdSocieta, IdConcessionario), 2), i, 0)
            CurTemplate.AddData("TOTINC", FormatNumber(MyLocale.TotaleLordo(IdSocieta, IdConcessionario), 2), i, 0)
            CurTemplate.AddData("TOTSCARTI", FormatNumber(MyLocale.TotaleScarti(IdSocieta, IdConcessionario), 2), i, 0)
            CurTemplate.AddData("TOTUTILE", FormatNumber(MyLocale.TotaleUtile(IdSocieta, IdConcessionario), 2), i, 0)

            CurTemplate.AddData("TOTSCONTI", FormatNumber(MyLocale.Sconti.Totale("", IdSocieta, IdConcessionario), 2), i, 0)

            CurTemplate.AddData("TOTNUMAPPC6", MyLocale.Apparecchi.CountSpecial(IdSocieta, IdConcessionario, "NSL"), i, 0)
            CurTemplate.AddData("TOTNUMAPPVLT", MyLocale.Apparecchi.CountSpecial(IdSocieta, IdConcessionario, "VLT"), i, 0)
            CurTemplate.AddData("TOTNUMAPPC7", MyLocale.Apparecchi.CountSpecial(IdSocieta, 0, "C7"), i, 0)
            CurTemplate.AddData("TOTNUMAPPCHA", MyLocale.Apparecchi.CountSpecial(IdSocieta, 0, "CHA"), i, 0)

            CurTemplate.AddData("TOTAPPINC", MyLocale.Apparecchi.IncassatiCount(IdSocieta, IdConcessionario), i, 0)
            CurTemplate.AddData("TOTAPPINCSOS", MyLocale.Apparecchi.IncassatiSospesiCount(IdSocieta, IdConcessionario), i, 0)
            CurTemplate.AddData("TOTPREU", FormatNumber(MyLocale.TotalePREU(IdSocieta, IdConcessionario), 2), i, 0)
            CurTemplate.AddData("TOTAAMS", FormatNumber(MyLocale.TotaleAAMS(IdSocieta, IdConcessionario), 2), i, 0)
            CurTemplate.AddData("TOTRETE", FormatNumber(MyLocale.TotaleRete(IdSocieta, IdConcessionario), 2), i, 0)
            CurTemplate.AddData("TOTTAX", FormatNumber(MyLocale.TotaleTassePure(IdSocieta, IdConcessionario), 2), i, 0)
            CurTemplate.AddData("TOTONERI", FormatNumber(MyLocale.TotaleTasse(IdSocieta, IdConcessionario), 2), i, 0)
            CurTemplate.AddData("TOTPTLOCALE", FormatNumber(MyLocale.IncassoLocale(IdSocieta, IdConcessionario), 2), i, 0)
            CurTemplate.AddData("TOTPTLOCALEN", FormatNumber(MyLocale.IncassoLocaleEffettivo(IdSocieta, IdConcessionario), 2), i, 0)
            CurTemplate.AddData("TOTPTSOCIETA", FormatNumber(MyLocale.IncassoSocieta(IdSocieta, IdConcessionario), 2), i, 0)
            CurTemplate.AddData("TOTPTGESTORE", FormatNumber(MyLocale.IncassoSocieta(IdSocieta, IdConcessionario) + MyLocale.TotaleTasse(IdSocieta, IdConcessionario), 2), i, 0)
            CurTemplate.AddData("TOTINCC6L", FormatNumber(MyLocale.IncassoLocaleC6(IdSocieta, IdConcessionario), 2), i, 0)
            CurTemplate.AddData("TOTINCC6S", FormatNumber(MyLocale.IncassoSocietaC6(IdSocieta, IdConcessionario), 2), i, 0)
            CurTemplate.AddData("TOTINCALTRIL", FormatNumber(MyLocale.IncassoLocaleNonC6(IdSocieta), 2), i, 0)
            CurTemplate.AddData("TOTINCALTRIS", FormatNumber(MyLocale.IncassoSocietaNonC6(IdSocieta), 2), i, 0)
            CurTemplate.AddData("TOTBONIFICO", FormatNumber(MyLocale.Sospesi.Totale("I", IdSocieta, 0, 0), 2), i, 0)
            CurTemplate.AddData("TOTBONATT", FormatNumber(MyLocale.Sospesi.Totale("B", IdSocieta, 0, 0), 2), i, 0)
            CurTemplate.AddData("TOTESATTORE", FormatNumber(MyLocale.IncassoEsattore(IdSocieta, IdConcessionario), 2), i, 0)
            CurTemplate.AddData("TOTACCSALGEN", FormatNumber(MyLocale.Acconti.Saldo(IdSocieta), 2), i, 0)
            CurTemplate.AddData("TOTACCPREGEN", FormatNumber(MyLocale.Acconti.Totale("P", IdSocieta), 2), i, 0)
            CurTemplate.AddData("TOTACCNEWGEN", FormatNumber(MyLocale.Acconti.Totale("N", IdSocieta), 2), i, 0)
            CurTemplate.AddData("TOTACCUTIGEN", FormatNumber(MyLocale.Acconti.Totale("U", IdSocieta), 2), i, 0)
            CurTemplate.AddData("TOTACCSALAPP", FormatNumber(MyLocale.Apparecchi.SaldoAcconti(IdSocieta), 2), i, 0)
            CurTemplate.AddData("TOTACCPREAPP", FormatNumber(MyLocale.Apparecchi.TotaleAcconti("P", IdSocieta), 2), i, 0)
            CurTemplate.AddData("TOTACCNEWAPP", FormatNumber(MyLocale.Apparecchi.TotaleAcconti("N", IdSocieta), 2), i, 0)
            CurTemplate.AddData("TOTACCUTIAPP", FormatNumber(MyLocale.Apparecchi.TotaleAcconti("U", IdSocieta), 2), i, 0)
            CurTemplate.AddData("TOTACCLOC", FormatNumber(MyLocale.Apparecchi.SaldoAcconti(IdSocieta) + MyLocale.Acconti.Saldo(IdSocieta), 2), i, 0)
            CurTemplate.AddData("TOTSOSATT", FormatNumber(MyLocale.Sospesi.Saldo(IdSocieta), 2), i, 0)
            CurTemplate.AddData("TOTSOSLOC", FormatNumber(MyLocale.Sospesi.Totale("P", IdSocieta), 2), i, 0)
            CurTemplate.AddData("TOTSOSNEW", FormatNumber(MyLocale.Sospesi.Totale("S", IdSocieta), 2), i, 0)
            CurTemplate.AddData("TOTRIE", FormatNumber(MyLocale.Sospesi.Totale("R", IdSocieta), 2), i, 0)
            ' CntApp is reused here as the 1-to-3 loop counter. Its machine count is no longer
            ' needed at this point, and it is reset to 1 at the start of the next locale.
            For CntApp = 1 To 3
                CurTemplate.AddData("SOSDTL" & CntApp, FormatNumber(MyLocale.Sospesi.Totale("S", IdSocieta, CntApp), 2), i, 0)
                CurTemplate.AddData("SOPDTL" & CntApp, FormatNumber(MyLocale.Sospesi.Totale("P", IdSocieta, CntApp), 2), i, 0)
                CurTemplate.AddData("RIEDTL" & CntApp, FormatNumber(MyLocale.Sospesi.Totale("R", IdSocieta, CntApp), 2), i, 0)
                CurTemplate.AddData("TOTSOSATT" & CntApp, FormatNumber(MyLocale.Sospesi.Saldo(IdSocieta, CntApp), 2), i, 0)
            Next
            CurTemplate.AddData("TOTREFS", FormatNumber(MyLocale.TotaleRefillSocieta(IdSocieta, IdConcessionario), 2), i, 0)
            CurTemplate.AddData("TOTREFL", FormatNumber(MyLocale.TotaleRefillLocale(IdSocieta, IdConcessionario), 2), i, 0)
            CurTemplate.AddData("TOTCHAI", FormatNumber(MyLocale.TotaleChangeIntrodotto(IdSocieta, IdConcessionario), 2), i, 0)
            CurTemplate.AddData("TOTCHAP", FormatNumber(MyLocale.TotaleChangeRitirato(IdSocieta, IdConcessionario), 2), i, 0)
            ' TXTBONIFICO and the stability-law fields follow, also on each locale's row.
            CurTemplate.AddData("TXTBONIFICO", MyLocale.MsgAntiriciclaggio, i, 0)
            CurTemplate.AddData("LDSDEB", FormatNumber(MyLocale.LeggeStabilita.DebitoTotale, 2), i, 0)
            CurTemplate.AddData("LDSVERP", FormatNumber(MyLocale.LeggeStabilita.VersatoTotale, 2), i, 0)
            CurTemplate.AddData("LDSVERA", FormatNumber(MyLocale.Sospesi.Totale("L", 0), 2), i, 0)
            CurTemplate.AddData("LDSVERT", FormatNumber(MyLocale.Sospesi.Totale("L", 0) + MyLocale.LeggeStabilita.VersatoTotale, 2), i, 0)
            CurTemplate.AddData("LDSRESI", FormatNumber(MyLocale.LeggeStabilita.Residuo - MyLocale.Sospesi.Totale("L", 0), 2), i, 0)
            CurTemplate.AddData("LDSMDR", MyLocale.LeggeStabilita.ModoRecupero, i, 0)
            ' LDSNET here likewise calls IncassoLocale without filters.
            CurTemplate.AddData("LDSNET", FormatNumber(MyLocale.IncassoLocale - MyLocale.Sospesi.Totale("L", 0), 2), i, 0)
        Next
        MyLocalSettings.Logger.WriteLog("Print Incassi Gen: data loaded for printing")
        ' A single merge covers all locales, after the loop ends.
        CurTemplate.CreatePrint()
        MyLocalSettings.Logger.WriteLog("Print Incassi Gen: merge complete")
    End Sub
    ''' <summary>
    ''' Runs when a template row is picked. It loads that template into CurTemplate and shows or
    ''' hides the INC-only controls according to the template.
    ''' </summary>
    Private Sub aListMenuA_RowSelect(ByVal sender As Object, ByVal e As Renvaren.Controls.AdvancedList.RowEventArgs) Handles aListMenuA.RowSelect
        Dim TmpFileName As String
        ' The row is marked as selected before the template is read.
        e.DataRow.Selected = True
        ' The template file path is taken from the last field of the row, where the list keeps it.
        TmpFileName = CStr(e.DataRow.Item(e.DataRow.FieldCount - 1))
        ' A new template object is created on every selection, so the print number and data of a
        ' previously loaded template are not carried over.
        CurTemplate = New md_clsStampe
        CurTemplate.LoadFile(TmpFileName)
        ' Only collection prints show the machine-type combo and the only-collected box.
        If TipoStampa = "INC" Then
            ' Company and concessionaire filters, and the batch menu items, appear only for
            ' collection templates that declare CanFilter above 0.
            lblSoc.Visible = (CurTemplate.CanFilter > 0)
            LblSonc.Visible = (CurTemplate.CanFilter > 0)
            cmbSocieta.Visible = (CurTemplate.CanFilter > 0)
            CmbConcessionario.Visible = (CurTemplate.CanFilter > 0)
            MnuPrintConc.Enabled = (CurTemplate.CanFilter > 0)
            MnuPrintSoc.Enabled = (CurTemplate.CanFilter > 0)

            ' The machine-type controls are shown for any INC template, whatever its CanFilter
            ' value.
            LblTipo.Visible = True
            CmbTipoApparecchio.Visible = True

            ChkIncasso.Visible = True
            ' The combo is searched from its first item, and the first item whose code equals
            ' FilterText is selected.
            For i As Integer = 0 To CmbTipoApparecchio.Items.Count - 1
                ' This uses the same six-character tail as Stampa, so a template's FilterText must
                ' equal one of the five codes. If none matches, the combo keeps its previous
                ' selection.
                If Trim(Strings.Right(CmbTipoApparecchio.Items(i), 6)) = CurTemplate.FilterText Then
                    CmbTipoApparecchio.SelectedIndex = i
                    Exit For
                End If
            Next
        Else
            ' For other print types, the type combo is hidden and both batch menu items are
            ' disabled, so MnuPrintAll is the only way left to print.
            LblTipo.Visible = False
            CmbTipoApparecchio.Visible = False

            MnuPrintConc.Enabled = False
            MnuPrintSoc.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Builds, spools and prints the current template. It clears old data, adds the common fields,
    ''' fills the type-specific data and merges it, saves the spool file, and then sends the text to
    ''' the printer once per copy.
    ''' </summary>
    Private Sub Stampa()
        ' Nothing is printed until a template row has been chosen in the list.
        If CurTemplate Is Nothing Then Exit Sub
        ' The column count is set for the current printer before any data is merged.
        CurTemplate.SetNumColPrinter(MyLocalSettings.Stampante)
        MyLocalSettings.Logger.WriteLog("Print: Start printing on " & MyLocalSettings.Stampante & " " & MyLocalSettings.PortaPrn & " elemento selezionato " & ElementoSelected & " " & CurTemplate.Title)
        Cursor.Current = Cursors.WaitCursor
        ' Data left from the previous print must be cleared, because the batch menus call Stampa
        ' repeatedly on the same template. The common fields then go in before the type-specific
        ' ones.
        CurTemplate.ClearData()
        CreateStampa_Generale()
        ' stringDec starts as the template title and gains a suffix for INC prints. It labels both
        ' the spool file and the trace entry.
        Dim stringDec As String = CurTemplate.Title
        Select Case TipoStampa
            Case "INC"
                If CmbTipoApparecchio.SelectedIndex > -1 Then
                    ' The type code is the last six characters of the item, trimmed. For example,
                    ' "Solo Comma 6" plus padding plus "C6" yields "C6", and "(tutti)" yields
                    ' "ALL". Codes longer than six characters would be cut.
                    CurTemplate.FilterText = Trim(Strings.Right(CmbTipoApparecchio.SelectedItem, 6))
                End If
                ' A non-negative value, such as AttivaStampaIncassi stores from the locale's
                ' Index, picks the single-locale receipt. A value of -1, which
                ' AttivaStampaGenerica can pass, prints every locale.
                If ElementoSelected > -1 Then   'stampa singola
                    MyLocalSettings.Logger.WriteLog("Print: Start incassi printing singolo")
                    ' ElementoSelected is used here as the key into MyJobLocali, so it must be the
                    ' locale's index there, as set by AttivaStampaIncassi.
                    CreateStampa_Incassi(MyJobLocali.Item(ElementoSelected))
                    ' The locale name is appended after a space, giving the title followed by the
                    ' name.
                    stringDec = stringDec & " " & MyJobLocali.Item(ElementoSelected).Nome
                Else
                    MyLocalSettings.Logger.WriteLog("Print: Start incassi printing tutti")
                    CreateStampa_IncassiGen()
                    ' For the all-locales list, the description ends with Lista and the filter
                    ' code, such as ALL or C6.
                    stringDec = stringDec & " Lista " & CurTemplate.FilterText
                End If

            ' These prints take no filter from the combos. They use ElementoSelected to pick one
            ' item or all of them.
            Case "GUA"
                CreateStampa_Guasti()
            Case "ATT"
                CreateStampa_Attivita()
            Case "SPO"
                CreateStampa_Spostamento()
            Case "LET"
                CreateStampa_Letture()
            Case "QRC"
                CreateStampa_QrCode()
            Case "VER"
                ' The movement prints share one routine, and MovimentoTipo must be set before the
                ' call. VER maps to "V", FON to "P" and NOT to "S".
                MovimentoTipo = "V"
                CreateStampa_Movimenti()
            Case "FON"
                MovimentoTipo = "P"
                CreateStampa_Movimenti()
            Case "NOT"
                MovimentoTipo = "S"
                CreateStampa_Movimenti()
            ' MOR has its own routine and does not use MovimentoTipo.
            Case "MOR"
                CreateStampa_MovimentiRicambio()
        End Select

        ' An unknown TipoStampa matches no case, so it carries on with only the common header
        ' data.
        MyLocalSettings.Logger.WriteLog("Print: document complete")

        ' The spool is written before anything is sent to the printer, so a failed print still
        ' leaves the file. The name joins the type, the print number and a 12-digit 24-hour
        ' timestamp, for example "prn_INC42_" followed by the digits and ".spool".
        CurTemplate.SaveSpool(GenFileManager.AppPath & "\stuff\spool\prn_" & TipoStampa & CurTemplate.PrgressivoStampa & "_" & Format$(Date.Now, "yyyyMMddHHmm") & ".spool", stringDec)

        ' The trace entry records the description and the print number.
        MyLocalSettings.Logger.Trace("Stampe", "Stampato documento: " & stringDec, "G", CurTemplate.PrgressivoStampa, "", "")
        ' A new printer object is built for each print, taking the printer name and port from
        ' local settings.
        Dim PrintDev As New clsPrint
        PrintDev.Stampante = MyLocalSettings.Stampante
        PrintDev.PortaPrn = MyLocalSettings.PortaPrn
        ' The text is taken once and the same stream is sent for every copy. The designer limits
        ' copies to between 1 and 5.
        PrintDev.OutPutStream = CurTemplate.GetText()
        ' The printer control sequences for line height, line start and end, and barcodes come
        ' from the template, so each template carries its own.
        PrintDev.Cmd_AltezzaNormale = CurTemplate.Cmd_AltezzaNormale
        PrintDev.Cmd_DoppiaAltezza = CurTemplate.Cmd_DoppiaAltezza
        PrintDev.Cmd_InizioLinea = CurTemplate.Cmd_InizioLinea
        PrintDev.Cmd_FineLinea = CurTemplate.Cmd_FineLinea
        PrintDev.Cmd_BarCodeStart = CurTemplate.Cmd_BarCodeStart
        PrintDev.Cmd_BarCodeEnd = CurTemplate.Cmd_BarCodeEnd
        Dim w As Integer
        ' Each pass sends one full copy.
        For w = 1 To CInt(numCopie.Value)
            PrintDev.Print()
        Next
        ' The wait cursor set earlier is restored only after the last copy has been sent.
        MyLocalSettings.Logger.WriteLog("Print: document printed")
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Prints the chosen template once with the current combo selections.
    ''' </summary>
    Private Sub MnuPrintAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuPrintAll.Click
        Stampa()
    End Sub

    ''' <summary>
    ''' Reprints the template for every company in the combo. Each Stampa call clears and rebuilds
    ''' the data, so each company gets its own merge and printed copies.
    ''' </summary>
    Private Sub MnuPrintSoc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuPrintSoc.Click
        ' With only the all entry there is nothing to loop over, so nothing prints.
        If cmbSocieta.Items.Count > 1 Then
            ' Index 0, "(Tutte)", is skipped. Each company gets a full print of its own, and the
            ' combo is left on the last company.
            For i As Integer = 1 To cmbSocieta.Items.Count - 1
                cmbSocieta.SelectedIndex = i
                Stampa()
            Next
        End If
    End Sub

    ''' <summary>
    ''' Runs the same batch as the company menu, but over concessionaires. The company selection is
    ''' left unchanged throughout.
    ''' </summary>
    Private Sub MnuPrintConc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuPrintConc.Click
        ' With only the (Tutti) entry, nothing prints.
        If CmbConcessionario.Items.Count > 1 Then
            ' Index 0, "(Tutti)", is skipped, and each concessionaire is printed in turn. The
            ' combo is left on the last one.
            For i As Integer = 1 To CmbConcessionario.Items.Count - 1
                CmbConcessionario.SelectedIndex = i
                Stampa()
            Next
        End If
    End Sub

End Class
