' Lets the user edit a single movement of a device between the current venue (CurLocale), the
' warehouse ("Magazzino") and another venue. AttivaForm copies the caller's movement into the
' working object Spostamento, and every edit goes to that copy. Checking an option button sets the
' source and destination and rebuilds the device list, which in turn rebuilds the counters list
' (ListaDati_Fill) and the summary list (ListaInfo_Fill). Choosing a device resets the copy's
' counters from that device. Saving goes through Spostamento.Check, writes the copy back into
' CurSpostamento and saves the work file; cancelling just closes the form.
Imports Renvaren.Controls

Public Class dtlSpostamento

    '---------------------------------------------------------------
    'Dichiarazioni
    '---------------------------------------------------------------
#Region "Dichiarazioni"

    ''' <summary>
    ''' The caller's movement, passed ByRef. It is changed only by CAMPI_Save, so closing the form
    ''' without saving leaves it as it was.
    ''' </summary>
    Private CurSpostamento As md_clsSpostamento
    ''' <summary>
    ''' Working copy that all handlers edit. It is rebuilt from CurSpostamento each time AttivaForm
    ''' runs.
    ''' </summary>
    Private Spostamento As md_clsSpostamento
    Private CurLocale As md_clsLocale
    ''' <summary>
    ''' Zero-based position, among the rows actually added to AListApparecchi, of the row matching
    ''' the movement's device, or -1 when no row matches.
    ''' </summary>
    Private ApparecchioSelectedIndex As Integer
    ''' <summary>
    ''' The device currently shown in the counters list. ListaApparecchi_Fill resets it to an empty
    ''' initialised device until a row matches or one is picked.
    ''' </summary>
    Private Apparecchio As md_clsApparecchio
    Private MyCmLocali As New ComboLocaliUtility
    Private myCmbTipoUti As New ComboGenericaUtility
    Private MyListaApparecchi As New ListaIncassiApparecchiUtility
    Private MyListaDati As New ListaVariabiliIncassoUtility
    Private MyListaInfo As New ListaVariabiliIncassoUtility
    ''' <summary>
    ''' Starts False. After the first MouseUp or Enter key on a list, the CellClick handlers stop
    ''' acting and row handling goes only through the MouseUp and KeyPress paths.
    ''' </summary>
    Private AlreadyDone As Boolean
    Private InfoSelectedRow As Integer

