Imports System.IO
Imports System.Threading
Imports System.Xml
Imports Xunit

''' <summary>
''' The jobs that talk to the head office, against the MoneyGate stand-in. The receive path begins
''' behind the licence check: the tests set the program's registration state themselves.
''' </summary>
Public Class MoneyGateTests
    Implements IClassFixture(Of Sede)

    ''' <summary>
    ''' The class fixture. xUnit creates it once and passes the same instance to every test in the
    ''' class.
    ''' </summary>
    Private ReadOnly Sede As Sede

    Public Sub New(ByVal Sede As Sede)
        Me.Sede = Sede
        ' xUnit builds a new test instance for each test, so Ripristina and Azzera run before
        ' every test.
        Sede.Ripristina()
        Azzera()
        ' The in folder is later listed with Directory.GetFiles, which throws for a missing
        ' folder.
        For Each cartella As String In {"in", "backup", "recovery", "print", "spool"}
            GenFileManager.CheckPath("\stuff\" & cartella)
        Next
        GenFileManager.RefreshWorkName()
    End Sub

    <Fact>
    Public Sub FirstStartConfiguresTheGatewayAndReceivesTheDay()
        Dim u As New Utente(Sub(f)
                                ' The callback dispatches on the form's type name. Any other form
                                ' goes to RiceviEAccedi, which plays the sync and login screens.
                                Select Case f.GetType().Name
                                    Case "fLicenza" : CType(f, fLicenza).cmdAnnulla.PerformClick()
                                    Case "fGatewayMan"
                                        Dim g As fGatewayMan = f
                                        g.txtAdress.Text = Sede.Indirizzo : g.txtUID.Text = "mrossi" : g.TxtUPWD.Text = "segreta" : g.TxtSK.Text = "SEDE-01"
                                        ' The registration is set just before saving: the licence
                                        ' form was cancelled above, and receiving begins behind
                                        ' the licence check.
                                        IsRegistered = True
                                        g.cmdSalva.PerformClick()
                                    Case "fMain" : CType(f, fMain).MnuUscita.PerformClick()
                                    Case Else : RiceviEAccedi(f)
                                End Select
                            End Sub, Function(f) Not TypeOf f Is fMain OrElse CType(f, fMain).aListMenu.DataRows.Count > 0)
        Using u
            ModNoleggio.Main()
        End Using
        ' The licence form comes first and is cancelled. The rest follow the callbacks above.
        Assert.Equal(New String() {"fLicenza", "fStart", "fGatewayMan", "fSincronizzazione", "fLogin", "fMain"}, u.Finestre.Take(6))
        Assert.Contains(u.Messaggi, Function(m) m.StartsWith("La licenza non è valida"))
        Assert.Equal(Sede.Indirizzo, MyParameters.Gateways("MAN").URL)
        Assert.Equal("E7", MyLocalSettings.DefEsattore)
        Assert.True(MyLocaliLst.KeyExist("L101"))
        Assert.True(MyLocaliLst.KeyExist("L102"))
        Assert.Equal(9001, MyJobGuasti(1).IdGuasto)
        Assert.Equal(7001, MyJobMove(1).PianificazioneId)
        ' MyJobTodo is indexed from 1, hence Range(1, Count). MyMessage below is read the same
        ' way.
        Assert.Equal(New String() {"101 Controllare insegna", "102 Ritirare il contratto firmato"}, Enumerable.Range(1, MyJobTodo.Count).Select(Function(i) MyJobTodo(i).Idlocale & " " & MyJobTodo(i).Descrizione))
        Assert.Equal(New String() {"OUT Passare in ufficio per il nuovo listino", "OUT Da lunedi il giro Torino parte alle 8"}, Enumerable.Range(1, MyMessage.Count).Select(Function(i) MyMessage(i).Direzione & " " & MyMessage(i).Messaggio))
        Assert.True(File.Exists(Percorso("stuff", "print", "template_0.mdp")))
        ' Nothing is left in stuff\in after the import.
        Assert.Empty(Directory.GetFiles(Percorso("stuff", "in")))
    End Sub

    <Fact>
    Public Sub InviaERiceviSendsTheCollectedVenueThenReceivesTheDayAgain()
        Using u As New Utente(Sub(f)
                              End Sub)
            Ricevi()
            ' C1 of the first machine of venue 101 is set to 1250, and the work is saved.
            Raccogli(1250)
            Dim s As fSincronizzazione = Sincronizzazione()
            ' Sincronizza also restores IsRegistered after the click.
            Sincronizza(s.CmdInizializza)
            Attendi(Function() Fine(s))
            Assert.EndsWith(" Operazione completata con successo.", s.Lstlog.Items(0))
            ' Only one upload reaches the head office: the complete-work file.
            Assert.Equal(New String() {"0001_SendWorkComplete.xml"}, Sede.Ricevuti().Select(Function(x) Path.GetFileName(x)))
            Dim inviato As New XmlDocument
            inviato.Load(Sede.Ricevuti()(0))
            ' The XPath follows venue 101, machine 5001 and counter C1 to its NEW value, which
            ' must be the 1250 collected above.
            Assert.Equal("1250", inviato.SelectSingleNode("UPLOAD/WORK/LOCALI/L[ID='101']/APP/A[ID='5001']/CNT/CNTI[TP='C1']/NEW").InnerText)
            Assert.Equal("1", inviato.SelectSingleNode("UPLOAD/DTL/D[C='Locali lavorati']/N").InnerText)
            ' The day received again replaces the collection.
            Assert.Equal(0, MyJobLocali("L101").Apparecchi(1).Contatori("C1").cnNew)
            ' Fault 9001 comes back with the day received again.
            Assert.Equal(9001, MyJobGuasti(1).IdGuasto)
            s.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Work made on a day without venues is sent before the day is received again: a spare-part
    ''' move, two activities or a message written on the device, which outlives the day's package
    ''' received after it. The head office's own messages are not sent back, and alone they send
    ''' nothing.
    ''' </summary>
    <Theory>
    <InlineData("MA/MAI", 1)>
    <InlineData("AT/ATI", 2)>
    <InlineData("MSG/MSGI", 1)>
    <InlineData("MSG/MSGI", 0)>
    Public Sub InviaERiceviSendsWorkMadeOnADayWithoutVenues(ByVal Voci As String, ByVal Quante As Integer)
        Using u As New Utente(Sub(f)
                              End Sub)
            ' Empty fault and move lists leave the day with no venue work, so only what the device
            ' made can be sent.
            Sede.Modifica("GUASTI", Function(x) "<GUASTI/>")
            Sede.Modifica("MOVE", Function(x) "<MOVE/>")
            MyMessage.Clear()
            ' A device message with ToSend = 1 is queued only in the MSG case with Quante 1. With
            ' 0, the list holds only what Ricevi brings.
            If Voci = "MSG/MSGI" And Quante > 0 Then MyMessage.Add(New md_clsMessaggio With {.Messaggio = "Serve un ricambio", .ToSend = 1})
            ' The message file is saved before Ricevi, so the message is on disk when the day is
            ' received.
            MyMessage.saveMsgFile()
            Ricevi()
            For i As Integer = 1 To Quante
                Select Case Voci
                    Case "MA/MAI" : MyJobRicambiMove.Add(New md_clsRicambioMovimento With {.CodiceRicambio = "R77", .CodiceProvenienza = "MAG", .ToSend = 1})
                    Case "AT/ATI" : MyJobAttivita.Add(New md_clsAttivita With {.Idlocale = 101, .Descrizione = "Pulizia " & i})
                End Select
            Next
            ' Messages live in their own file, saved above, so only the spare-part and activity
            ' cases save the work file.
            If Voci <> "MSG/MSGI" Then GenFileManager.SaveFileWork("Test")
            Dim s As fSincronizzazione = Sincronizzazione()
            Sincronizza(s.CmdInizializza)
            Attendi(Function() Fine(s))
            ' Any upload at all is expected only when Quante > 0. For example, MSG/MSGI with 0
            ' expects no file.
            Assert.Equal(Quante > 0, Sede.Ricevuti().Any())
            If Quante > 0 Then
                Dim inviato As New XmlDocument
                inviato.Load(Sede.Ricevuti().Single())
                ' Voci is used as an XPath step pair: "AT/ATI" selects each ATI under AT whose TOS
                ' is 1, and the count must be 2.
                Assert.Equal(Quante, inviato.SelectNodes("UPLOAD/WORK/" & Voci & "[TOS='1']").Count)
            End If
            s.Close()
        End Using
    End Sub

    ''' <summary>
    ''' A sync started from the messages' own menu reloads them under new keys, and the list is
    ''' rebuilt when the sync screen closes, so a row still opens.
    ''' </summary>
    <Fact>
    Public Sub ASyncFromTheMessagesMenuRebuildsTheirList()
        Using u As New Utente(AddressOf RiceviEAccedi)
            Ricevi()
            Dim lista As New fMessaggi
            lista.AttivaForm()
            ' The sync screen opens through the callback RiceviEAccedi, which runs Invia e Ricevi
            ' and then Back.
            lista.MnuSincronizzazione.PerformClick()
            ToccaBottone(lista, lista.aListMenu, 1, 7)
            Assert.Equal("Passare in ufficio per il nuovo listino", Aperta(Of fDtlMessaggio)().txtMsg.Text)
            Aperta(Of fDtlMessaggio)().Dispose()
            lista.Dispose()
        End Using
    End Sub

    <Fact>
    Public Sub WithoutLicenceTheSyncFormOnlySends()
        Using u As New Utente(Sub(f)
                              End Sub)
            Ricevi()
            MyJobRicambiMove.Add(New md_clsRicambioMovimento With {.CodiceRicambio = "R77", .CodiceProvenienza = "MAG", .ToSend = 1})
            Raccogli(1250)
            ' Ricevi set the flag to True, so it is cleared afterwards to open the form
            ' unregistered.
            IsRegistered = False
            Dim s As fSincronizzazione = Sincronizzazione()
            Assert.True(s.ChkSoloInvio.Checked)
            Assert.False(s.ChkSoloInvio.Enabled)
            Assert.Equal("Invia", s.CmdInizializza.Text)
            s.CmdInizializza.PerformClick()
            ' This waits only for TmrOK to stop, without Fine's check of the log text.
            Attendi(Function() Not s.TmrOK.Enabled)
            Assert.Equal(New String() {"0001_SendWorkComplete.xml"}, Sede.Ricevuti().Select(Function(x) Path.GetFileName(x)))
            ' After the send, both the venues and the spare-part moves are emptied, and nothing is
            ' received into stuff\in.
            Assert.Equal(New Integer() {0, 0}, {MyJobLocali.Count, MyJobRicambiMove.Count})
            Assert.Empty(Directory.GetFiles(Percorso("stuff", "in")))
            s.Close()
        End Using
    End Sub

    <Fact>
    Public Sub AggiornaSendsTheWorkThenMergesNewFaultsAndFetchesTheirVenue()
        Using u As New Utente(Sub(f)
                              End Sub)
            SenzaIlLocale102()
            Ricevi()
            ' The head office adds venue 102 to the round and opens a fault there.
            Sede.Modifica("PARAM", Function(x) x.Replace(",101,</IDSLOC>", ",101,102,</IDSLOC>"))
            ' A new open fault, 9002, at venue 102 on machine 5002, placed inside the fault list's
            ' closing tag.
            Sede.Modifica("GUASTI", Function(x) x.Replace("</GU>", "<GUI><ID>9002</ID><IDL>102</IDL><DATAA>202501061015</DATAA><STATOG>Aperto</STATOG><DESCR>Lettore banconote</DESCR><APPID>5002</APPID><APPTP>AWP</APPTP><LIVU>Alto</LIVU><PROG>0</PROG></GUI></GU>"))
            Dim s As fSincronizzazione = Sincronizzazione()
            Sincronizza(s.CmdAggiorna)
            Attendi(Function() Fine(s))
            Assert.EndsWith(" Aggiornamento completato con successo.", s.Lstlog.Items(0))
            ' Aggiorna uploads SendWork, while Invia e Ricevi uploads SendWorkComplete.
            Assert.Equal(New String() {"0001_SendWork.xml"}, Sede.Ricevuti().Select(Function(x) Path.GetFileName(x)))
            ' The merge keeps fault 9001 and appends 9002 after it.
            Assert.Equal(New Long() {9001, 9002}, Enumerable.Range(1, MyJobGuasti.Count).Select(Function(i) CLng(MyJobGuasti(i).IdGuasto)))
            ' Venue 102 is fetched because the new fault names it, though the device never
            ' received it.
            Assert.Equal("Tabacchi Sole", MyJobLocali("L102").Nome)
            Assert.True(MyLocaliLst.KeyExist("L102"))
            s.Close()
        End Using
    End Sub

    ''' <summary>
    ''' The Log menu, opened, enlarges the log; its Verifica Orario asks the head office's time.
    ''' </summary>
    <Fact>
    Public Sub VerificaOrarioShowsTheServerTime()
        Using u As New Utente(Sub(f)
                              End Sub)
            Ricevi()
            Dim s As fSincronizzazione = Sincronizzazione()
            ' MenuItem raises Popup only through its non-public OnPopup, so reflection calls it to
            ' act as opening the Log menu.
            GetType(MenuItem).GetMethod("OnPopup", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(s.MnuLog, New Object() {EventArgs.Empty})
            ' Opening the menu moves the log's top to 40 and renames the menu to Funzioni.
            Assert.Equal(New Object() {40, "Funzioni"}, New Object() {s.Lstlog.Top, s.MnuLog.Text})
            s.MnuOrario.PerformClick()
            ' The server's time arrives asynchronously, so the test waits for the message.
            Attendi(Function() u.Messaggi.Any(Function(m) m.StartsWith("Orario Server: ")))
            Assert.Matches("^Orario Server: \d\d/\d\d/\d{4} \d\d:\d\d ver:MoneyGate stand-in", u.Messaggi.Last())
            s.Close()
        End Using
    End Sub

    <Fact>
    Public Sub InformazioniShowsTheChosenGatewayAndImpostaPredefinitoKeepsIt()
        Using u As New Utente(Sub(f)
                              End Sub)
            ' A second gateway, G2, is appended, so it becomes index 1 in the gateway combo.
            ScriviParametri(Parametri.Replace("</GW>", "<GWI><KEY>G2</KEY><ETI>Riserva</ETI><URL>127.0.0.1:1</URL><SKEY>SEDE-02</SKEY></GWI></GW>"))
            MyParameters.loadFileParameter(GenFileManager.AppPath & "\stuff\data\parameter.lstc")
            Dim s As fSincronizzazione = Sincronizzazione()
            s.CmbGateway.SelectedIndex = 1
            s.MnuInfo.PerformClick()
            s.MnuPredefinito.PerformClick()
            Assert.Equal("Gateway: Riserva" & vbCrLf & "Indirizzo: 127.0.0.1:1", u.Messaggi(0))
            ' A fresh settings object read from the ini file shows what MnuPredefinito saved to
            ' disk, not just the value in memory.
            Dim ini As New md_clsLocalSetting
            ini.loadFileIni(GenFileManager.PathIniFile)
            Assert.Equal("G2", ini.DefGateway)
            s.Close()
        End Using
    End Sub

    <Fact>
    Public Sub SearchWithTheHeadOfficeListsRemoteVenuesAndATapFetchesOne()
        Using u As New Utente(Sub(f)
                              End Sub)
            SenzaIlLocale102()
            Ricevi()
            MyLocalSettings.EnableMoneyGateSearch = 1
            Dim lista As New fListaLocali
            ' The search is enabled just above, before the list opens with "I".
            lista.AttivaForm("I")
            Assert.True(lista.MnuAll.Checked)
            lista.txtCerca.Text = "sole"
            ' The remote search answers asynchronously. The wait ends when there are two rows and
            ' the first is the venue the device lacks.
            Attendi(Function() lista.aListMenu.DataRows.Count = 2 AndAlso lista.aListMenu.DataRows(1)(1) = "Tabacchi Sole")
            Utente.ToccaRiga(lista, lista.aListMenu, 1)
            Dim scheda As fIncassoMain = Application.OpenForms.OfType(Of fIncassoMain)().Single()
            Assert.Equal("Tabacchi Sole", scheda.LblLocaleNome.Text)
            ' After the tap, venue 102 and its machine 5002 are in the device's work.
            Assert.Equal(5002, CLng(MyJobLocali("L102").Apparecchi(1).IdDb))
            ' The fetched venue is also saved to the serial's work file.
            Assert.Contains("<ID>102</ID>", File.ReadAllText(Percorso("stuff", MyLocalSettings.Seriale & "_work.lst")))
            scheda.Close()
            lista.Close()
        End Using
    End Sub

    <Fact>
    Public Sub AggiornaLocaleMergesTheHeadOfficeVenueIntoTheCollectionSheet()
        Using u As New Utente(Sub(f)
                              End Sub)
            Ricevi()
            ' Venue 101 is renamed, and machine 5009 is inserted before the end of its machine
            ' list. The match text spans the newline and indent before venue 102, so it depends on
            ' that exact layout.
            Sede.Modifica("LOCALI", Function(x) x.Replace("Bar Centrale", "Bar Centrale Due").Replace("</APP></L>" & vbLf & "  <L><ID>102", "<A><ID>5009</ID><NOME>AWP 9</NOME><CAT>AWP</CAT><TP>0</TP><CNT><CNTI><TP>C1</TP><OLD>0</OLD><NEW>0</NEW><PZ>1</PZ></CNTI><CNTI><TP>C2</TP><OLD>0</OLD><NEW>0</NEW><PZ>1</PZ></CNTI></CNT></A></APP></L>" & vbLf & "  <L><ID>102"))
            Dim scheda As New fIncassoMain
            scheda.AttivaForm(MyJobLocali("L101"))
            scheda.MnuAggiorna.PerformClick()
            ' The confirmation question comes first, then the done message.
            Assert.Equal(New String() {"Vuoi aggiornare il locale con i nuovi dati richiesti dal Money Gate?", "Locale Aggiornato"}, u.Messaggi)
            Assert.Equal("Bar Centrale Due", scheda.LblLocaleNome.Text)
            ' The venue had one machine, and the merge adds 5009, giving 2.
            Assert.Equal(2, MyJobLocali("L101").Apparecchi.Count)
            Assert.Contains("Bar Centrale Due", File.ReadAllText(Percorso("stuff", MyLocalSettings.Seriale & "_work.lst")))
            scheda.Close()
        End Using
    End Sub

    <Fact>
    Public Sub MachineHistoryComesFromTheHeadOfficeWhenTheDeviceHasNone()
        Using u As New Utente(Sub(f)
                              End Sub)
            SenzaIlLocale102()
            Ricevi()
            GenFileManager.AddLocaleUpdate(102)
            Dim guasto As New fdtlGuasto
            guasto.AttivaForm(New md_clsGuasto With {.IdLocale = 102, .ApparecchioId = 5002, .ApparecchioCategoria = "AWP"})
            ' The device has no history for machine 5002, so the history is asked of the head
            ' office.
            guasto.cmdStorico.PerformClick()
            Dim storico As fRiepilogo = Application.OpenForms.OfType(Of fRiepilogo)().Single()
            Assert.Equal(1, storico.aListMenu.DataRows.Count)
            ' The interventions file holds both the fetched history for 5002 and the existing
            ' entries for 5001.
            Assert.Contains("<IDAPP>5002</IDAPP>", File.ReadAllText(GenFileManager.PathInterventiFile))
            Assert.Contains("<IDAPP>5001</IDAPP>", File.ReadAllText(GenFileManager.PathInterventiFile))
            storico.Close()
            guasto.Close()
        End Using
    End Sub

    <Fact>
    Public Sub InterrogaAwpViaRetePollsUntilCompleteAndCreatesTheNetReadings()
        Dim u As New Utente(Sub(f)
                                If TypeOf f Is fLetture Then
                                    Dim letture As fLetture = f
                                    ' A shorter polling interval makes the test finish sooner.
                                    letture.tmrPolling.Interval = 100
                                    letture.MnuLeggi.PerformClick()
                                    ' The readings form closes once a reading exists or the
                                    ' progress label turns red, so a failed poll also ends the
                                    ' test.
                                    Quando(Function() MyJobLetture.Count > 0 OrElse letture.LblProgress.ForeColor = Drawing.Color.Red, Sub() letture.Close())
                                End If
                            End Sub)
        Using u
            Ricevi()
            Dim scheda As New fIncassoMain
            scheda.AttivaForm(MyJobLocali("L101"))
            scheda.MnuLeggiRete.PerformClick()
            scheda.Close()
        End Using
        ' Checked after the Using block, once the readings form has closed.
        Assert.Equal(1, MyJobLetture.Count)
        Assert.Equal(New String() {"Rete", "ID5001", "123456", "98765"},
                     New String() {MyJobLetture(1).Tipo, MyJobLetture(1).Identificativo, MyJobLetture(1).CNTOTIN, MyJobLetture(1).CNTOTOUT})
        ' Saved to be sent, as a reading by cable is.
        GenFileManager.LoadFileWork(0, 100)
        Assert.Equal(1, MyJobLetture(1).ToSend)
        Assert.EndsWith("~Lettura da rete: 1", MyJobLetture(1).StringaLetta)
    End Sub

    <Fact>
    Public Sub WrongCredentialsShowTheHeadOfficeError()
        Using u As New Utente(Sub(f)
                              End Sub)
            Ricevi()
            Raccogli(1250)
            ' The head office now expects another password, so the device's saved one no longer
            ' matches.
            Sede.Modifica("PARAM", Function(x) x.Replace("<REMPWD>segreta</REMPWD>", "<REMPWD>cambiata</REMPWD>"))
            Dim s As fSincronizzazione = Sincronizzazione()
            Sincronizza(s.CmdInizializza)
            Attendi(Function() Fine(s))
            Assert.Equal(Drawing.Color.Red, s.Lstlog.ForeColor)
            Assert.EndsWith(" Utente, password o site key non validi", s.Lstlog.Items(0))
            Assert.Empty(Sede.Ricevuti())
            ' The collected value is untouched because nothing was sent or received.
            Assert.Equal(1250, MyJobLocali("L101").Apparecchi(1).Contatori("C1").cnNew)
            s.Close()
            ' A direct search after the failure returns "" and shows the connection error message.
            Assert.Equal("", silWS_GetLocaleList("sole"))
            Assert.Equal("Si è verifcato un errore collegandosi a Sede", u.Messaggi.Last())
        End Using
    End Sub

    <Fact>
    Public Sub AnUnreachableServerIsAConnectionError()
        Using u As New Utente(Sub(f)
                              End Sub)
            Ricevi()
            Raccogli(1250)
            ' Port 1 on the loopback address, where the test expects no server to answer.
            MyParameters.Gateways("MAN").URL = "127.0.0.1:1"
            Dim s As fSincronizzazione = Sincronizzazione()
            Sincronizza(s.CmdInizializza)
            Attendi(Function() Fine(s))
            Assert.EndsWith(" Errore connessione", s.Lstlog.Items(0))
            Assert.Equal(1250, MyJobLocali("L101").Apparecchi(1).Contatori("C1").cnNew)
            s.Close()
            ' The venue fetch also returns "" and shows the same message.
            Assert.Equal("", silWS_GetLocaleForUpdate(101))
            Assert.Equal("Si è verifcato un errore collegandosi a Sede", u.Messaggi.Last())
        End Using
    End Sub

    <Fact>
    Public Sub AVenueTheHeadOfficeDoesNotKnowIsLeftAsItIs()
        Using u As New Utente(Sub(f)
                              End Sub)
            Ricevi()
            ' Venue 101 is renumbered in the head office's data, so the head office no longer
            ' knows id 101.
            Sede.Modifica("LOCALI", Function(x) x.Replace("<ID>101</ID>", "<ID>103</ID>"))
            Dim scheda As New fIncassoMain
            scheda.AttivaForm(MyJobLocali("L101"))
            scheda.MnuAggiorna.PerformClick()
            Assert.Equal("Si è verifcato un errore collegandosi a Sede", u.Messaggi.Last())
            Assert.Equal("Bar Centrale", scheda.LblLocaleNome.Text)
            ' The missing venue is recorded in the logger's file.
            Assert.Contains("Locale non trovato: 101", File.ReadAllText(MyLocalSettings.Logger.fileName))
            scheda.Close()
        End Using
    End Sub

    ''' <summary>
    ''' The day received into the empty device, as the sync form's receive step stores and imports it:
    ''' the head office's parameters, collector MROSSI (E7) and its gateway MAN.
    ''' </summary>
    Private Sub Ricevi()
        ' The head office's PARAM.xml is written as the device's parameter file, then loaded.
        ScriviParametri(File.ReadAllText(Path.Combine(Sede.Dati, "PARAM.xml")))
        MyParameters.loadFileParameter(GenFileManager.AppPath & "\stuff\data\parameter.lstc")
        MyLocalSettings.DefEsattore = "E7"
        MyLocalSettings.DefGateway = "MAN"
        IsRegistered = True
        Dim ws As New md_wsconnect With {.CurGateway = MyParameters.Gateways("MAN")}
        ' GetASO answers asynchronously: isBusy stays True until the reply arrives, hence the
        ' wait.
        ws.GetASO("LUN")
        Attendi(Function() Not ws.isBusy)
        ' Both assertions fail the test at once if the received day could not be imported.
        Assert.True(GenFileManager.WsGetASO(ws.WsContent))
        Assert.True(GenFileManager.workIsLoaded)
    End Sub

    ''' <summary>
    ''' The head office's rounds leave venue 102 out, so the device has not got it.
    ''' </summary>
    Private Sub SenzaIlLocale102()
        ' Removes 102 from the comma-separated id list, so ",101,102," becomes ",101,".
        Sede.Modifica("PARAM", Function(x) x.Replace(",101,102,", ",101,"))
    End Sub

    ''' <summary>
    ''' Venue 101 collected: its first machine's IN counter read and the sheet saved.
    ''' </summary>
    Private Shared Sub Raccogli(ByVal Ingresso As Double)
        Dim locale As md_clsLocale = MyJobLocali("L101")
        locale.Apparecchi(1).Contatori("C1").cnNew = Ingresso
        ' The flag is cleared before SaveFileWork. Raccogli is Shared and works only on the
        ' program's global state.
        locale.SkipOnSave = False
        GenFileManager.SaveFileWork("Test")
    End Sub

    Private Shared Function Sincronizzazione() As fSincronizzazione
        Dim s As New fSincronizzazione
        ' AttivaForm is called before Show.
        s.AttivaForm(False)
        s.Show()
        Return s
    End Function

    Private Shared Function Fine(ByVal s As fSincronizzazione) As Boolean
        ' The sync has finished when its timer has stopped and either the log is red for an error
        ' or its first line ends with "con successo.". That suffix matches both "Operazione
        ' completata con successo." and "Aggiornamento completato con successo.".
        Return Not s.TmrOK.Enabled AndAlso (s.Lstlog.ForeColor = Drawing.Color.Red OrElse s.Lstlog.Items(0).ToString().EndsWith("con successo."))
    End Function

    ''' <summary>
    ''' Lets the program run until Condizione holds.
    ''' </summary>
    Private Shared Sub Attendi(ByVal Condizione As Func(Of Boolean))
        ' A 30-second limit: the assertion fails the test with "Tempo scaduto" instead of hanging.
        Dim limite As Date = Date.Now.AddSeconds(30)
        While Not Condizione()
            Assert.True(Date.Now < limite, "Tempo scaduto")
            ' DoEvents pumps the message loop, so timers and callbacks on the UI thread run while
            ' the test waits.
            Application.DoEvents()
            Thread.Sleep(10)
        End While
    End Sub

    ''' <summary>
    ''' Clicks a sync button, then sets the registration again: the licence check of the form's first
    ''' request found no licence.
    ''' </summary>
    Private Shared Sub Sincronizza(ByVal Bottone As Renvaren.Controls.OutlookControls.ImageButton)
        Bottone.PerformClick()
        ' The click's first request ran the licence check, which found no licence and cleared the
        ' flag, so it is restored for the rest of the sync.
        IsRegistered = True
    End Sub

    ''' <summary>
    ''' Plays the sync screen (Invia e Ricevi, then Back once it is done) and the login after it.
    ''' </summary>
    Private Shared Sub RiceviEAccedi(ByVal f As Form)
        Select Case f.GetType().Name
            Case "fSincronizzazione"
                Dim s As fSincronizzazione = f
                Sincronizza(s.CmdInizializza)
                ' Back is clicked later, from a timer tick once the sync has finished, not while
                ' the callback is still running.
                Quando(Function() Fine(s), Sub() s.MnuBack.PerformClick())
            Case "fLogin"
                Dim login As fLogin = f
                ' The first user in the list, with PIN 1234.
                login.CmbUtenti.SelectedIndex = 0
                login.TxtPin.Text = "1234"
                login.cmdLogin.PerformClick()
        End Select
    End Sub

    ''' <summary>
    ''' Runs Azione on the UI thread as soon as Condizione holds.
    ''' </summary>
    Private Shared Sub Quando(ByVal Condizione As Func(Of Boolean), ByVal Azione As Action)
        ' A Windows Forms timer ticks through the message loop on the UI thread, so Condizione and
        ' Azione run there, but only while messages are pumped.
        Dim t As New Windows.Forms.Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               If Not Condizione() Then Return
                               ' The timer is disposed before Azione, so it cannot tick again even
                               ' if Azione pumps messages or throws.
                               t.Dispose()
                               Azione()
                           End Sub
        t.Start()
    End Sub
End Class
