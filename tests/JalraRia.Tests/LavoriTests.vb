Imports System.IO
Imports System.Reflection
Imports Renvaren.Controls.AdvancedList
Imports Xunit

''' <summary>
''' The main-menu jobs that work on the device alone, each on a device set up from a package of the
''' head office, with its result read back from the work file, the ini, the message file or the
''' printer.
''' </summary>
Public Class LavoriTests
    Implements IDisposable

    ''' <summary>
    ''' Closes the test's windows, and a new file manager drops the venues file that the package's
    ''' import keeps decrypted.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' OpenForms is copied to an array first, because disposing a form removes it from the
        ' collection being walked.
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToArray()
            f.Dispose()
        Next
        ' xUnit builds a new instance of this class for each test and disposes it afterwards, so
        ' this reset follows every test.
        GenFileManager = New md_clsFileManager
    End Sub

    <Fact>
    Public Sub UnGuastoApertoDaUnLocaleFinisceNelLavoroConIlSuoStorico()
        Importa()
        Using u As New Utente(Sub(f)
                              End Sub)
            ' Mode "G" opens the venue list for faults.
            Dim lista As fListaLocali = ApriLista("G")
            ' Row 1 is the venue with id 101 here, so the tap opens a new fault for it, as the
            ' IdLocale asserted below shows.
            Utente.ToccaRiga(lista, lista.aListMenu, 1)
            Dim scheda As fdtlGuasto = Aperta(Of fdtlGuasto)()
            ' With these indexes the saved fault carries machine 5001 (category NSL), urgency
            ' "Alto", reporter 2, intervention type 3 and technician 8. Type 3 and technician 8
            ' are the package's INT cause and its technician user.
            scheda.cmbApparecchio.SelectedIndex = 1
            scheda.CmbUrgenza.SelectedIndex = 0
            scheda.CmbSegnalato.SelectedIndex = 2
            scheda.cmbTipoIntervento.SelectedIndex = 1
            scheda.cmbTecnico.SelectedIndex = 1
            scheda.OptStatoMF.Checked = True
            scheda.txtDescrizione.Text = "Non accetta monete"
            scheda.txtNoteIntervento.Text = "Sostituita gettoniera"
            scheda.txtRif.Text = "TK-77"
            ' The history shows the package's maintenance record, coded G01, for machine 5001.
            scheda.cmdStorico.PerformClick()
            Assert.Contains(Aperta(Of fRiepilogo)().aListMenu.DataRows.Cast(Of Row), Function(r) r(3) = "G01")
            scheda.cmdSalva.PerformClick()
        End Using
        ' The work file is reloaded from disk, so the checks below read what the save wrote.
        GenFileManager.LoadFileWork(0, 0)
        ' Item 1 is the fault imported from the package, so the new one is item 2.
        Dim g As md_clsGuasto = MyJobGuasti(2)
        ' Progressivo above zero shows the save gave the fault a number.
        Assert.Equal(New Object() {101L, 5001L, "NSL", "Alto", 2L, 3L, 8L, "Funzionante", "Non accetta monete", "Sostituita gettoniera", "TK-77", True},
                     New Object() {g.IdLocale, g.ApparecchioId, g.ApparecchioCategoria, g.LivelloUrgenza, g.SegnalatoDa, g.IdTipoIntervento, g.IdTecnico, g.StatoMacchina, g.Descrizione, g.NoteIntervento, g.RiferimentoTK, g.Progressivo > 0})
        Dim ini As New md_clsLocalSetting
        ini.loadFileIni(GenFileManager.PathIniFile)
        ' The chosen technician is written to the ini as the current one.
        Assert.Equal(8, ini.CurTecnico)
    End Sub

    <Fact>
    Public Sub UnGuastoChiusoPrendeLaDataDiChiusuraQuelloApertoNoEIContatoriRestano()
        Importa()
        Using u As New Utente(Sub(f)
                              End Sub)
            Dim lista As fListaLocali = ApriLista("G")
            ' Row 0 is the package's open fault (id 9001). It is closed here with the machine
            ' marked as working.
            Utente.ToccaRiga(lista, lista.aListMenu, 0)
            Dim scheda As fdtlGuasto = Aperta(Of fdtlGuasto)()
            scheda.OptStatoGuastoC.Checked = True
            scheda.OptStatoMF.Checked = True
            scheda.cmdSalva.PerformClick()
            ' Row 2 opens a new fault, which is saved with its default states.
            Utente.ToccaRiga(lista, lista.aListMenu, 2)
            Aperta(Of fdtlGuasto)().cmdSalva.PerformClick()
        End Using
        GenFileManager.LoadFileWork(0, 0)
        Dim chiuso As md_clsGuasto = MyJobGuasti(1), aperto As md_clsGuasto = MyJobGuasti(2)
        ' The closed fault gets a 12-character closing stamp, the same length as the package's
        ' DATAA values. The open one keeps an empty stamp and the not-working text.
        Assert.Equal(New Object() {"Chiuso", 12, "(OK)", "Aperto", "", "(KO)"},
                     New Object() {chiuso.StatoGuasto, chiuso.DataOraChiusura.Length, chiuso.StatoMacchinaText, aperto.StatoGuasto, aperto.DataOraChiusura, aperto.StatoMacchinaText})
        ' Closing keeps the fault's imported counter C1: 1000 old and 1100 new.
        Assert.Equal(New Double() {1000, 1100}, New Double() {chiuso.Contatori(1).cnOld, chiuso.Contatori(1).cnNew})
    End Sub

    <Fact>
    Public Sub UnAttivitaSuUnApparecchioFinisceNelLavoro()
        Importa()
        Using u As New Utente(Sub(f)
                              End Sub)
            ' Mode "A" opens the venue list for activities; row 1 is again venue 101.
            Dim lista As fListaLocali = ApriLista("A")
            Utente.ToccaRiga(lista, lista.aListMenu, 1)
            Dim scheda As fdtlAttivita = Aperta(Of fdtlAttivita)()
            scheda.cmbApparecchio.SelectedIndex = 1
            ' Index 1 gives cause 4, the package's one ATT-type cause.
            scheda.CmbCausale.SelectedIndex = 1
            scheda.txtDescrizione.Text = "Pulita gettoniera"
            ' The time is typed as text and saved as the whole number 30.
            scheda.txtTempo.Text = "30"
            scheda.cmdSalva.PerformClick()
        End Using
        GenFileManager.LoadFileWork(0, 0)
        Dim a As md_clsAttivita = MyJobAttivita(1)
        Assert.Equal(New Object() {101L, 5001L, 4L, "Pulita gettoniera", 30}, New Object() {a.Idlocale, a.ApparecchioId, a.IdCausale, a.Descrizione, a.TempoImpiegato})
    End Sub

    <Fact>
    Public Sub UnCambiamoneteSceltoColFiltroVaDalMagazzinoAlLocaleConLeSueNote()
        Importa()
        Using u As New Utente(Sub(f)
                                  ' dtlTesto is the note editor that opens from the move's "NOT"
                                  ' row. The handler types the note and saves it, so it lands in
                                  ' the move's Note.
                                  If TypeOf f Is dtlTesto Then
                                      CType(f, dtlTesto).txtDescrizione.Text = "Vicino all'ingresso"
                                      CType(f, dtlTesto).cmdSalva.PerformClick()
                                  End If
                              End Sub)
            Dim lista As fListaLocali = ApriLista("S")
            Utente.ToccaRiga(lista, lista.aListMenu, 1)
            Dim scheda As dtlSpostamento = Aperta(Of dtlSpostamento)()
            ' Index 3 of the machine type filter leaves a single warehouse machine, 6002 of
            ' category CHA, which the count check proves before it is tapped.
            scheda.CmbTipoApparecchio.SelectedIndex = 3
            Assert.Equal(1, scheda.AListApparecchi.DataRows.Count)
            Utente.ToccaRiga(scheda, scheda.AListApparecchi, 0)
            ' The row is found by its last field, the key the list keeps there, rather than by a
            ' fixed index, so the layout of the variables list can change.
            Utente.ToccaRiga(scheda, scheda.aListaVairiabili, scheda.aListaVairiabili.DataRows.Cast(Of Row).First(Function(r) r(r.FieldCount - 1) = "NOT").Index)
            scheda.cmdSalva.PerformClick()
        End Using
        GenFileManager.LoadFileWork(0, 0)
        Dim s As md_clsSpostamento = MyJobMove(1)
        ' The warehouse machine moves from M to venue 101 as IN. It keeps both warehouse counters,
        ' and its name is formed as code, space, name: "CHA1 Cambiamonete".
        Assert.Equal(New Object() {6002L, "M", "L", 101L, "IN", 2, "Vicino all'ingresso", "CHA1 Cambiamonete"},
                     New Object() {s.ApparecchioId, s.ProvenienzaTipo, s.DestinazioneTipo, s.DestinazioneId, s.Direzione, s.Contatori.Count, s.Note, s.ApparecchioNome})
    End Sub

    ''' <summary>
    ''' A move saved and opened again keeps the counter typed on it.
    ''' </summary>
    <Fact>
    Public Sub UnoSpostamentoRiapertoSalvaIlContatoreCambiato()
        Importa()
        Using u As New Utente(Sub(f)
                                  ' Every counter editor that opens gets 740 as its current value
                                  ' and is saved.
                                  If TypeOf f Is dtlContatore Then
                                      CType(f, dtlContatore).txtAttuale.Text = "740"
                                      CType(f, dtlContatore).cmdSalva.PerformClick()
                                  End If
                              End Sub)
            Dim lista As fListaLocali = ApriLista("S")
            Utente.ToccaRiga(lista, lista.aListMenu, 1)
            Dim scheda As dtlSpostamento = Aperta(Of dtlSpostamento)()
            ' With no type filter, row 0 of the machines list is taken as it stands.
            Utente.ToccaRiga(scheda, scheda.AListApparecchi, 0)
            scheda.cmdSalva.PerformClick()
            ' Re-activating in mode "S" reloads the list, so row 0 is now the move just saved.
            lista.AttivaForm("S")
            Utente.ToccaRiga(lista, lista.aListMenu, 0)
            scheda = Aperta(Of dtlSpostamento)()
            ' The MouseUp handler is raised through Gestore with a left click at (5, 5) before the
            ' tap, in the order a real touch produces them.
            Gestore(scheda, "aListaVairiabili_MouseUp", scheda.aListaVairiabili, New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
            Utente.ToccaRiga(scheda, scheda.aListaVairiabili, scheda.aListaVairiabili.DataRows.Cast(Of Row).First(Function(r) r(r.FieldCount - 1) = "CN_C1").Index)
            scheda.cmdSalva.PerformClick()
        End Using
        GenFileManager.LoadFileWork(0, 0)
        ' One move remains, so saving the reopened move replaces it rather than adding one, and
        ' its C1 counter holds the 740 typed.
        Assert.Equal(New Object() {1, 740.0}, New Object() {MyJobMove.Count, MyJobMove(1).Contatori("C1").cnNew})
    End Sub

    ''' <summary>
    ''' An uninstall to the warehouse, a move from another venue, a save refused without a machine,
    ''' and the moves list searched by a venue's name.
    ''' </summary>
    <Fact>
    Public Sub UnApparecchioEsceVersoIlMagazzinoOCambiaLocaleEDeveEssereScelto()
        Importa()
        Using u As New Utente(Sub(f)
                              End Sub)
            Dim lista As fListaLocali = ApriLista("S")
            ' The editor opened from row 2 is cancelled, so it adds nothing to the work.
            Utente.ToccaRiga(lista, lista.aListMenu, 2)
            Aperta(Of dtlSpostamento)().cmdAnnulla.PerformClick()
            Utente.ToccaRiga(lista, lista.aListMenu, 1)
            Dim scheda As dtlSpostamento = Aperta(Of dtlSpostamento)()
            scheda.OptDis.Checked = True
            scheda.cmdSalva.PerformClick()
            ' A save without a machine is refused with this one message and the editor stays open.
            ' The save that follows, once a machine is tapped, is the first move recorded.
            Assert.Equal(New String() {"manca Apparecchio"}, u.Messaggi)
            Utente.ToccaRiga(scheda, scheda.AListApparecchi, 0)
            scheda.cmdSalva.PerformClick()
            lista.AttivaForm("S")
            Utente.ToccaRiga(lista, lista.aListMenu, 1)
            scheda = Aperta(Of dtlSpostamento)()
            scheda.OptIL.Checked = True
            ' The index is the 1-based position of venue 102 in MyJobLocali, used directly as the
            ' venue combo's index.
            scheda.cmbLocale.SelectedIndex = Enumerable.Range(1, MyJobLocali.Count).First(Function(i) MyJobLocali(i).IdDb = 102)
            ' Row 0 of the machines list now belongs to the other venue: machine 5002 comes from
            ' 102 to 101 as CHA.
            Utente.ToccaRiga(scheda, scheda.AListApparecchi, 0)
            scheda.cmdSalva.PerformClick()
            lista.txtCerca.Text = "Sole"
            ' The search filters after a timer, so the test waits for the two matching rows
            ' instead of reading the list at once.
            Attendi(Function() lista.aListMenu.DataRows.Count = 2)
            ' Column 7 of a move row is its position in MyJobMove; column 3 of the venue row is
            ' its key.
            Assert.Equal(New String() {"CHA", "LL2"}, New String() {MyJobMove(lista.aListMenu.DataRows(0)(7)).Direzione, lista.aListMenu.DataRows(1)(3)})
        End Using
        GenFileManager.LoadFileWork(0, 0)
        ' The uninstall goes to destination 0 with direction OUT; the change of venue records 102
        ' as source and 101 as destination.
        Assert.Equal(New String() {"OUT 101>0 5001", "CHA 102>101 5002"}, Enumerable.Range(1, MyJobMove.Count).Select(Function(i) MyJobMove(i).Direzione & " " & MyJobMove(i).ProvenienzaId & ">" & MyJobMove(i).DestinazioneId & " " & MyJobMove(i).ApparecchioId))
    End Sub

    <Fact>
    Public Sub LeCoseDaFareDellaSedeSiVedonoESiCancellanoSoloColSuoBottone()
        Importa()
        Using u As New Utente(Sub(f)
                              End Sub)
            ' Yes answers the delete confirmation below.
            u.Risposta = DialogResult.Yes
            Dim lista As fListaLocali = ApriLista("T")
            ' Column 6 of the to-do row shows the head office's text.
            Assert.Equal("Controllare insegna", lista.aListMenu.DataRows(0)(6))
            Utente.ToccaRiga(lista, lista.aListMenu, 0)
            ' Tapping the row itself neither asks nor deletes. Only the button in cell 8 asks,
            ' which gives the single message, and the Yes then removes the item.
            Assert.Empty(u.Messaggi)
            ToccaBottone(lista, lista.aListMenu, 0, 8)
            Assert.Single(u.Messaggi)
        End Using
        GenFileManager.LoadFileWork(0, 0)
        Assert.Equal(0, MyJobTodo.Count)
    End Sub

    ''' <summary>
    ''' A work file with to-do items keeps every section written after them, and the upload and the
    ''' sent marks reach the items.
    ''' </summary>
    <Fact>
    Public Sub UnLavoroConCoseDaFareSalvaTutteLeSezioniEInviaLeCose()
        Importa()
        ' A QR code is added so that a section follows the to-do items in the saved file.
        MyJobQrCode.Add(New md_clsQrCode With {.Identificativo = "CS1", .Tipo = "QRPER"})
        GenFileManager.SaveFileWork("Prova")
        GenFileManager.LoadFileWork(0, 0)
        ' After the save and reload both sections come back, so writing the to-do items does not
        ' cut off what follows them.
        Assert.Equal(New Object() {1, 1, "CS1"}, New Object() {MyJobTodo.Count, MyJobQrCode.Count, MyJobQrCode(1).Identificativo})
        ' Only an item marked 1 is expected in the upload text.
        MyJobTodo(1).ToSend = 1
        Assert.Contains("<TEXT>Controllare insegna</TEXT>", GenFileManager.WsSendWorkData())
        ' After SetWorkSent(1, 2), the item marked 1 reads 2.
        GenFileManager.SetWorkSent(1, 2)
        Assert.Equal(2, MyJobTodo(1).ToSend)
    End Sub

    <Fact>
    Public Sub UnQrCodeLettoColLettoreIntegratoFinisceNelLavoro()
        Importa()
        Using u As New Utente(Sub(f)
                              End Sub)
            Dim lista As New fQrCodeLetture
            ' Mode "Q" lists the QR readings; button cell 1 of row 0 opens a new one.
            lista.AttivaForm("Q")
            ToccaBottone(lista, lista.aListMenu, 0, 1)
            Dim scheda As fdtlQrCode = Aperta(Of fdtlQrCode)()
            ' The built-in reader is started, then the reading is typed where it would deliver it.
            scheda.CmdLeggi.PerformClick()
            scheda.txtLettura.Text = CodiceQr
            ' The read text is parsed into txtString after a timer, so the save waits until that
            ' field is filled.
            Attendi(Function() scheda.txtString.Text <> "")
            scheda.cmdSalva.PerformClick()
            ' The activation refreshes the list: one saved reading plus the list's extra row gives
            ' 2.
            Attiva(lista)
            Assert.Equal(2, lista.aListMenu.DataRows.Count)
        End Using
        GenFileManager.LoadFileWork(0, 0)
        ' The saved reading keeps type and identifier taken from the code, and the whole code as
        ' Info.
        Assert.Equal(New String() {"CS0000000HG", "QRPER", CodiceQr}, New String() {MyJobQrCode(1).Identificativo, MyJobQrCode(1).Tipo, MyJobQrCode(1).Info})
    End Sub

    <Fact>
    Public Sub UnQrCodeCattivoSiRifiuta()
        Importa()
        Using u As New Utente(Sub(f)
                              End Sub)
            Dim scheda As New fdtlQrCode
            scheda.AttivaForm(New md_clsQrCode)
            ' Text typed straight into txtString is checked on save; this value is refused with
            ' one message, the editor stays open and nothing is added.
            scheda.txtString.Text = "QRX,26.02.13,CS1"
            scheda.cmdSalva.PerformClick()
            Assert.Equal(New String() {"Il codice letto non è un codice valido!"}, u.Messaggi)
            Assert.True(scheda.Visible)
        End Using
        Assert.Equal(0, MyJobQrCode.Count)
    End Sub

    ''' <summary>
    ''' Two bank deposits through the editor, one changed and one deleted, with the footer total
    ''' following the list inside the screen; the deposit left names a venue with no collection,
    ''' and prints.
    ''' </summary>
    <Fact>
    Public Sub IVersamentiSiAggiungonoCambianoECancellanoColTotale()
        Importa()
        ' The internal printer writes to printer.txt in the folder named by DEVICE_DIR, which is
        ' read back at the end.
        Environment.SetEnvironmentVariable("DEVICE_DIR", Percorso("stuff", "device"))
        MyLocalSettings.Stampante = "Interna"
        ' The amounts are taken in the order the editor opens: two new deposits, then one change.
        ' "250,50" reads as 250.5 because Importa sets a comma decimal separator.
        Dim importi As New Queue(Of String)(New String() {"250,50", "100", "120"})
        Using u As New Utente(Sub(f)
                                  If TypeOf f Is fdtlMovimento Then
                                      Dim scheda As fdtlMovimento = f
                                      scheda.CmbCausale.SelectedIndex = 1
                                      ' Index 1 is cause 5, the package's one V cause; index 2 is
                                      ' venue 102, whose name the print shows.
                                      scheda.cmbLocale.SelectedIndex = 2
                                      scheda.txtImporto.Text = importi.Dequeue()
                                      scheda.cmdSalva.PerformClick()
                                  End If
                                  Stampa(f)
                              End Sub)
            u.Risposta = DialogResult.Yes
            Dim lista As New fMovimenti
            lista.AttivaForm("V")
            lista.Size = New Drawing.Size(240, 320)
            ' At 240 by 320 the list must stay wholly inside the client area.
            Assert.True(lista.aListMenu.Bottom <= lista.ClientSize.Height And lista.aListMenu.Right <= lista.ClientSize.Width)
            ToccaBottone(lista, lista.aListMenu, 0, 1)
            ToccaBottone(lista, lista.aListMenu, 0, 1)
            Attiva(lista)
            ' Footer cell 1 holds the formatted total: 250.5 plus 100 is 350.5.
            Assert.Equal(FormatCurrency(350.5, 2), Piede(lista.aListMenu)(1))
            ' One deposit is deleted, with Yes confirming, and the other changed to 120. The list
            ' then holds its extra row plus one deposit, and the total follows to 120.
            ToccaBottone(lista, lista.aListMenu, 2, 8)
            ToccaBottone(lista, lista.aListMenu, 1, 9)
            Assert.Equal(New Object() {2, FormatCurrency(120, 2)}, New Object() {lista.aListMenu.DataRows.Count, Piede(lista.aListMenu)(1)})
            lista.MnuStampaAll.PerformClick()
        End Using
        ' The pattern allows any run of spaces between caption and value.
        Assert.Matches("MOVLOC: +Tabacchi Sole", File.ReadAllText(Percorso("stuff", "device", "printer.txt")))
        GenFileManager.LoadFileWork(0, 0)
        ' Reloaded, the one deposit left is type V for 120, cause 5, described by the cause's
        ' text.
        Assert.Equal(New Object() {1, "V", 120.0, 5L, "Banca Uno"}, New Object() {MyJobMovimenti.Count, MyJobMovimenti(1).Tipo, MyJobMovimenti(1).Importo, MyJobMovimenti(1).IdCausale, MyJobMovimenti(1).Descrizione})
    End Sub

    ''' <summary>
    ''' Each screen totals its own type; the float screen also lists the uses of the float and takes
    ''' them off.
    ''' </summary>
    <Fact>
    Public Sub OgniTipoDiMovimentoHaIlSuoTotale()
        Importa()
        ' Type V has 100. P has 200 and 50, and U has 30. S has 20.
        For Each m As String() In {New String() {"V", "100"}, New String() {"P", "200"}, New String() {"P", "50"}, New String() {"U", "30"}, New String() {"S", "20"}}
            MyJobMovimenti.Add(New md_clsMovimento With {.Tipo = m(0), .Importo = CDbl(m(1)), .Progressivo = 1})
        Next
        Dim totali As New List(Of String)
        For Each tipo As String In {"V", "P", "S"}
            Dim lista As New fMovimenti
            lista.AttivaForm(tipo)
            ' DataRows.Count minus 1 leaves out the list's extra row. Footer cell 1 holds the
            ' screen's total.
            totali.Add(lista.aListMenu.DataRows.Count - 1 & " " & Piede(lista.aListMenu)(1))
        Next
        ' The P screen also lists the U use: 3 items, 200 plus 50 minus 30 giving 220.
        Assert.Equal(New String() {"1 " & FormatCurrency(100, 2), "3 " & FormatCurrency(220, 2), "1 " & FormatCurrency(20, 2)}, totali)
    End Sub

    <Fact>
    Public Sub UnoScaricoDiRicambiVersoIlLocaleFinisceNelLavoro()
        Importa()
        Using u As New Utente(Sub(f)
                              End Sub)
            Dim lista As New fMovimentiRicambi
            lista.AttivaForm()
            ToccaBottone(lista, lista.aListMenu, 0, 1)
            Dim scheda As fDtlMovimentoRicambi = Aperta(Of fDtlMovimentoRicambi)()
            scheda.txtProvenienza.Text = "MAG01"
            scheda.txtRicambio.Text = "R-100"
            scheda.cmbLocale.SelectedIndex = 1
            ' btnUsaD takes the venue chosen at index 1 as the destination. Its code is saved as
            ' "LOC00000101", that is LOC followed by the venue id padded with zeros.
            scheda.btnUsaD.PerformClick()
            scheda.cmdAggiungi.PerformClick()
            ' After the two presses of cmdAggiungi the saved quantity is 3.
            scheda.cmdAggiungi.PerformClick()
            scheda.OptScarico.Checked = True
            scheda.cmdSalva.PerformClick()
        End Using
        GenFileManager.LoadFileWork(0, 0)
        Dim r As md_clsRicambioMovimento = MyJobRicambiMove(1)
        Assert.Equal(New Object() {"MAG01", "LOC00000101", "R-100", 3.0F, "Scarico"}, New Object() {r.CodiceProvenienza, r.CodiceDestinazione, r.CodiceRicambio, r.Quantita, r.TipoMovimento})
    End Sub

    ''' <summary>
    ''' The head office's message from the package is listed; a new one is written and the head
    ''' office's deleted, and the message file brings back only the new one.
    ''' </summary>
    <Fact>
    Public Sub UnMessaggioScrittoRestaDopoIlRicaricoQuelloCancellatoNo()
        Importa()
        Using u As New Utente(Sub(f)
                              End Sub)
            u.Risposta = DialogResult.Yes
            Dim lista As New fMessaggi
            lista.AttivaForm()
            ' Button cell 7 on row 1 opens the head office's message read-only, with no save
            ' button.
            ToccaBottone(lista, lista.aListMenu, 1, 7)
            Dim scheda As fDtlMessaggio = Aperta(Of fDtlMessaggio)()
            Assert.Equal(New Object() {"Sede", "Passare in ufficio", False}, New Object() {scheda.txtMittente.Text, scheda.txtMsg.Text, scheda.cmdSalva.Visible})
            scheda.cmdAnnulla.PerformClick()
            ' Button cell 1 on row 0 starts a new message.
            ToccaBottone(lista, lista.aListMenu, 0, 1)
            scheda = Aperta(Of fDtlMessaggio)()
            scheda.txtMsg.Text = "Serve un ricambio"
            scheda.cmdSalva.PerformClick()
            ' Saving writes the new message to the message file at once.
            Assert.Contains("Serve un ricambio", File.ReadAllText(GenFileManager.PathMsgFile))
            ' Button cell 8 on row 1 deletes the head office's message, with Yes confirming.
            ToccaBottone(lista, lista.aListMenu, 1, 8)
        End Using
        ' A new collection reads the message file from scratch. It finds only the written message,
        ' sent IN under the collector set by Importa, with type Normale and a number.
        MyMessage = New md_colMessaggi
        MyMessage.CheckMsgFile()
        Assert.Equal(New Object() {1, "IN", "Mario Rossi", "Normale", "Serve un ricambio", True},
                     New Object() {MyMessage.Count, MyMessage(1).Direzione, MyMessage(1).Mittente, MyMessage(1).Tipo, MyMessage(1).Messaggio, MyMessage(1).Progressivo > 0})
    End Sub

    <Fact>
    Public Sub IlSetupSalvaStampantePorteEOrdinamentoAnnullaNo()
        Importa()
        Dim setup As New fSetup
        setup.AttivaForm()
        ' With no reader saved, the setup shows the built-in one.
        Assert.Equal("Integrato", setup.CmbLettore.Text)
        setup.txtPortaPrn.Text = "4"
        setup.CmbStampante.Text = "Interna"
        setup.optUsaSortGiro.Checked = True
        setup.txtMinLista.Text = "3"
        setup.MnuSalva.PerformClick()
        setup = New fSetup
        setup.AttivaForm()
        setup.txtPortaPrn.Text = "7"
        ' The second setup changes the port and cancels, so the ini must still hold 4.
        setup.MnuAnnulla.PerformClick()
        Dim ini As New md_clsLocalSetting
        ini.loadFileIni(GenFileManager.PathIniFile)
        ' The sort option is stored as the byte 1.
        Assert.Equal(New Object() {4, "Interna", CByte(1), 3, "Integrato"}, New Object() {ini.PortaPrn, ini.Stampante, ini.UseSortByGiro, ini.NumMinimoLista, ini.LettoreQR})
    End Sub

    <Fact>
    Public Sub IlFoglioMissioneSalvaMezzoEChilometri()
        Importa()
        Using u As New Utente(Sub(f)
                                  If TypeOf f Is fMissione Then
                                      Dim foglio As fMissione = f
                                      ' Index 1 is vehicle 1, whose plate the ini keeps as the
                                      ' default vehicle.
                                      foglio.CmbMezzo.SelectedIndex = 1
                                      foglio.txtKMStart.Text = "1200"
                                      foglio.txtKMEnd.Text = "1350"
                                      foglio.cmdSalva.PerformClick()
                                  End If
                              End Sub)
            DoFoglioMissione()
        End Using
        Dim ini As New md_clsLocalSetting
        ini.loadFileIni(GenFileManager.PathIniFile)
        Assert.Equal(New String() {"AB123CD", "1200", "1350"}, New String() {ini.DefAutomezzo, ini.KmStart, ini.KmEnd})
        ' The work file also records vehicle 1 as current.
        Assert.Contains("<CURMEZZO>1</CURMEZZO>", File.ReadAllText(Percorso("stuff", "0001AD__work.lst")))
    End Sub

    ''' <summary>
    ''' A user logs in, logs out from the menu, resets the round from the login's options and leaves
    ''' the gateway dialog that follows: the program ends and the next start finds no parameters.
    ''' </summary>
    <Fact>
    Public Sub ResetGiroDopoIlLogoutCancellaIParametriEUscitaChiudeIlProgramma()
        Importa()
        ' accessi tells the first login, which enters, from the one after logout, which resets the
        ' round.
        Dim accessi As Integer
        Dim u As New Utente(Sub(f)
                                Select Case f.GetType().Name
                                    Case "fLicenza" : CType(f, fLicenza).cmdAnnulla.PerformClick()
                                    Case "fLogin"
                                        Dim login As fLogin = f
                                        accessi += 1
                                        If accessi = 1 Then
                                            login.CmbUtenti.SelectedIndex = 0
                                            login.TxtPin.Text = "1234"
                                            login.cmdLogin.PerformClick()
                                        Else
                                            login.MnuResetGiroP.PerformClick()
                                        End If
                                    Case "fMain" : CType(f, fMain).MnuLogout.PerformClick()
                                    Case "fGatewayMan" : CType(f, fGatewayMan).cmdAnnulla.PerformClick()
                                End Select
                            End Sub, Function(f) Not TypeOf f Is fMain OrElse CType(f, fMain).aListMenu.DataRows.Count > 0)
        ' Yes confirms the reset.
        u.Risposta = DialogResult.Yes
        Using u
            ' After the gateway dialog is cancelled, Main returns, so the program ends with no
            ' further window.
            ModNoleggio.Main()
        End Using
        ' These six windows are the whole run, not just its start.
        Assert.Equal(New String() {"fLicenza", "fStart", "fLogin", "fMain", "fLogin", "fGatewayMan"}, u.Finestre)
        ' The reset removes both the parameter file and msgin.lst, so the next start has no
        ' parameters to load.
        Assert.False(File.Exists(Percorso("stuff", "data", "parameter.lstc")))
        Assert.False(File.Exists(Percorso("stuff", "msgin.lst")))
    End Sub

    ''' <summary>
    ''' The faults' list searched and filtered by round, a fault printed and then deleted.
    ''' </summary>
    <Fact>
    Public Sub LaListaDeiLocaliCercaFiltraPerGiroStampaECancella()
        Importa()
        Dim stampante As String = Percorso("stuff", "device", "printer.txt")
        Environment.SetEnvironmentVariable("DEVICE_DIR", Path.GetDirectoryName(stampante))
        MyLocalSettings.Stampante = "Interna"
        ' Stampa answers every print window that opens, printing with its first template.
        Using u As New Utente(AddressOf Stampa)
            u.Risposta = DialogResult.Yes
            Dim lista As fListaLocali = ApriLista("G")
            lista.txtCerca.Text = "Sole"
            ' A search matches after a timer. "Sole" leaves two rows, keyed NONE and LL2.
            Attendi(Function() lista.aListMenu.DataRows.Count = 2)
            Assert.Equal(New String() {"NONE", "LL2"}, Chiavi(lista.aListMenu))
            ' A new fault at that venue is the one row that the search shows, and prints as itself.
            Utente.ToccaRiga(lista, lista.aListMenu, 1)
            Dim scheda As fdtlGuasto = Aperta(Of fdtlGuasto)()
            scheda.cmbApparecchio.SelectedIndex = 1
            scheda.txtDescrizione.Text = "Display spento"
            scheda.cmdSalva.PerformClick()
            Attiva(lista)
            ' The new fault, keyed G2, takes the row above its venue's row.
            Assert.Equal(New String() {"G2", "LL2"}, Chiavi(lista.aListMenu))
            lista.aListMenu.DataRows(0).Selected = True
            lista.MnuStampaSel.PerformClick()
            ' The selected row alone is printed, so the file holds the new fault's text.
            Assert.Matches("GUATXT: +Display spento", File.ReadAllText(stampante))
            lista.txtCerca.Text = ""
            ' Round filter index 1 replaces the search.
            lista.CmbGiro.SelectedIndex = 1
            Assert.Equal(New String() {"G1", "G2", "LL1"}, Chiavi(lista.aListMenu))
            lista.aListMenu.DataRows(0).Selected = True
            lista.MnuStampaSel.PerformClick()
            Assert.Matches("GUATXT: +Gettoniera bloccata", File.ReadAllText(stampante))
            ' Button cell 8 deletes the package's fault on row 0, with Yes confirming. After
            ' reload only the new fault remains.
            ToccaBottone(lista, lista.aListMenu, 0, 8)
        End Using
        GenFileManager.LoadFileWork(0, 0)
        Assert.Equal(New String() {"Display spento"}, Enumerable.Range(1, MyJobGuasti.Count).Select(Function(i) MyJobGuasti(i).Descrizione))
    End Sub

    ''' <summary>
    ''' Prints with the first template of the print form, then leaves it.
    ''' </summary>
    Private Shared Sub Stampa(ByVal f As Form)
        ' Every other window is left alone, so this can serve as a whole Utente handler.
        If Not TypeOf f Is fStampa Then Exit Sub
        Dim stampa As fStampa = f
        ' The row-select handler is private, so it is reached by name. If it is renamed, GetMethod
        ' returns Nothing and the Invoke call fails.
        stampa.GetType().GetMethod("aListMenuA_RowSelect", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(stampa, New Object() {stampa.aListMenuA, New RowEventArgs(stampa.aListMenuA.DataRows(0))})
        stampa.MnuPrintAll.PerformClick()
        stampa.MnuBack.PerformClick()
    End Sub
End Class

''' <summary>
''' A device set up from the head office's package, as a registered device's start imports it, with
''' the collector logged in.
''' </summary>
Friend Module Pacchetto

    ''' <summary>
    ''' The reader's input in the QR test, expected back whole as the saved Info.
    ''' </summary>
    Public Const CodiceQr As String = "QRPER,26.02.13,CS0000000HG,12.11.33,08.02.13,11.10.30,26300,41900,24700,49800,NA,NA,0,0,26300,41900,89096b8bf4"

    ''' <summary>
    ''' The ids the tests assert come from here. Users are 7 and 8, and venues 101 and 102 hold
    ''' machines 5001 and 5002. The warehouse holds 6001 and 6002, the open fault is 9001 and the
    ''' to-do item is 31. AUTH enables every function.
    ''' </summary>
    Private ReadOnly Aso As XElement =
        <ASO>
            <SESSIONCODE>S1</SESSIONCODE><AUTH>I:1|M:1|G:1|A:1|S:1|C:1|</AUTH><ST>|</ST>
            <PARAM>
                <AU><AUI><ID>1</ID><MOD>Furgone</MOD><TG>AB123CD</TG></AUI></AU>
                <US><USI><ID>7</ID><NOME>Mario Rossi</NOME><PIN>1234</PIN><TIPO>E</TIPO><CODE>MROSSI</CODE></USI>
                    <USI><ID>8</ID><NOME>Luca Tecnico</NOME><PIN>4321</PIN><TIPO>T</TIPO><CODE>LTECNICO</CODE></USI></US>
                <CA><CAI><ID>1</ID><TEXT>Gestore</TEXT><TIPO>GUA</TIPO></CAI><CAI><ID>2</ID><TEXT>Cliente</TEXT><TIPO>GUA</TIPO></CAI>
                    <CAI><ID>3</ID><TEXT>Riparazione</TEXT><TIPO>INT</TIPO></CAI><CAI><ID>4</ID><TEXT>Pulizia</TEXT><TIPO>ATT</TIPO></CAI>
                    <CAI><ID>5</ID><TEXT>Banca Uno</TEXT><TIPO>V</TIPO></CAI></CA>
                <SO><SOI><ID>1</ID><NOME>Societa Uno</NOME></SOI></SO>
                <CR><CRI><ID>1</ID><NOME>Concessionario Uno</NOME></CRI></CR>
                <GR><GRI><ID>1</ID><GIORNO>LUN</GIORNO><TEXT>Centro</TEXT><ESATTORE>7</ESATTORE><IDSLOC>,101,</IDSLOC></GRI>
                    <GRI><ID>2</ID><GIORNO>MAR</GIORNO><TEXT>Periferia</TEXT><ESATTORE>7</ESATTORE><IDSLOC>,102,</IDSLOC></GRI></GR>
            </PARAM>
            <GL><GLI><ID>1</ID></GLI><GLI><ID>2</ID></GLI></GL>
            <MAGAZ><AM>
                <AMI><ID>6001</ID><NOME>AWP 3</NOME><CAT>NSL</CAT><COMMA>1</COMMA><TP>0</TP><TPINC>1</TPINC><IDCON>1</IDCON>
                    <CNT><CNTI><TP>C1</TP><OLD>0</OLD><PZ>1</PZ></CNTI><CNTI><TP>C2</TP><OLD>0</OLD><PZ>1</PZ></CNTI></CNT></AMI>
                <AMI><ID>6002</ID><NOME>Cambiamonete</NOME><CODE>CHA1</CODE><CAT>CHA</CAT><COMMA>1</COMMA><TP>0</TP><TPINC>1</TPINC><IDCON>1</IDCON>
                    <CNT><CNTI><TP>C1</TP><OLD>0</OLD><PZ>1</PZ></CNTI><CNTI><TP>C2</TP><OLD>0</OLD><PZ>1</PZ></CNTI></CNT></AMI>
            </AM></MAGAZ>
            <MANUT><MAN><MANI><ID>8001</ID><NOME>AWP 1</NOME><IDAPP>5001</IDAPP><CAT>NSL</CAT><DATAA>202412010900</DATAA>
                <CODGUA>G01</CODGUA><TEXT>Gettoniera</TEXT><TEXTI>Pulizia e taratura</TEXTI></MANI></MAN></MANUT>
            <MSG><MSGI><ID>1</ID><DATA>202501060800</DATA><MITT>Sede</MITT><TP>Avviso</TP><TEXT>Passare in ufficio</TEXT></MSGI></MSG>
            <TD><TDI><ID>31</ID><DATA>202501060800</DATA><TEXT>Controllare insegna</TEXT><IDLOC>101</IDLOC><DONE>0</DONE></TDI></TD>
            <GUASTI><GU><GUI><ID>9001</ID><IDL>101</IDL><DATAA>202501060830</DATAA><STATOG>Aperto</STATOG><STATON>Non funzionante</STATON>
                <DESCR>Gettoniera bloccata</DESCR><APPID>5001</APPID><APPTP>NSL</APPTP><LIVU>Medio</LIVU>
                <CNT><CNTI><TP>C1</TP><OLD>1000</OLD><NEW>1100</NEW><PZ>1</PZ></CNTI></CNT></GUI></GU></GUASTI>
            <LOCALI>
                <L><ID>101</ID><NOME>Bar Centrale</NOME><IND>Via Roma 1</IND><LOCALIITA>Torino</LOCALIITA><IDSOC>1</IDSOC>
                    <APP><A><ID>5001</ID><NOME>AWP 1</NOME><CAT>NSL</CAT><COMMA>1</COMMA><TP>0</TP><TPINC>1</TPINC><IDCON>1</IDCON>
                        <CNT><CNTI><TP>C1</TP><OLD>1000</OLD><PZ>1</PZ></CNTI><CNTI><TP>C2</TP><OLD>800</OLD><PZ>1</PZ></CNTI></CNT></A></APP></L>
                <L><ID>102</ID><NOME>Tabacchi Sole</NOME><IND>Corso Francia 3</IND><LOCALIITA>Torino</LOCALIITA><IDSOC>1</IDSOC>
                    <APP><A><ID>5002</ID><NOME>AWP 2</NOME><CAT>NSL</CAT><COMMA>1</COMMA><TP>0</TP><TPINC>1</TPINC><IDCON>1</IDCON>
                        <CNT><CNTI><TP>C1</TP><OLD>2000</OLD><PZ>1</PZ></CNTI><CNTI><TP>C2</TP><OLD>1500</OLD><PZ>1</PZ></CNTI></CNT></A></APP></L>
            </LOCALI>
            <TEMPLATE><PRNT>
                <PRN><TITLE>Guasti</TITLE><AREA>GUA</AREA><BK><BKI><KY>B1</KY><TG>DM</TG><EL>
                    <ELI><KY>E1</KY><TG>GUATXT</TG><CP>GUATXT: </CP><AL>L</AL><FS>N</FS></ELI></EL></BKI></BK></PRN>
                <PRN><TITLE>Letture</TITLE><AREA>LET</AREA><BK><BKI><KY>B1</KY><TG>DM</TG><EL>
                    <ELI><KY>E1</KY><TG>LETCN2</TG><CP>LETCN2: </CP><AL>L</AL><FS>N</FS></ELI></EL></BKI></BK></PRN>
                <PRN><TITLE>Versamenti</TITLE><AREA>VER</AREA><BK><BKI><KY>B1</KY><TG>DM</TG><EL>
                    <ELI><KY>E1</KY><TG>MOVLOC</TG><CP>MOVLOC: </CP><AL>L</AL><FS>N</FS></ELI></EL></BKI></BK></PRN>
            </PRNT></TEMPLATE>
        </ASO>

    ''' <summary>
    ''' Empties the device and imports the package.
    ''' </summary>
    Public Sub Importa()
        ' The culture and separator are set before any amount is parsed, so "250,50" reads as
        ' 250.5.
        Azzera()
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("it-IT")
        SeparatoreDecimale = ","
        MyLocalSettings.loadFileIni(GenFileManager.PathIniFile)
        ' The folders are created first because XElement.Save does not create a missing directory.
        For Each cartella As String In {"in", "backup", "recovery", "print", "spool"}
            Directory.CreateDirectory(Percorso("stuff", cartella))
        Next
        Aso.Save(Percorso("stuff", "in", "giro.aso"))
        ' Registration is set before the scan, so the package is imported as a registered device
        ' would import it.
        IsRegistered = True
        GenFileManager.ScanFile()
        ' The collector is set as logged in without going through fLogin.
        MyLocalSettings.CurEsattore = 7
        MyLocalSettings.CurEsattoreNome = "Mario Rossi"
    End Sub

    Public Function ApriLista(ByVal Tipo As String) As fListaLocali
        Dim lista As New fListaLocali
        lista.AttivaForm(Tipo)
        Return lista
    End Function

    Public Function Aperta(Of T As Form)() As T
        ' Last returns the newest open window of the type, the editor just opened from a list. It
        ' throws when none is open, which fails the test at once.
        Return Application.OpenForms.OfType(Of T)().Last()
    End Function

    ''' <summary>
    ''' A tap on a button cell of a list row, as the list raises it.
    ''' </summary>
    Public Sub ToccaBottone(ByVal f As Form, ByVal Lista As AdvancedList, ByVal Riga As Integer, ByVal Cella As Integer)
        ' The handler is found by name as the list's name plus "_ButtonClick", so it must keep
        ' that form. The CellEventArgs carries the row, its index and the cell.
        f.GetType().GetMethod(Lista.Name & "_ButtonClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, New Object() {Lista, New CellEventArgs(Lista.DataRows(Riga), Riga, Cella)})
    End Sub

    ''' <summary>
    ''' The activation that a window manager gives a screen when the one over it closes.
    ''' </summary>
    Public Sub Attiva(ByVal f As Form)
        ' OnActivated is protected, so it is invoked by reflection to run the refresh the form
        ' does on activation.
        f.GetType().GetMethod("OnActivated", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, New Object() {EventArgs.Empty})
    End Sub

    Public Function Chiavi(ByVal Lista As AdvancedList) As String()
        ' Each row's key is its last field.
        Return Lista.DataRows.Cast(Of Row)().Select(Function(r) r(r.FieldCount - 1)).ToArray()
    End Function

    Public Function Piede(ByVal Lista As AdvancedList) As String()
        ' StringData is a non-public property of the footer row; its values are the footer cells
        ' as shown.
        Return CType(GetType(HeaderRow).GetProperty("StringData", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Lista.FooterRow), String())
    End Function

    ''' <summary>
    ''' Lets the windows' timers run until the condition holds, for at most five seconds.
    ''' </summary>
    Public Sub Attendi(ByVal Condizione As Func(Of Boolean))
        Dim fine As Date = Now.AddSeconds(5)
        While Not Condizione() AndAlso Now < fine
            ' DoEvents lets pending timer ticks run, and the 20 ms sleep keeps the loop from
            ' spinning.
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        ' The condition is checked once more after the loop, so a timeout fails the test instead
        ' of letting it go on.
        Assert.True(Condizione())
    End Sub
End Module