#End Region

    ''' <summary>
    ''' The collection loads happen before anything reads device or warehouse data. The copy is made
    ''' before CAMPI_Set and CAMPI_Load, because the handlers those calls trigger already write to
    ''' Spostamento. Show opens the form modelessly, so the caller does not wait for the save.
    ''' </summary>
    Public Sub AttivaForm(ByRef oCurSpostamento As md_clsSpostamento, ByRef oLocale As md_clsLocale)

        GenFileManager.LoadFileMagazzino()

        CurSpostamento = oCurSpostamento
        CurLocale = oLocale

        LblLocale.Text = CurLocale.Nome
        LblIndirizzo.Text = CurLocale.Indirizzo

        Spostamento = New md_clsSpostamento
        ' Edits go to this copy, so the caller's movement changes only when CAMPI_Save succeeds.
        CopySpostamento(CurSpostamento, Spostamento)
        Apparecchio = New md_clsApparecchio

        CAMPI_Set()
        CAMPI_Load()

        Show()

    End Sub

    ''' <summary>
    ''' Replaces Dest's meters and hopper counters with copies of the source's. Both collections are
    ''' indexed from 1.
    ''' </summary>
    Private Sub CopySpostamento(ByRef source As md_clsSpostamento, ByRef Dest As md_clsSpostamento)

        Dest.ApparecchioId = source.ApparecchioId
        Dest.ApparecchioTipo = source.ApparecchioTipo
        Dest.DataOraMovimento = source.DataOraMovimento
        Dest.DataPianificazione = source.DataPianificazione
        Dest.DestinazioneId = source.DestinazioneId
        Dest.DestinazioneTipo = source.DestinazioneTipo
        Dest.Effettuato = source.Effettuato
        Dest.Key = source.Key
        Dest.Note = source.Note
        Dest.Durata = source.Durata
        Dest.PianificazioneId = source.PianificazioneId
        Dest.Progressivo = source.Progressivo
        Dest.ProvenienzaId = source.ProvenienzaId
        Dest.ProvenienzaTipo = source.ProvenienzaTipo
        Dest.ToSend = source.ToSend

        Dim xC As Integer
        ' Both collections are cleared first, so the destination ends up with exactly the source's
        ' entries and nothing left over from earlier.
        Dest.Contatori.Clear()
        Dest.ContatoriHopper.Clear()
        For xC = 1 To source.Contatori.Count()
            Dim oCont As md_clsContatore = source.Contatori(xC)
            Dest.Contatori.Add(oCont.Tipo, oCont.cnOld, oCont.cnNew, oCont.Prezzo)
            oCont = Nothing
        Next
        For xC = 1 To source.ContatoriHopper.Count()
            Dim oCont As md_clsContatore = source.ContatoriHopper(xC)
            Dest.ContatoriHopper.Add(oCont.Tipo, oCont.cnOld, oCont.cnNew, oCont.Prezzo)
            oCont = Nothing
        Next

    End Sub

    ''' <summary>
    ''' Binds the helper utilities to their controls. The venue combo is preselected only when the
    ''' movement's source is a venue ("L").
    ''' </summary>
    Private Sub CAMPI_Set()

        MyCmLocali.curCombo = cmbLocale
        If Spostamento.ProvenienzaTipo = "L" Then MyCmLocali.CurLocaleID = Spostamento.ProvenienzaId
        MyCmLocali.FillJob()

        myCmbTipoUti.curCombo = CmbTipoApparecchio
        myCmbTipoUti.CurKey = ""
        myCmbTipoUti.Init()
        ' The empty value means no category filter. ListaApparecchi_Fill treats Value() = "" as
        ' "list every category", and only the INM branch applies the filter.
        myCmbTipoUti.AddItem("Mostra tutti", "")
        myCmbTipoUti.AddItem("New Slot", "NSL")
        myCmbTipoUti.AddItem("VLT", "VLT")
        myCmbTipoUti.AddItem("Change", "CHA")
        myCmbTipoUti.AddItem("Gioco C7A", "C7A")
        myCmbTipoUti.AddItem("Gioco C7B", "C7B")
        myCmbTipoUti.AddItem("Gioco C7C", "C7C")
        myCmbTipoUti.AddItem("Accessorio", "ACC")
        myCmbTipoUti.AddItem("Mobile", "MOB")
        myCmbTipoUti.AddItem("Scheda", "SCH")
        myCmbTipoUti.AddItem("Distributore", "DIS")

        MyListaApparecchi.curImageList = ImgApparecchi
        MyListaApparecchi.curLista = AListApparecchi
        MyListaApparecchi.TemaMain = Tema.MainMenuItem
        MyListaApparecchi.Init(True)

        MyListaDati.curImageList = ImgLista
        MyListaDati.curLista = aListaVairiabili
        MyListaDati.TemaMain = Tema.MainMenuItem
        MyListaDati.TemaTitolo = Tema.ListaFooter
        MyListaDati.Init()

        MyListaInfo.curImageList = ImgLista
        MyListaInfo.curLista = aListaRiepilogo
        MyListaInfo.TemaMain = Tema.MainMenuItem
        MyListaInfo.TemaTitolo = Tema.ListaFooter
        MyListaInfo.Init()

    End Sub

    ''' <summary>
    ''' Checking the option that matches the movement type raises its CheckedChanged handler, which
    ''' sets source and destination and fills the lists. If no case matches, no option is checked
    ''' and the lists stay empty until the user picks one.
    ''' </summary>
    Private Sub CAMPI_Load()

        Select Case Spostamento.Tipo
            Case "DIS"
                OptDis.Checked = True
            Case "INM"
                OptIM.Checked = True
            Case "INL"
                OptIL.Checked = True
        End Select

        ' Moving to the first item ("Mostra tutti") raises SelectedIndexChanged when the index
        ' actually changes, which refills the device list a second time.
        CmbTipoApparecchio.SelectedIndex = 0

    End Sub

    ''' <summary>
    ''' Rebuilds the editable list. Each row's last field is a key that DATI_Process dispatches on:
    ''' "DUR", "NOT", "CN_" plus a counter key, or "CH_" plus a hopper counter key. Rows added with
    ''' an empty key, such as the hopper totals and the network details, do nothing when clicked. It
    ''' ends by rebuilding the summary list, so both lists stay in step after every edit.
    ''' </summary>
    Private Sub ListaDati_Fill()

        aListaVairiabili.BeginUpdate()
        aListaVairiabili.DataRows.Clear()

        MyListaDati.AddTitolo("Informazioni generali")
        MyListaDati.AddImporto("Minuti impiegati", Spostamento.Durata, "DUR", True)
        MyListaDati.AddInfo("Note", Spostamento.Note, "NOT")

        MyListaDati.AddTitolo(Apparecchio.Etichetta)

        ' INM and INL bring a device into the venue, so the counters are installation readings;
        ' DIS shows removal readings.
        If Spostamento.Tipo = "INM" Or Spostamento.Tipo = "INL" Then
            MyListaDati.AddTitolo("Contatori Installazione")
        Else
            MyListaDati.AddTitolo("Contatori Disinstallazione")
        End If

        Dim xC As Integer
        ' The number of rows comes from the device's collection type, but the values are read by
        ' position from Spostamento.Contatori. That collection must therefore hold at least
        ' TipoIncassoNumContatori entries, indexed from 1.
        For xC = 1 To Apparecchio.TipoIncassoNumContatori()
            MyListaDati.AddImporto(Apparecchio.TipoIncassoNomeContatore(xC), Spostamento.Contatori(xC).cnNew, "CN_" & Spostamento.Contatori(xC).Key, False)
        Next

        If Spostamento.Tipo = "INM" Or Spostamento.Tipo = "INL" Then
            MyListaDati.AddTitolo("Livelli Hopper Iniziali")
        Else
            MyListaDati.AddTitolo("Livelli Hopper Finali")
        End If

        MyListaDati.AddTitolo("  Quota Hopper Società")
        ' The first row shows the total of the company-share hopper counters. It has an empty key
        ' and cannot be edited.
        MyListaDati.AddImporto("Carica Societa", Spostamento.ContatoriHopper.Saldo("HS"), "", False)
        For xC = 1 To Spostamento.ContatoriHopper.Count()
            ' The two-letter prefix of Tipo picks the company share: "HS1" and "HS2" are listed
            ' here, while "HL1" is left for the venue section below.
            If Mid(Spostamento.ContatoriHopper(xC).Tipo, 1, 2) = "HS" Then
                ' The label appends the counter's price, for example "(2 E.)" for a counter whose
                ' Prezzo is 2.
                MyListaDati.AddImporto(Spostamento.ContatoriHopper(xC).TipoText & " (" & Spostamento.ContatoriHopper(xC).Prezzo & " E.)", Spostamento.ContatoriHopper(xC).cnNew, "CH_" & Spostamento.ContatoriHopper(xC).Key, False)
            End If
        Next

        MyListaDati.AddTitolo("  Quota Hopper Locale")
        MyListaDati.AddImporto("Carica Locale", Spostamento.ContatoriHopper.Saldo("HL"), "", False)
        For xC = 1 To Spostamento.ContatoriHopper.Count()
            If Mid(Spostamento.ContatoriHopper(xC).Tipo, 1, 2) = "HL" Then
                MyListaDati.AddImporto(Spostamento.ContatoriHopper(xC).TipoText & " (" & Spostamento.ContatoriHopper(xC).Prezzo & " E.)", Spostamento.ContatoriHopper(xC).cnNew, "CH_" & Spostamento.ContatoriHopper(xC).Key, False)
            End If
        Next

        ' Network details are shown only for comma-6 devices. The concessionaire is looked up
        ' under the key "C" followed by its id, for example "C7".
        If Apparecchio.Comma = ndEnumCls.nolCommaEnum.nolComma6 Then

            MyListaDati.AddTitolo("Dettagli rete")
            MyListaDati.AddInfo("Concessionario", MyParameters.Concessionari("C" & Apparecchio.IdConcessionario).NomeConcessionario, "")
            MyListaDati.AddInfo("Rete", Apparecchio.TipoReteText, "")

        End If

        aListaVairiabili.EndUpdate()

        ListaInfo_Fill()

    End Sub

    ''' <summary>
    ''' Read-only summary of where the movement goes. The device label is looked up in the
    ''' collection that matches the type: the current venue for DIS, the warehouse parameters for
    ''' INM, and the source venue for INL.
    ''' </summary>
    Private Sub ListaInfo_Fill()

        aListaRiepilogo.BeginUpdate()
        aListaRiepilogo.DataRows.Clear()

        Dim NewKeyApp As String = "", NewKeyLoc As String = ""

        ' Device key format: "A" followed by the id, "_" and the type, for example id 12 and type
        ' "NSL" give "A12_NSL". An id of 0 or less leaves the key empty and the summary shows
        ' "(Nessuno)".
        If Spostamento.ApparecchioId > 0 Then NewKeyApp = "A" & Spostamento.ApparecchioId & "_" & Spostamento.ApparecchioTipo

        With MyListaInfo

            .AddTitolo("Spostamento")
            ' Uses the caller's movement, not the working copy, for the type label.
            .AddInfo("Tipo", CurSpostamento.TipoText, "")

            Select Case Spostamento.Tipo
                Case "DIS"
                    .AddInfo("Provenienza", CurLocale.Nome, "")
                    .AddInfo("Destinazione", "Magazzino", "")
                    If NewKeyApp <> "" Then .AddInfo("Apparecchio", CurLocale.Apparecchi(NewKeyApp).Etichetta, "")
                    If NewKeyApp = "" Then .AddInfo("Apparecchio", "(Nessuno)", "")
                Case "INM"
                    .AddInfo("Provenienza", "Magazzino", "")
                    .AddInfo("Destinazione", CurLocale.Nome, "")
                    If NewKeyApp <> "" Then .AddInfo("Apparecchio", MyParameters.Apparecchi(NewKeyApp).Etichetta, "")
                    If NewKeyApp = "" Then .AddInfo("Apparecchio", "(Nessuno)", "")
                Case "INL"
                    ' With no source venue chosen, NewKeyLoc stays empty. The device then shows as
                    ' "(Nessuno)" even if an id is set, because the lookup needs both keys.
                    If Spostamento.ProvenienzaId > 0 Then
                        NewKeyLoc = "L" & Spostamento.ProvenienzaId
                        .AddInfo("Provenienza", MyJobLocali(NewKeyLoc).Nome, "")
                    Else
                        .AddInfo("Provenienza", "Non Specificato", "")
                    End If
                    .AddInfo("Destinazione", CurLocale.Nome, "")
                    If NewKeyApp <> "" And NewKeyLoc <> "" Then .AddInfo("Apparecchio", MyJobLocali(NewKeyLoc).Apparecchi(NewKeyApp).Etichetta, "")
                    If NewKeyApp = "" Or NewKeyLoc = "" Then .AddInfo("Apparecchio", "(Nessuno)", "")
            End Select

            .AddTitolo("Verifica Spostamento")
            ' Shows the validation text as it stands now. CAMPI_Save accepts only when this text
            ' is exactly "OK".
            .AddInfo("Stato", Spostamento.Check, "")

            ' The planning section appears only for movements linked to a plan (PianificazioneId >
            ' 0).
            If Spostamento.PianificazioneId > 0 Then
                .AddTitolo("Pianificazione Spostamento")
                .AddInfo("Data ", MAIN_FormatData(Spostamento.DataPianificazione), "")
            End If

        End With

        aListaRiepilogo.EndUpdate()

    End Sub

    ''' <summary>
    ''' Rebuilds the list of devices that can be moved for the current type, filtered by the search
    ''' text and, for INM only, by category. xIdx counts only the rows actually added, so it matches
    ''' the row position in DataRows. When a row's id and type equal the movement's, that row is
    ''' selected and its device becomes Apparecchio.
    ''' </summary>
    Private Sub ListaApparecchi_Fill()

        ApparecchioSelectedIndex = -1
        Apparecchio = New md_clsApparecchio
        Apparecchio.Init()
        AListApparecchi.BeginUpdate()
        AListApparecchi.DataRows.Clear()
        Dim xIdx As Integer, xC As Integer

        Select Case Spostamento.Tipo

            Case "DIS"

                ' DIS: only devices already at the current venue can be removed.
                For xC = 1 To CurLocale.Apparecchi.Count()
                    With CurLocale
                        ' The search is a case-insensitive substring match on the label; an empty
                        ' box lets every device through.
                        If txtCerca.Text = "" Or InStr(.Apparecchi(xC).Etichetta, txtCerca.Text, CompareMethod.Text) > 0 Then
                            MyListaApparecchi.AddApparecchioMagazzino(.Apparecchi(xC))
                            'SEL
                            If .Apparecchi(xC).IdDb = Spostamento.ApparecchioId And .Apparecchi(xC).Tipo = Spostamento.ApparecchioTipo Then
                                ApparecchioSelectedIndex = xIdx
                                Apparecchio = .Apparecchi(xC)
                            End If
                            xIdx += 1
                        End If
                    End With
                Next

            Case "INM"

                For xC = 1 To MyParameters.Apparecchi.Count()
                    With MyParameters
                        If .Apparecchi(xC).Categoria = myCmbTipoUti.Value() Or myCmbTipoUti.Value() = "" Then
                            If txtCerca.Text = "" Or InStr(.Apparecchi(xC).Etichetta, txtCerca.Text, CompareMethod.Text) > 0 Then
                                MyListaApparecchi.AddApparecchioMagazzino(.Apparecchi(xC))
                                'SEL
                                If .Apparecchi(xC).IdDb = Spostamento.ApparecchioId And .Apparecchi(xC).Tipo = Spostamento.ApparecchioTipo Then
                                    ApparecchioSelectedIndex = xIdx
                                    Apparecchio = .Apparecchi(xC)
                                End If
                                xIdx += 1
                            End If
                        End If
                    End With
                Next

            Case "INL"

                ' INL with no source venue chosen lists nothing, leaving xIdx at 0 and Apparecchio
                ' empty.
                If Spostamento.ProvenienzaId > 0 Then

                    For xC = 1 To MyJobLocali("L" & Spostamento.ProvenienzaId).Apparecchi.Count()
                        With MyJobLocali("L" & Spostamento.ProvenienzaId)
                            ' When the chosen source is the current venue itself, every row is
                            ' excluded, so a device cannot be moved from a venue to itself.
                            If (txtCerca.Text = "" Or InStr(.Apparecchi(xC).Etichetta, txtCerca.Text, CompareMethod.Text) > 0) And CurLocale.IdDb <> .IdDb Then
                                MyListaApparecchi.AddApparecchioMagazzino(.Apparecchi(xC))
                                'SEL
                                If .Apparecchi(xC).IdDb = Spostamento.ApparecchioId And .Apparecchi(xC).Tipo = Spostamento.ApparecchioTipo Then
                                    ApparecchioSelectedIndex = xIdx
                                    Apparecchio = .Apparecchi(xC)
                                End If
                                xIdx += 1
                            End If
                        End With
                    Next

                End If

        End Select

        AListApparecchi.EndUpdate()

        ' When nothing matched, the index is -1. The Try ignores whatever the list does with that
        ' index and leaves no row selected.
        Try
            AListApparecchi.DataRows(ApparecchioSelectedIndex).Selected = True
            AListApparecchi.EnsureVisible(AListApparecchi.DataRows(ApparecchioSelectedIndex))
        Catch ex As Exception
        End Try

        ListaDati_Fill()

        ' Shows how many devices passed the filters.
        LblCoout.Text = xIdx

    End Sub

    ''' <summary>
    ''' Key is the last field of the clicked device row, used as the key into the collection that
    ''' matches the movement type. Choosing a device rebuilds the movement's counters from that
    ''' device's readings.
    ''' </summary>
    Private Sub Apparecchio_Sel(ByVal Key As String)

        'Devo resettare il blocco dello spostamento
        Select Case Spostamento.Tipo
            Case "DIS"
                Apparecchio = CurLocale.Apparecchi(Key)
            Case "INM"
                Apparecchio = MyParameters.Apparecchi(Key)
            Case "INL"
                ' For INL with no source venue, Apparecchio keeps its previous value and the id
                ' and type below are taken from it.
                If Spostamento.ProvenienzaId > 0 Then
                    Apparecchio = MyJobLocali("L" & Spostamento.ProvenienzaId).Apparecchi(Key)
                End If
        End Select
        Spostamento.ApparecchioId = Apparecchio.IdDb
        Spostamento.ApparecchioTipo = Apparecchio.Tipo

        ' Counters are rebuilt from scratch, so readings entered for a previously chosen device
        ' are dropped.
        Spostamento.Contatori.Clear()
        'aggiorno cn old
        Dim xC As Integer
        For xC = 1 To Apparecchio.Contatori.Count()
            Dim oCont As md_clsContatore = Apparecchio.Contatori(xC)
            ' A counter without a new reading starts from its old one. For example, cnOld 1500 and
            ' cnNew 0 give an entry of 1500/1500, so the edit form opens on the last known value.
            If oCont.cnNew > 0 Then
                Spostamento.Contatori.Add(oCont.Tipo, oCont.cnOld, oCont.cnNew, oCont.Prezzo)
            Else
                Spostamento.Contatori.Add(oCont.Tipo, oCont.cnOld, oCont.cnOld, oCont.Prezzo)
            End If
            oCont = Nothing
        Next
        For xC = 1 To Apparecchio.ContatoriHopper.Count()
            Dim oCont As md_clsContatore = Apparecchio.ContatoriHopper(xC)
            If oCont.cnNew > 0 Then
                Spostamento.Contatori.Add(oCont.Tipo, oCont.cnOld, oCont.cnNew, oCont.Prezzo)
            Else
                Spostamento.Contatori.Add(oCont.Tipo, oCont.cnOld, oCont.cnOld, oCont.Prezzo)
            End If
            oCont = Nothing
        Next

        ' Hopper counters are created only when the movement has none, so hopper levels already
        ' entered survive a change of device. DIS starts from the device's updated company and
        ' venue balances at price 1. Installations start with four zero counters at prices 1 and 2
        ' for each share.
        If Spostamento.ContatoriHopper.Count() = 0 Then

            Select Case Spostamento.Tipo
                Case "DIS"
                    Spostamento.ContatoriHopper.Add("HS1", 0, Apparecchio.HopperSaldoAggiornatoSoc, 1)
                    Spostamento.ContatoriHopper.Add("HL1", 0, Apparecchio.HopperSaldoAggiornatoLoc, 1)
                Case "INM"
                    Spostamento.ContatoriHopper.Add("HS1", 0, 0, 1)
                    Spostamento.ContatoriHopper.Add("HS2", 0, 0, 2)
                    Spostamento.ContatoriHopper.Add("HL1", 0, 0, 1)
                    Spostamento.ContatoriHopper.Add("HL2", 0, 0, 2)
                Case "INL"
                    Spostamento.ContatoriHopper.Add("HS1", 0, 0, 1)
                    Spostamento.ContatoriHopper.Add("HS2", 0, 0, 2)
                    Spostamento.ContatoriHopper.Add("HL1", 0, 0, 1)
                    Spostamento.ContatoriHopper.Add("HL2", 0, 0, 2)
            End Select

        End If

        ListaDati_Fill()

    End Sub

    ''' <summary>
    ''' Returns False without changing anything when validation fails, and shows the message from
    ''' Check. On success the copy is written back, the affected venues are flagged for saving, a
    ''' new movement is numbered and queued, and the work file is saved.
    ''' </summary>
    Private Function CAMPI_Save() As Boolean

        If Spostamento.Check <> "OK" Then
            MsgBox(Spostamento.Check)
            Return False
        End If

        'LOCALE
        CopySpostamento(Spostamento, CurSpostamento)

        ' The stored balance is the company-share ("HS") hopper total only.
        CurSpostamento.Saldo = Spostamento.ContatoriHopper.Saldo("HS")
        CurSpostamento.ToSend = 1
        CurSpostamento.Effettuato = 1
        CurSpostamento.UpdateLocalVars()
        ' Clearing SkipOnSave on the destination venue and, for venue-to-venue moves, on the
        ' source venue ensures both are written with the next save.
        CurLocale.SkipOnSave = False
        If CurSpostamento.ProvenienzaTipo = "L" Then
            MyJobLocali("L" & CurSpostamento.ProvenienzaId).SkipOnSave = False
        End If

        ' An empty Key marks a movement not yet in the job list. It gets the next progressive
        ' number and is added once; an existing movement is only logged as modified.
        If CurSpostamento.Key = "" Then
            CurSpostamento.Progressivo = MyLocalSettings.getNextProgessivo
            MyJobMove.Add(CurSpostamento)
            MyLocalSettings.Logger.Trace(Me.Text, "Inserimento spostamento " & CurSpostamento.Direzione, "I", _
    CurSpostamento.Progressivo, CurSpostamento.DestinazioneText & " " & CurSpostamento.ApparecchioNome, "")
        Else
            MyLocalSettings.Logger.Trace(Me.Text, "Modifica spostamento " & CurSpostamento.Direzione, "I", _
            CurSpostamento.Progressivo, CurSpostamento.DestinazioneText & " " & CurSpostamento.ApparecchioNome, "")
        End If

        GenFileManager.SaveFileWork("Salvataggio spostamento")

        Return True

    End Function

    ''' <summary>
    ''' Removal: from the current venue to the warehouse (id 0). The venue and category combos are
    ''' hidden because the list comes only from the current venue.
    ''' </summary>
    Private Sub OptDis_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OptDis.CheckedChanged

        If OptDis.Checked Then

            Spostamento.DestinazioneTipo = "M"
            Spostamento.DestinazioneId = 0
            Spostamento.ProvenienzaTipo = "L"
            Spostamento.ProvenienzaId = CurLocale.IdDb

            cmbLocale.Visible = False
            CmbTipoApparecchio.Visible = False
            ListaApparecchi_Fill()

        End If

    End Sub

    ''' <summary>
    ''' Install from warehouse: only here is the category combo shown, matching the category filter
    ''' used in the INM branch of ListaApparecchi_Fill.
    ''' </summary>
    Private Sub OptIM_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OptIM.CheckedChanged

        If OptIM.Checked Then

            Spostamento.DestinazioneTipo = "L"
            Spostamento.DestinazioneId = CurLocale.IdDb

            Spostamento.ProvenienzaTipo = "M"
            Spostamento.ProvenienzaId = 0

            cmbLocale.Visible = False
            CmbTipoApparecchio.Visible = True
            ListaApparecchi_Fill()

        End If

    End Sub

    ''' <summary>
    ''' Install from another venue: the source is whatever the venue combo currently holds, and the
    ''' combo is shown so it can be changed.
    ''' </summary>
    Private Sub OptIL_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OptIL.CheckedChanged

        If OptIL.Checked Then

            Spostamento.DestinazioneTipo = "L"
            Spostamento.DestinazioneId = CurLocale.IdDb

            Spostamento.ProvenienzaTipo = "L"
            Spostamento.ProvenienzaId = MyCmLocali.LocaleJobId()

            cmbLocale.Visible = True
            CmbTipoApparecchio.Visible = False
            ListaApparecchi_Fill()

        End If

    End Sub

    Private Sub CmbTipoApparecchio_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmbTipoApparecchio.SelectedIndexChanged
        ListaApparecchi_Fill()
    End Sub
    
    ''' <summary>
    ''' Typing only restarts this timer. The tick turns itself off and refills once, so the list is
    ''' rebuilt after the user pauses instead of on every keystroke.
    ''' </summary>
    Private Sub TmrSearch_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TmrSearch.Tick

        TmrSearch.Enabled = False
        ListaApparecchi_Fill()

    End Sub

    ''' <summary>
    ''' MyInput is enabled only while the search box has focus.
    ''' </summary>
    Private Sub txtCerca_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCerca.GotFocus
        MyInput.Enabled = True
    End Sub

    Private Sub txtCerca_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCerca.LostFocus
        MyInput.Enabled = False
    End Sub

    Private Sub txtCerca_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtCerca.TextChanged

        TmrSearch.Enabled = True

    End Sub

    ''' <summary>
    ''' Fits the tab to the form, keeping room for the save button plus 8 pixels and a 2-pixel
    ''' margin. For example, a client height of 300 with the tab at Y 20 and a 30-pixel button gives
    ''' 300 - 20 - 2 - 38 = 240. Any error during layout is ignored.
    ''' </summary>
    Private Sub dtlSpostamento_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Try
            TabBase.Height = Me.ClientSize.Height - TabBase.Location.Y - 2 - (cmdSalva.Height + 8)
            TabBase.Width = Me.ClientSize.Width - TabBase.Location.X - 2

            AListApparecchi.Width = CInt(TabBase.Width - (5 * ZoomFactor))
            aListaRiepilogo.Width = CInt(TabBase.Width - (5 * ZoomFactor))
            aListaVairiabili.Width = CInt(TabBase.Width - (5 * ZoomFactor))

            AListApparecchi.Height = CInt(TabBase.Height - TabBase.ToolbarSize.Height - (5 * ZoomFactor) - AListApparecchi.Location.Y)
            aListaRiepilogo.Height = CInt(TabBase.Height - TabBase.ToolbarSize.Height - (5 * ZoomFactor))
            aListaVairiabili.Height = CInt(TabBase.Height - TabBase.ToolbarSize.Height - (5 * ZoomFactor))
        Catch ex As Exception
        End Try


    End Sub

    ''' <summary>
    ''' The venue combo affects the movement only for venue-to-venue moves; in the other modes its
    ''' changes are ignored.
    ''' </summary>
    Private Sub cmbLocale_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLocale.SelectedIndexChanged

        If OptIL.Checked Then
            Spostamento.ProvenienzaId = MyCmLocali.LocaleJobId()
            ListaApparecchi_Fill()
        End If

    End Sub

    Private Sub cmdAnnulla_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAnnulla.Click
        Me.Close()
    End Sub

    Private Sub cmdSalva_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSalva.Click

        If CAMPI_Save() Then Me.Close()

    End Sub

    Private Sub AListApparecchi_CellClick(ByVal sender As Object, ByVal e As Renvaren.Controls.AdvancedList.CellEventArgs) Handles AListApparecchi.CellClick

        If Not AlreadyDone Then
            ' The device key is stored in the row's last field.
            Dim Key As String = e.DataRow.StringData(e.DataRow.FieldCount() - 1)
            Apparecchio_Sel(Key)
        End If

    End Sub

    Private Sub AListApparecchi_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles AListApparecchi.MouseUp
        If Not AListApparecchi.SelectedRow Is Nothing Then
            AlreadyDone = True
            Dim Key As String = AListApparecchi.SelectedRow.StringData(AListApparecchi.SelectedRow.FieldCount() - 1)
            Apparecchio_Sel(Key)
        End If
    End Sub

    Private Sub aListaVairiabili_CellClick(ByVal sender As Object, ByVal e As Renvaren.Controls.AdvancedList.CellEventArgs) Handles aListaVairiabili.CellClick

        If Not AlreadyDone Then
            Dim Key As String, Etichetta As String
            ' Field 1 of the row is used as the label shown in the edit form.
            Key = e.DataRow(e.DataRow.FieldCount() - 1)
            Etichetta = e.DataRow(1)
            InfoSelectedRow = e.RowIndex
            DATI_Process(Key, Etichetta)
        End If

    End Sub

    Private Sub DATI_Select()

        If aListaVairiabili.SelectedRow Is Nothing Then Exit Sub
        Dim Key As String, Etichetta As String
        Key = aListaVairiabili.SelectedRow(aListaVairiabili.SelectedRow.FieldCount() - 1)
        Etichetta = aListaVairiabili.SelectedRow(1)

        DATI_Process(Key, Etichetta)

    End Sub

    ''' <summary>
    ''' Dispatches on the first three characters of the row key. Mid(Key, 4) removes the prefix, so
    ''' "CN_X" edits the counter keyed "X". Each editor is modal, and the lists are rebuilt only
    ''' when that editor reports Saved, so cancelling leaves the movement untouched.
    ''' </summary>
    Private Sub DATI_Process(ByVal Key As String, ByVal Etichetta As String)

        If Key = "" Then Exit Sub

        Select Case Mid(Key, 1, 3)

            Case "CN_"
                Dim frm As New dtlContatore
                frm.AttivaFormEdit(Spostamento.Contatori(Mid(Key, 4)), Etichetta)
                frm.ShowDialog()
                If frm.Saved Then ListaDati_Fill()

            Case "CH_"
                Dim frm As New dtlContatore
                frm.AttivaFormEdit(Spostamento.ContatoriHopper(Mid(Key, 4)), Etichetta)
                frm.ShowDialog()
                If frm.Saved Then ListaDati_Fill()

            Case "DUR"
                Dim frm As New dtlImporto
                frm.Importo = Spostamento.Durata
                frm.MyCaption = "Minuti"
                frm.AttivaForm("Inserire la durata dello spostamento in minuti", "Durata", "Spostamento")
                frm.ShowDialog()
                If frm.Saved Then
                    Spostamento.Durata = frm.Importo
                    ListaDati_Fill()
                End If

            Case "NOT"
                Dim frm As New dtlTesto
                frm.MyText = Spostamento.Note
                frm.MyCaption = "Note"
                frm.AttivaForm("Inserire la nota descrittiva dello spostamento", "Note", "Spostamento")
                frm.ShowDialog()
                If frm.Saved Then
                    Spostamento.Note = frm.MyText
                    ListaDati_Fill()
                End If

        End Select

    End Sub

    ''' <summary>
    ''' Enter (character 13) edits the selected row, like a mouse release.
    ''' </summary>
    Private Sub aListaVairiabili_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles aListaVairiabili.KeyPress
        If e.KeyChar = Chr(13) Then
            AlreadyDone = True
            DATI_Select()
        End If
    End Sub

    Private Sub aListaVairiabili_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles aListaVairiabili.MouseUp
        If Not aListaVairiabili.SelectedRow Is Nothing Then
            AlreadyDone = True
            DATI_Select()
        End If
    End Sub
End Class
