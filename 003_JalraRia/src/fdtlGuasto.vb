''' <summary>
''' A form for viewing and editing one fault record for a device at a location. AttivaForm keeps the
''' caller's record, proposes the last-used technician if none is set, fills the combos through
''' helper utilities (CAMPI_Set), copies the record into the controls (CAMPI_Load) and shows the
''' form. CAMPI_Set must run before CAMPI_Load, because the load reads each utility's selectedIndex
''' and the location key prepared there. Saving writes the controls back into the same record
''' object, numbers it on its first save, adds new records to MyJobGuasti and writes the work file.
''' The history button lists past interventions for the chosen device, asking a web service when
''' none are found locally.
''' </summary>
Public Class fdtlGuasto
    '****************************************************************************************************
    ' DICHIARAZIONE OGGETTI
    Dim CurGuasto As md_clsGuasto
    ''' <summary>
    ''' Key of the current location in MyJobLocali, built as "L" plus the location id; set in
    ''' CAMPI_Set and reused by CAMPI_Save to clear that location's SkipOnSave flag.
    ''' </summary>
    Dim KeyLocale As String
    '****************************************************************************************************
    ' UTILITIES
    Dim MyCmbAwpUtility As New ComboApparecchioUtility
    ''' <summary>
    ''' Each combo has its own utility instance because each keeps its combo, current value and
    ''' selected index between CAMPI_Set, CAMPI_Load and CAMPI_Save.
    ''' </summary>
    Dim MyCmbParTipoGuastoUtility As New ComboParametriUtility
    Dim MyCmbParTipoInterventoUtility As New ComboParametriUtility
    Dim MyCmdParTecnico As New ComboParametriUtility
    '****************************************************************************************************
    ' ATTIVAZIONE
    Public Sub AttivaForm(ByRef oCurGuasto As md_clsGuasto)

        ' The record is kept by reference, so every field CAMPI_Save sets changes the caller's
        ' object, including one already stored in MyJobGuasti.
        CurGuasto = oCurGuasto

        ' A technician id of 0 counts as unset and gets the last technician saved in local
        ' settings; CAMPI_Save stores the chosen one back, so the next new fault proposes it.
        If CurGuasto.IdTecnico = 0 Then
            CurGuasto.IdTecnico = MyLocalSettings.CurTecnico
        End If
        CAMPI_Set()

        CAMPI_Load()

        Me.Show()

    End Sub
    Private Sub CAMPI_Set()
        ' Item order matters: CAMPI_Load selects an index from GetUrgenzaComboIndex, while
        ' CAMPI_Save stores the selected text rather than the index.
        CmbUrgenza.Items.Add("Alto")
        CmbUrgenza.Items.Add("Medio")
        CmbUrgenza.Items.Add("Basso")

        KeyLocale = "L" & CurGuasto.IdLocale
        MyCmbAwpUtility.curIamgeLst = ImgApparecchi
        MyCmbAwpUtility.curCombo = cmbApparecchio
        MyCmbAwpUtility.Apparecchi = MyJobLocali.Item(KeyLocale).Apparecchi
        MyCmbAwpUtility.CurApparecchioId = CurGuasto.ApparecchioId
        MyCmbAwpUtility.CurApparecchioTipo = CurGuasto.ApparecchioCategoria
        MyCmbAwpUtility.Fill()


        MyCmbParTipoGuastoUtility.curCombo = CmbSegnalato
        MyCmbParTipoGuastoUtility.CurValue = CurGuasto.SegnalatoDa
        ' The cause type picks which parameter list fills the combo: "GUA" here for who reported
        ' the fault, "INT" below for the intervention type; "(Indicare)" is passed to Fill as the
        ' placeholder entry.
        MyCmbParTipoGuastoUtility.TipoCausale = "GUA"
        MyCmbParTipoGuastoUtility.Fill("(Indicare)")

        MyCmbParTipoInterventoUtility.curCombo = cmbTipoIntervento
        MyCmbParTipoInterventoUtility.CurValue = CurGuasto.IdTipoIntervento
        MyCmbParTipoInterventoUtility.TipoCausale = "INT"
        MyCmbParTipoInterventoUtility.Fill("(Indicare)")

        MyCmdParTecnico.curCombo = cmbTecnico
        MyCmdParTecnico.CurValue = CurGuasto.IdTecnico
        MyCmdParTecnico.FillTecnici("(Indicare)")
    End Sub

    Private Sub CAMPI_Load()

        txtDataApertura.Text = MAIN_FormatDataOra(CurGuasto.DataOraApertura)

        ' Comparisons ignore case, and any state other than "Aperto" shows as closed, so an empty
        ' or unknown state selects the closed option; the machine state below works the same way
        ' with "Funzionante".
        If CurGuasto.StatoGuasto.Equals("Aperto", StringComparison.InvariantCultureIgnoreCase) Then
            OptStatoGuastoA.Checked = True
        Else
            OptStatoGuastoC.Checked = True

        End If

        If CurGuasto.StatoMacchina.Equals("Funzionante", StringComparison.InvariantCultureIgnoreCase) Then
            OptStatoMF.Checked = True
        Else
            OptStatoMB.Checked = True
        End If

        txtLocale.Text = MyJobLocali.Item("L" & CurGuasto.IdLocale).Nome

        ' Each utility worked out during Fill which index matches the record's current value, so
        ' these lines only apply it.
        cmbApparecchio.SelectedIndex = MyCmbAwpUtility.selectedIndex
        CmbSegnalato.SelectedIndex = MyCmbParTipoGuastoUtility.selectedIndex
        cmbTecnico.SelectedIndex = MyCmdParTecnico.selectedIndex
        cmbTipoIntervento.SelectedIndex = MyCmbParTipoInterventoUtility.selectedIndex

        txtDescrizione.Text = CurGuasto.Descrizione
        txtNoteIntervento.Text = CurGuasto.NoteIntervento
        txtRif.Text = CurGuasto.RiferimentoTK
        CmbUrgenza.SelectedIndex = CurGuasto.GetUrgenzaComboIndex


    End Sub
    Private Function CAMPI_Save() As Boolean

        With CurGuasto
            If OptStatoGuastoA.Checked Then
                .StatoGuasto = "Aperto"
            End If

            ' Closing stamps DataOraChiusura with the current time as yyyyMMddHHmm, so a save at
            ' 14:05 gives a string ending in "1405"; saving an already closed fault again puts the
            ' new time in its place.
            If OptStatoGuastoC.Checked Then
                .StatoGuasto = "Chiuso"
                .DataOraChiusura = Format(Date.Now, "yyyyMMddHHmm")
            End If

            If OptStatoMF.Checked Then
                .StatoMacchina = "Funzionante"
            End If

            If OptStatoMB.Checked Then
                .StatoMacchina = "Non Funzionante"
            End If

            .ApparecchioCategoria = MyCmbAwpUtility.ApparecchioCategoria
            .ApparecchioId = MyCmbAwpUtility.ApparecchioId

            .Descrizione = txtDescrizione.Text
            .NoteIntervento = txtNoteIntervento.Text
            .RiferimentoTK = txtRif.Text

            .LivelloUrgenza = CmbUrgenza.Text
            .SegnalatoDa = MyCmbParTipoGuastoUtility.Value
            .IdTipoIntervento = MyCmbParTipoInterventoUtility.Value
            .IdTecnico = MyCmdParTecnico.ValueTecnico
            ' ToSend is set to 1 on every save, whether the record is new or edited.
            .ToSend = 1
            ' The technician is written to the settings file here, which is where AttivaForm reads
            ' the default for the next fault.
            MyLocalSettings.CurTecnico = .IdTecnico
            MyLocalSettings.saveFileIni()
        End With


        ' A progressive of 0 marks a record never saved: it gets the next number from local
        ' settings and a processing timestamp, both only once.
        If CurGuasto.Progressivo = 0 Then
            CurGuasto.Progressivo = MyLocalSettings.getNextProgessivo
            CurGuasto.DataOraLavorazione = Format(Date.Now, "yyyyMMddHHmm")
        End If
        MyJobLocali.Item(KeyLocale).SkipOnSave = False
        ' An empty Key means the record is not yet in MyJobGuasti, so it is added; otherwise it is
        ' already there and was updated in place through the shared reference.
        If CurGuasto.Key = "" Then
            MyJobGuasti.Add(CurGuasto)
            MyLocalSettings.Logger.Trace("Gestione guasti", "Aggiunto guasto " & CurGuasto.Progressivo & " " & cmbApparecchio.Text, "I", 0, "0", "")
        Else
            MyLocalSettings.Logger.Trace("Gestione guasti", "Modificato guasto " & CurGuasto.Progressivo & " " & cmbApparecchio.Text, "I", 0, "0", "")
        End If
        GenFileManager.SaveFileWork("Salvataggio Guasto")
        ' Every path returns True, so cmdSalva_Click closes the form after each save.
        Return True

    End Function
    '****************************************************************************************************
    Private Sub fGuasto_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LblApparecchio.ForeColor = Tema.LabelColor
        LblDataApertura.ForeColor = Tema.LabelColor
        LblDescrizione.ForeColor = Tema.LabelColor

        LblLocale.ForeColor = Tema.LabelColor
        LblNoteIntervento.ForeColor = Tema.LabelColor
        LblRif.ForeColor = Tema.LabelColor
        LblSegnalatoDa.ForeColor = Tema.LabelColor
        LblStatoGuasto.ForeColor = Tema.LabelColor
        LblStatoMacchina.ForeColor = Tema.LabelColor
        lblUrgenza.ForeColor = Tema.LabelColor


        cmdAnnulla.BackColor = Tema.ButtonColor
        cmdAnnulla.BorderColor = Tema.ButtonColor

    End Sub

    Private Sub fGuasto_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try
            BasePanel.Width = Me.ClientSize.Width - 2
            BasePanel.Height = Me.ClientSize.Height - 2
            ' This overrides the height set just above, leaving room for the button row: with a
            ' client height of 300 and buttons 30 high, the panel gets 300-2-30-6 = 262 and the
            ' buttons sit 2 pixels below it.
            BasePanel.Height = Me.ClientSize.Height - 2 - cmdSalva.Height - 6
            cmdSalva.Top = BasePanel.Bottom + 2
            cmdAnnulla.Top = BasePanel.Bottom + 2
            cmdStorico.Top = BasePanel.Bottom + 2
            ' Fields are stretched so that they end 22 pixels inside the panel's right edge,
            ' whatever their left position.
            Dim fWidth As Integer = BasePanel.Width - 22
            cmbApparecchio.Width = fWidth - cmbApparecchio.Left
            txtDescrizione.Width = fWidth - txtDescrizione.Left
            txtNoteIntervento.Width = fWidth - txtNoteIntervento.Left
            CmbSegnalato.Width = fWidth - CmbSegnalato.Left
            CmbUrgenza.Width = fWidth - CmbSegnalato.Left
            cmbTecnico.Width = fWidth - CmbSegnalato.Left
            cmbTipoIntervento.Width = fWidth - CmbSegnalato.Left
            txtLocale.Width = fWidth - txtLocale.Left
        Catch Ex As Exception

        End Try

    End Sub
    Private Sub cmdAnnulla_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAnnulla.Click
        Me.Close()
    End Sub

    Private Sub cmdSalva_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSalva.Click
        If CAMPI_Save() Then
            Me.Close()
        End If
    End Sub

    Private Sub txtDescrizione_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDescrizione.GotFocus
        ' MyInput is enabled only while one of the two free-text boxes has focus and disabled
        ' again when focus leaves.
        MyInput.Enabled = True
    End Sub

    Private Sub txtDescrizione_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDescrizione.LostFocus
        MyInput.Enabled = False
    End Sub

    Private Sub txtNoteIntervento_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNoteIntervento.GotFocus
        MyInput.Enabled = True
    End Sub
    Private Sub txtNoteIntervento_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNoteIntervento.LostFocus
        MyInput.Enabled = False
    End Sub

    Private Sub cmdStorico_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStorico.Click
        ' The history is searched for the device chosen in the combo, which may differ from the
        ' one saved in the record.
        Dim myColAwp As New md_colInterventi
        myColAwp.IdApparecchio = MyCmbAwpUtility.ApparecchioId
        myColAwp.Categoria = MyCmbAwpUtility.ApparecchioCategoria
        myColAwp.NomeApparecchio = MyCmbAwpUtility.ApparecchioNome
        myColAwp.InterventiSearch()

        ' Only when the search finds nothing is the web service asked for XML; an empty reply
        ' leaves the collection empty and the summary form still opens.
        If myColAwp.Count = 0 Then
            Dim stringAuto As String = ""
            stringAuto = silWS_GetInterventi(myColAwp.IdApparecchio, myColAwp.Categoria)
            If stringAuto <> "" Then
                myColAwp.InterventiLoadXml(stringAuto)
                myColAwp.InterventiUpdate()

            End If
        End If

        Dim frmView As New fRiepilogo
        frmView.AttivaListaInterventi(myColAwp)
    End Sub

End Class
