Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports Renvaren.Controls.AdvancedList
Imports Xunit

''' <summary>
''' A collection round as the head office sends it: parameters, three venues (the first with two
''' gaming machines), the venue list, a work file that allows Incassi, a receipt template and a
''' readings list template; then the program's own start-up load (ScanFile) behind a licence that
''' the test itself sets.
''' </summary>
Friend Module Giro

    Public Const ParametriGiro As String = "<PARAM>" &
        "<GW><GWI><KEY>G1</KEY><ETI>Sede</ETI><URL>127.0.0.1:8731</URL><SKEY>SEDE-01</SKEY></GWI></GW>" &
        "<US><USI><ID>7</ID><NOME>Mario Rossi</NOME><PIN>1234</PIN><CASSA>0</CASSA><TIPO>E</TIPO><CODE>MROSSI</CODE></USI></US>" &
        "<SO><SOI><ID>1</ID><NOME>Giochi Nord Srl</NOME><IND>Via Po 1</IND><LOC>Torino</LOC><PI>01234567890</PI></SOI></SO>" &
        "<CR><CRI><ID>1</ID><NOME>Concessionario Uno</NOME><MACRO>CU</MACRO></CRI></CR>" &
        "<GR><GRI><ID>3</ID><GIORNO>MER</GIORNO><TEXT>Centro</TEXT><ESATTORE>7</ESATTORE><IDSLOC>,101,102,103,</IDSLOC></GRI></GR>" &
        "</PARAM>"

    ' AWP Uno splits 10% of the entries to the venue (gross), AWP Due 50% of the net.
    Public Const Locali As String = "<LOCALI>" &
        "<L><ID>101</ID><NOME>Bar Centrale</NOME><IND>Via Roma 1</IND><LOCALIITA>Torino</LOCALIITA><IDSOC>1</IDSOC><APP>" &
        "<A><ID>5001</ID><NOME>AWP Uno</NOME><CODE>AWP1</CODE><IDENT>IDA5001</IDENT><CAT>NSL</CAT><COMMA>1</COMMA><TPINC>3</TPINC><IDSOC>1</IDSOC><IDCON>1</IDCON>" &
        "<PERCNETTO>0</PERCNETTO><PREU>13.5</PREU><AAMS>0.5</AAMS><PERDIV>10</PERDIV><CNT><CNTI><TP>C1</TP><OLD>1000</OLD><PZ>1</PZ></CNTI><CNTI><TP>C2</TP><OLD>800</OLD><PZ>1</PZ></CNTI></CNT></A>" &
        "<A><ID>5002</ID><NOME>AWP Due</NOME><CODE>AWP2</CODE><IDENT>IDA5002</IDENT><CAT>NSL</CAT><COMMA>1</COMMA><TPINC>3</TPINC><IDSOC>1</IDSOC><IDCON>1</IDCON>" &
        "<PERCNETTO>-1</PERCNETTO><PREU>13.5</PREU><AAMS>0.5</AAMS><PERDIV>50</PERDIV><CNT><CNTI><TP>C1</TP><OLD>2000</OLD><PZ>1</PZ></CNTI><CNTI><TP>C2</TP><OLD>1500</OLD><PZ>1</PZ></CNTI></CNT></A>" &
        "</APP></L>" &
        "<L><ID>102</ID><NOME>Tabacchi Sole</NOME><IND>Corso Francia 3</IND><LOCALIITA>Torino</LOCALIITA><IDSOC>1</IDSOC>" &
        "<LDS><LS><ID>4</ID><FK>1</FK><DEB>500</DEB><VER>100</VER><TPCL>5</TPCL><VACL>10</VACL><CONC>CU</CONC></LS></LDS>" &
        "<SOSP><SOSPI><TP>P</TP><IMP>40</IMP><IDSOC>1</IDSOC></SOSPI></SOSP><APP>" &
        "<A><ID>5011</ID><NOME>AWP Sole</NOME><IDENT>IDA5011</IDENT><CAT>NSL</CAT><COMMA>1</COMMA><TPINC>3</TPINC><IDSOC>1</IDSOC>" &
        "<PERCNETTO>-1</PERCNETTO><PERDIV>50</PERDIV><CNT><CNTI><TP>C1</TP><OLD>1000</OLD><PZ>1</PZ></CNTI><CNTI><TP>C2</TP><OLD>800</OLD><PZ>1</PZ></CNTI></CNT></A>" &
        "</APP></L>" &
        "<L><ID>103</ID><NOME>Pizzeria Roma</NOME><IND>Via Nizza 20</IND><LOCALIITA>Moncalieri</LOCALIITA><IDSOC>1</IDSOC><APP/></L>" &
        "</LOCALI>"

    Public Const ListaLocali As String = "<LOCLST>" &
        "<LL><ID>101</ID><NOME>Bar Centrale</NOME><LOC>Torino</LOC><AWP>2</AWP></LL>" &
        "<LL><ID>102</ID><NOME>Tabacchi Sole</NOME><LOC>Torino</LOC><AWP>1</AWP></LL>" &
        "<LL><ID>103</ID><NOME>Pizzeria Roma</NOME><LOC>Moncalieri</LOC><AWP>0</AWP></LL></LOCLST>"

    ' A cable reading of AWP Uno and a QR code of AWP Due, counters in cents.
    Public Const LettureEQrCode As String =
        "<LS><LSI><DATA>202612150900</DATA><ST>113~0008~15.12.26~IDA5001~00~150000~115000~~0000~0~0~0~NULL~</ST></LSI></LS>" &
        "<QR><QRI><CODE>IDA5002</CODE><TP>QRPER</TP><INFO>QRPER,15.12.2026,IDA5002,09.00,01.12.2026,09.00,240000,123456789,0,0,0,0,0,0,0,0</INFO></QRI></QR>"

    Public Const Ricevuta As String = "<PRN><TITLE>Ricevuta incasso</TITLE><AREA>INC</AREA><FILTER>ALL</FILTER><BK>" &
        "<BKI><KY>B1</KY><TG>T</TG><EL><ELI><KY>E1</KY><TG>EFTEXT</TG><DV>RICEVUTA</DV><AL>C</AL><FS>L</FS></ELI>" &
        "<ELI><KY>E2</KY><TG>LOCNAME</TG><CP>Locale:</CP><AL>L</AL><FS>N</FS></ELI></EL></BKI>" &
        "<BKI><KY>B2</KY><TG>DM</TG><EL><ELI><KY>E1</KY><TG>APPETICHE</TG><AL>L</AL><FS>N</FS></ELI>" &
        "<ELI><KY>E2</KY><TG>APPTOTESA</TG><CP>Esattore</CP><AL>R</AL><FS>N</FS></ELI></EL></BKI>" &
        "<BKI><KY>B3</KY><TG>T</TG><EL><ELI><KY>E1</KY><TG>TOTESATTORE</TG><CP>TOTALE</CP><AL>R</AL><FS>L</FS></ELI>" &
        "<ELI><KY>E2</KY><TG>BCLOC</TG><AL>C</AL><FS>N</FS></ELI></EL></BKI></BK></PRN>"

    Public Const ListaLetture As String = "<PRN><TITLE>Letture</TITLE><AREA>LET</AREA><BK>" &
        "<BKI><KY>B1</KY><TG>DM</TG><EL><ELI><KY>E0</KY><TG>LETTDATA</TG><AL>L</AL><FS>N</FS></ELI><ELI><KY>E1</KY><TG>LETIDE</TG><AL>L</AL><FS>N</FS></ELI>" &
        "<ELI><KY>E2</KY><TG>LETCN1</TG><CP>IN</CP><AL>R</AL><FS>N</FS></ELI>" &
        "<ELI><KY>E3</KY><TG>LETCN2</TG><CP>OUT</CP><AL>R</AL><FS>N</FS></ELI></EL></BKI></BK></PRN>"

    Public Sub Prepara(Optional ByVal AltroLavoro As String = "")
        Azzera()
        Thread.CurrentThread.CurrentCulture = New CultureInfo("it-IT")
        SeparatoreDecimale = "," : SeparatoreMigliaia = "."
        For Each cartella As String In {"print", "spool", "recovery"}
            Directory.CreateDirectory(Percorso("stuff", cartella))
        Next
        If Directory.Exists(Percorso("device")) Then Directory.Delete(Percorso("device"), True)
        Environment.SetEnvironmentVariable("DEVICE_DIR", Percorso("device"))
        ScriviParametri(ParametriGiro)
        Cripta(Locali, "locali")
        File.WriteAllText(Percorso("stuff", "data", "localilist.lst"), ListaLocali)
        File.WriteAllText(Percorso("stuff", MyLocalSettings.Seriale & "_work.lst"), "<WORK><AUTH>I:1|G:1|A:1|S:1|</AUTH><DEVICECFG>|</DEVICECFG>" & AltroLavoro & "</WORK>")
        File.WriteAllText(Percorso("stuff", "print", "template_1.mdp"), Ricevuta)
        File.WriteAllText(Percorso("stuff", "print", "template_2.mdp"), ListaLetture)
        MyLocalSettings.Stampante = "INTERNA"
        GenFileManager = New md_clsFileManager
        IsRegistered = True
        Errori.Clear()
        GenFileManager.ScanFile()
    End Sub

    Public Sub Cripta(ByVal Xml As String, ByVal Nome As String)
        File.WriteAllText(Percorso("stuff", "data", Nome & ".lst"), Xml)
        Assert.True(New md_clsAloCrypt().encrypt3DES(True, Percorso("stuff", "data", Nome & ".lst"), Percorso("stuff", "data", Nome & ".lstc")))
        File.Delete(Percorso("stuff", "data", Nome & ".lst"))
    End Sub

    ''' <summary>
    ''' The venue taken into the day's work from the venue list, as a tap on its row does.
    ''' </summary>
    Public Function Prendi(ByVal Id As Long) As md_clsLocale
        GenFileManager.AddLocaliJob(MyLocaliLst("L" & Id).Index, Id, "test")
        MyJobLocali("L" & Id).VerificaSocietaConcessionari()
        Return MyJobLocali("L" & Id)
    End Function

    ''' <summary>
    ''' New counter readings of a machine, kept as the machine sheet keeps them.
    ''' </summary>
    Public Sub Leggi(ByVal Apparecchio As md_clsApparecchio, ByVal ParamArray Letture() As Double)
        For i As Integer = 1 To Letture.Length
            Apparecchio.Contatori(i).cnNew = Letture(i - 1)
        Next
        Apparecchio.Refresh()
        Apparecchio.SetOn()
    End Sub

    Public Function Riga(ByVal Lista As AdvancedList, ByVal Chiave As String) As Integer
        For i As Integer = 0 To Lista.DataRows.Count - 1
            If Lista.DataRows(i)(Lista.DataRows(i).FieldCount - 1) = Chiave Then Return i
        Next
        Throw New ArgumentException("Nessuna riga " & Chiave)
    End Function

    ''' <summary>
    ''' A tap on cell Cella of a list row, raised as the list's Evento (CellClick, ButtonClick, RowSelect).
    ''' </summary>
    Public Sub Tocca(ByVal f As Form, ByVal Lista As AdvancedList, ByVal Riga As Integer, ByVal Cella As Integer, ByVal Evento As String)
        Gestore(f, Lista.Name & "_" & Evento, Lista, New CellEventArgs(Lista.DataRows(Riga), Riga, Cella))
    End Sub

    Public Sub Gestore(ByVal f As Form, ByVal Nome As String, ByVal Mittente As Object, ByVal e As EventArgs)
        f.GetType().GetMethod(Nome, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, New Object() {Mittente, e})
    End Sub

    Public Sub Scheda(ByVal f As fIncassoMain, ByVal Indice As Integer)
        f.TblLocale.SelectedIndex = Indice
        Gestore(f, "TblLocale_Click", f.TblLocale, EventArgs.Empty)
    End Sub

    Public ReadOnly Errori As New List(Of Exception)

    ''' <summary>
    ''' The user's script for a window; if it fails, the window is closed so the job goes on,
    ''' and the failure is kept in Errori.
    ''' </summary>
    Public Function Copione(ByVal Azioni As Action(Of Form)) As Action(Of Form)
        Return Sub(f)
                   Try
                       Azioni(f)
                   Catch ex As Exception
                       Errori.Add(ex)
                       f.Close()
                   End Try
               End Sub
    End Function

    Public Function Stampato() As String
        Return File.ReadAllText(Percorso("device", "printer.txt"))
    End Function
End Module

Public Class IncassiTests

    ''' <summary>
    ''' The collector opens Incassi, taps Bar Centrale, reads the counters and types the cash found
    ''' in both machines (5,00 short on the second), books a new advance of 50,00 and goes back.
    ''' </summary>
    <Fact>
    Public Sub CollectingAVenueWithTwoMachinesKeepsItsAmountsInTheWorkFile()
        Prepara()
        Dim letture As New Queue(Of String)({"1500", "1150", "2400", "1700"}), effettivi As New Queue(Of String)({"150", "195"})
        Dim u As New Utente(Copione(Sub(f)
                                Select Case True
                                    Case TypeOf f Is fApparecchio
                                        Dim a As fApparecchio = f
                                        Tocca(a, a.aListMenuA, Riga(a.aListMenuA, "CN_C1"), 0, "CellClick")
                                        Tocca(a, a.aListMenuA, Riga(a.aListMenuA, "INC"), 0, "CellClick")
                                        a.MnuBack.PerformClick()
                                    Case TypeOf f Is dtlContatore
                                        Dim d As dtlContatore = f
                                        d.txtAttuale.Text = letture.Dequeue() : d.btnF.PerformClick()
                                        d.txtAttuale.Text = letture.Dequeue() : d.cmdSalva.PerformClick()
                                    Case TypeOf f Is dtlIncasso
                                        Dim d As dtlIncasso = f
                                        d.txteffettivo.Text = effettivi.Dequeue() : d.cmdSalva.PerformClick()
                                    Case TypeOf f Is fdtlAcconto
                                        Dim d As fdtlAcconto = f
                                        d.txtImporto.Text = "50" : d.cmdSalva.PerformClick()
                                End Select
                            End Sub))
        Using u
            Dim lista As New fListaLocali
            lista.AttivaForm("I")
            Tocca(lista, lista.aListMenu, Riga(lista.aListMenu, "LL1"), 0, "CellClick")
            Dim foglio As fIncassoMain = Application.OpenForms.OfType(Of fIncassoMain).Single()
            Scheda(foglio, 1)
            Tocca(foglio, foglio.aListMenuA, 0, 5, "ButtonClick")
            Tocca(foglio, foglio.aListMenuA, 1, 5, "ButtonClick")
            Scheda(foglio, 0)
            Tocca(foglio, foglio.aListMenuA, Riga(foglio.aListMenuA, "ACC"), 1, "ButtonClick")
            foglio.MnuBack.PerformClick()
            lista.AttivaForm("I")
            Assert.Equal(New String() {"L101", "LL2", "LL3"}, Enumerable.Range(0, lista.aListMenu.DataRows.Count).Select(Function(i) lista.aListMenu.DataRows(i)(lista.aListMenu.DataRows(i).FieldCount - 1)))
            lista.Close()
        End Using
        Assert.Empty(u.Messaggi)
        Assert.Empty(Errori)

        GenFileManager.LoadFileWork(0, 100)
        Dim bar As md_clsLocale = MyJobLocali("L101")
        Assert.Equal(1, bar.CheckProgressivo)
        Assert.Equal(275.5, bar.IncassoEsattore)
        Assert.Equal(119.5, bar.IncassoLocale)
        Assert.Equal(50, bar.Acconti.Totale("N"))
        Assert.Equal(New Double() {1500, 1150, 150}, {bar.Apparecchi(1).Contatori("C1").cnNew, bar.Apparecchi(1).Contatori("C2").cnNew, bar.Apparecchi(1).Incasso})
        Assert.Equal(New Double() {2400, 1700, 5, 195}, {bar.Apparecchi(2).Contatori("C1").cnNew, bar.Apparecchi(2).Contatori("C2").cnNew, bar.Apparecchi(2).Scarto, bar.Apparecchi(2).Incasso})
        Assert.True(bar.Apparecchi(1).Progressivo > 0 And bar.Apparecchi(2).Progressivo > 0)
    End Sub

    ''' <summary>
    ''' Each collection type reads its own counters: cash takes the new reading alone, a coin
    ''' counter one difference, differential types take IN less OUT, summed types add, a test
    ''' machine collects nothing, VLTs use their own counters, and a counter read below its old
    ''' value stops the collection.
    ''' </summary>
    <Theory>
    <InlineData(0, "NSL", 120, 50, 120, 0, 0, 0, 0)>
    <InlineData(1, "NSL", 120, 1000, 1120, 0, 0, 0, 0)>
    <InlineData(3, "NSL", 150, 1000, 1500, 800, 1150, 0, 0)>
    <InlineData(3, "NSL", 0, 1000, 900, 800, 850, 0, 0)>
    <InlineData(4, "NSL", 100, 1000, 1500, 800, 1100, 50, 150)>
    <InlineData(5, "NSL", 150, 1000, 1100, 800, 850, 0, 0)>
    <InlineData(8, "NSL", 0, 1000, 1500, 800, 1150, 0, 0)>
    <InlineData(9, "VLT", 300, 1000, 1500, 800, 1000, 0, 0)>
    <InlineData(10, "VLT", 150, 1000, 1500, 800, 1150, 0, 0)>
    Public Sub EachCollectionTypeReadsItsOwnCounters(ByVal Tipo As Integer, ByVal Categoria As String, ByVal Atteso As Double, ByVal Old1 As Double, ByVal New1 As Double, ByVal Old2 As Double, ByVal New2 As Double, ByVal Old3 As Double, ByVal New3 As Double)
        Dim a As New md_clsApparecchio
        a.Init()
        a.TipoIncasso = Tipo : a.Categoria = Categoria : a.Progressivo = 1
        a.Contatori.Add("C1", Old1, New1, 1)
        a.Contatori.Add("C2", Old2, New2, 1)
        a.Contatori.Add("C3", Old3, New3, 1)
        a.Refresh()
        Assert.Equal(Atteso, a.Incasso)
    End Sub

    ''' <summary>
    ''' Tabacchi Sole owes 40,00 from before and a stability-law levy of 10% of its share: both
    ''' come off the venue's cash share and go to the collector; a levy above the share is cut to it.
    ''' </summary>
    <Fact>
    Public Sub SospesiAndLdsRecoveryMoveTheVenueShareToTheCollector()
        Prepara()
        StringaConfigurazione = "|SOSRSS|"
        Dim sole As md_clsLocale = Prendi(102)
        Leggi(sole.Apparecchi(1), 1400, 1000)
        sole.ExecutePrelievoLDS()
        sole.ExecuteRientro()
        Assert.Equal(New Double() {100, 10, 40}, {sole.IncassoLocale, sole.Sospesi.Totale("L"), sole.Sospesi.Totale("R")})
        Assert.Equal(150, sole.IncassoEsattore)
        Assert.Equal(50, sole.IncassoLocaleEffettivo)
        Assert.Equal(0, sole.Sospesi.Saldo)
        Assert.True(sole.Sospesi("L_C:4_S:1").Progressivo > 0)

        sole.LeggeStabilita(1).ValoreCalcolo = 250
        sole.ExecutePrelievoLDS()
        Assert.Equal(100, sole.Sospesi.Totale("L"))
        StringaConfigurazione = "|"
    End Sub

    ''' <summary>
    ''' A rounding in the venue's favour moves money from the company share to the venue's, and
    ''' the collector carries that much less; the company's comma 6 and other shares still add up to it.
    ''' </summary>
    <Fact>
    Public Sub RoundingsMoveMoneyFromTheCompanyToTheVenue()
        Prepara()
        Dim bar As md_clsLocale = Prendi(101)
        Leggi(bar.Apparecchi(1), 1500, 1150)
        Dim prima As Double() = {bar.IncassoEsattore, bar.IncassoLocale, bar.IncassoSocieta}
        Assert.True(bar.Sconti.Add("C6", 1, 0, 0, 5).Progressivo > 0)
        Assert.Equal(New Double() {prima(0) - 5, prima(1) + 5, prima(2) - 5}, {bar.IncassoEsattore, bar.IncassoLocale, bar.IncassoSocieta})
        Assert.Equal(prima(1) + 5, bar.IncassoLocaleC6)
        Assert.True(bar.Sconti.Add("BN", 1, 0, 0, 3).Progressivo > 0)
        Assert.Equal(bar.IncassoSocieta, bar.IncassoSocietaC6 + bar.IncassoSocietaNonC6)
    End Sub

    ''' <summary>
    ''' A use of the float is refused without a venue; for a collected venue it is saved, raises
    ''' what the collector carries from it and is listed in the full summary print, whose venue
    ''' total is the sheet's.
    ''' </summary>
    <Fact>
    Public Sub UsingTheFloatNeedsAVenueAndAddsToWhatTheCollectorCarries()
        Prepara()
        Dim bar As md_clsLocale = Prendi(101)
        Leggi(bar.Apparecchi(1), 1500, 1150)
        bar.SomeThingAsChanged()
        Dim u As New Utente(Copione(Sub(f)
                                Dim d As fdtlMovimento = f
                                d.txtImporto.Text = "30"
                                d.cmdSalva.PerformClick()
                                If d.Visible Then d.cmbLocale.SelectedIndex = 1 : d.cmdSalva.PerformClick()
                            End Sub))
        Using u
            Call New fdtlMovimento().AttivaForm(New md_clsMovimento With {.Tipo = "U"})
        End Using
        Assert.Equal(New String() {"L'utilizzo del fondo è ammesso solo se collegato ad un locale"}, u.Messaggi)
        Assert.Equal(30, bar.SaldoCassa)
        Assert.Equal(130, bar.IncassoEsattore)
        DoRiepilogo()
        Using riepilogo As fRiepilogo = Application.OpenForms.OfType(Of fRiepilogo).Single()
            riepilogo.MnuStampaC.PerformClick()
        End Using
        Assert.Contains(vbCrLf & "UTILIZZI" & vbCrLf & "(Indicare)" & vbCrLf & Space(27) & "30,00" & vbCrLf, Stampato())
        Assert.Contains(vbCrLf & "Tot Esattore:" & Space(13) & "130,00" & vbCrLf, Stampato())
        GenFileManager.LoadFileWork(0, 100)
        Assert.Equal(30, MyJobMovimenti.TotaleLocale(101, "U"))
    End Sub

    ''' <summary>
    ''' Without a licence a machine read on a venue taken from the list gets no progressive
    ''' number, so the venue is neither an incasso job nor saved.
    ''' </summary>
    <Fact>
    Public Sub WithoutALicenceTheCollectionIsNeitherListedNorSaved()
        Prepara()
        IsRegistered = False
        Using u As New Utente(Sub(f)
                              End Sub), lista As New fListaLocali
            lista.AttivaForm("I")
            Tocca(lista, lista.aListMenu, Riga(lista.aListMenu, "LL1"), 0, "CellClick")
            Application.OpenForms.OfType(Of fIncassoMain).Single().Close()
            Dim bar As md_clsLocale = MyJobLocali("L101")
            Leggi(bar.Apparecchi(1), 1500, 1150)
            bar.VerificaProgressivi()
            GenFileManager.SaveFileWork("test")
            Assert.Equal(New String() {"La versione non è registrata! I dati non saranno salvati."}, u.Messaggi)
            Assert.Equal(0, bar.Apparecchi(1).Progressivo)
            Assert.Equal(0, bar.CheckProgressivo)
        End Using
        Assert.DoesNotContain("<ID>101</ID>", File.ReadAllText(Percorso("stuff", MyLocalSettings.Seriale & "_work.lst")))
    End Sub

    ''' <summary>
    ''' "Utilizza Lettura AWP" and "Utilizza QRCode AWP" set IN and OUT of the machine whose
    ''' code the reading carries.
    ''' </summary>
    <Fact>
    Public Sub StoredReadingsAndQrCodesSetTheMachineCounters()
        Prepara(LettureEQrCode)
        Dim bar As md_clsLocale = Prendi(101)
        Using u As New Utente(Sub(f)
                              End Sub), foglio As New fIncassoMain
            foglio.AttivaForm(bar)
            foglio.MnuLetture.PerformClick()
            foglio.MnuQrCode.PerformClick()
            Assert.Equal(2, u.Messaggi.Count)
        End Using
        Assert.Equal(New Double() {1500, 1150, 1}, {bar.Apparecchi(1).Contatori("C1").cnNew, bar.Apparecchi(1).Contatori("C2").cnNew, bar.Apparecchi(1).LetturaAutomatica})
        Assert.Equal(New Double() {2400, 1234567.89, 2}, {bar.Apparecchi(2).Contatori("C1").cnNew, bar.Apparecchi(2).Contatori("C2").cnNew, bar.Apparecchi(2).LetturaAutomatica})
    End Sub

    ''' <summary>
    ''' "Conta Soldi" from the venue sheet (already saved): the coins typed in are booked on the
    ''' machine chosen in the list as its real collection, written to the work file at once, and
    ''' saved as one bag per coin.
    ''' </summary>
    <Fact>
    Public Sub CountingMoneyByHandBooksTheChosenMachineAndMakesBags()
        Prepara()
        Dim bar As md_clsLocale = Prendi(101)
        Leggi(bar.Apparecchi(1), 1500, 1150)
        bar.ResetChanges()
        Using u As New Utente(Sub(f)
                              End Sub), conta As New dtlConteggio
            conta.AttivaForm(bar.Key, "")
            conta.Show()
            conta.cmbApparecchio.SelectedIndex = 1
            conta.tot_2.Text = "60" : conta.tot_1.Text = "25" : conta.tot_50.Text = "5"
            Gestore(conta, "tot_50_LostFocus", conta.tot_50, EventArgs.Empty)
            conta.cmdIncasso.PerformClick()
            conta.cmdSalva.PerformClick()
            Assert.Equal(New String() {"Operazione effettuata"}, u.Messaggi)
        End Using
        Dim sacchi As md_clsSacco() = Enumerable.Range(1, MyJobSacchi.Count).Select(Function(i) MyJobSacchi(i)).ToArray()
        Assert.Equal(New Double() {25, 120, 2.5}, sacchi.Select(Function(s) s.ImportoUnitario * s.Quantità))
        Assert.All(sacchi, Sub(s) Assert.True(s.Progressivo > 0 And s.IdApparecchio = 5001))
        GenFileManager.LoadFileWork(0, 100)
        bar = MyJobLocali("L101")
        Assert.Equal(New Double() {2.5, 147.5}, {bar.Apparecchi(1).Scarto, bar.Apparecchi(1).Incasso})
    End Sub

    ''' <summary>
    ''' "Stampa" on the collected venue fills the receipt and sends it to the built-in printer,
    ''' keeping a spool copy; the readings list prints the date and both counters of each reading.
    ''' </summary>
    <Fact>
    Public Sub PrintTemplatesAreFilledAndSentToTheBuiltInPrinter()
        Prepara(LettureEQrCode)
        Dim bar As md_clsLocale = Prendi(101)
        Leggi(bar.Apparecchi(1), 1500, 1150)
        Leggi(bar.Apparecchi(2), 2400, 1700)
        Dim stampa As Action(Of Form) = Sub(f)
                                            Dim s As fStampa = f
                                            Tocca(s, s.aListMenuA, 0, 0, "RowSelect")
                                            s.MnuPrintAll.PerformClick()
                                            s.MnuBack.PerformClick()
                                        End Sub
        Using u As New Utente(Copione(stampa))
            DoStampaIncassi(bar)
            DoStampa("LET", -1)
            Assert.Empty(u.Messaggi)
            Assert.Empty(Errori)
        End Using
        Dim righe As String() = Stampato().Split({vbCrLf}, StringSplitOptions.None)
        Assert.Equal(New String() {"[opt 0x10]" & Space(12) & "RICEVUTA", "Locale: Bar Centrale",
                                   "IDA5001 AWP Uno", "Esattore" & Space(18) & "100,00", "IDA5002 AWP Due", "Esattore" & Space(18) & "128,00",
                                   "[opt 0x10]TOTALE" & Space(20) & "228,00", "[barcode 0x49 h=75 w=3 align=2] LOC00000101"}, righe.Take(8).Select(Function(r) r.Split(vbLf)(0)))
        Assert.Contains("15/12/2026" & vbCrLf & "IDA5001" & vbCrLf & "IN" & Space(24) & "150000" & vbCrLf & "OUT" & Space(23) & "115000" & vbCrLf, Stampato())
        Assert.Contains("<PRN>LLRICEVUTA", File.ReadAllText(Directory.GetFiles(Percorso("stuff", "spool"), "prn_INC*.spool").Single()).Replace(" ", ""))

        ' The print of all venues, first of the change machines only, then of all types: each
        ' venue's machines and totals stand in its own row.
        Leggi(Prendi(102).Apparecchi(1), 1300, 900)
        Dim tutti As Action(Of Form) = Sub(f)
                                           Dim s As fStampa = f
                                           Tocca(s, s.aListMenuA, 0, 0, "RowSelect")
                                           s.CmbTipoApparecchio.SelectedIndex = 4
                                           s.MnuPrintAll.PerformClick()
                                           s.CmbTipoApparecchio.SelectedIndex = 0
                                           s.MnuPrintAll.PerformClick()
                                           s.MnuBack.PerformClick()
                                       End Sub
        Using u As New Utente(Copione(tutti))
            DoStampa("INC", -1)
            Assert.Empty(Errori)
        End Using
        Assert.Contains("IDA5011 AWP Sole" & vbCrLf, Stampato())
    End Sub
End Class
