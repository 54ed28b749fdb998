''' <summary>
''' Shows and edits one activity record for a site. AttivaForm takes the record, then CAMPI_Set
''' loads the equipment and cause combo helpers from it. CAMPI_Load then copies the record into the
''' controls. CAMPI_Set must run first, because CAMPI_Load reads each helper's selectedIndex, which
''' only exists after Fill. When the user saves, CAMPI_Save writes the controls back into the
''' record, marks it for sending, adds it to MyJobAttivita if it is new, and saves the work file.
''' </summary>
Public Class fdtlAttivita

    Private CurAttivita As md_clsAttivita
    Private KeyLocale As String
    Private MyCmbAwpUtility As New ComboApparecchioUtility
    Private MyCmdParUtility As New ComboParametriUtility

#Region "Apertura form"

    Public Sub AttivaForm(ByRef oCurAttivita As md_clsAttivita)
        CurAttivita = oCurAttivita
        CAMPI_Set()
        CAMPI_Load()
        'apro la scheda
        Me.Show()
    End Sub

#End Region

#Region "Gestione Interfaccia"
    Private Sub CAMPI_Set() 'Set origini e imposta tutti i campi
        ' Builds the site key, e.g. Idlocale 7 gives "L7". CAMPI_Save uses the same key to reach
        ' the site again in MyJobLocali.
        KeyLocale = "L" & CurAttivita.Idlocale

        'imposto l'elenco degli apparecchi
        MyCmbAwpUtility.curIamgeLst = ImgApparecchi
        MyCmbAwpUtility.curCombo = Me.cmbApparecchio
        MyCmbAwpUtility.Apparecchi = MyJobLocali(KeyLocale).Apparecchi
        MyCmbAwpUtility.CurApparecchioId = CurAttivita.ApparecchioId
        MyCmbAwpUtility.CurApparecchioTipo = CurAttivita.ApparecchioTipo
        ' Fill runs only after the image list, combo, equipment list and current id/type are all
        ' set, since it fills the combo from them.
        MyCmbAwpUtility.Fill()

        'Causali
        MyCmdParUtility.curCombo = Me.CmbCausale
        MyCmdParUtility.CurValue = CurAttivita.IdCausale
        MyCmdParUtility.TipoCausale = "ATT"
        MyCmdParUtility.Fill("(Indicare)")

    End Sub

    Private Sub CAMPI_Load() 'carica i dati sulla form
        txtDataApertura.Text = MAIN_FormatDataOra(CurAttivita.DataOra)
        txtLocale.Text = MyJobLocali("L" & Me.CurAttivita.Idlocale).Nome
        ' This index was worked out by Fill in CAMPI_Set, so the combo opens on the record's
        ' current equipment.
        cmbApparecchio.SelectedIndex = MyCmbAwpUtility.selectedIndex
        CmbCausale.SelectedIndex = MyCmdParUtility.selectedIndex
        txtDescrizione.Text = CurAttivita.Descrizione
        txtTempo.Text = CurAttivita.TempoImpiegato
    End Sub

    Private Function CAMPI_Save() As Boolean 'Salvataggio campi

        'valorizzo i valori del dato da salvare
        With CurAttivita
            .ApparecchioTipo = Me.MyCmbAwpUtility.ApparecchioTipo
            .ApparecchioId = Me.MyCmbAwpUtility.ApparecchioId

            .Descrizione = Me.txtDescrizione.Text
            ' Val reads only the leading numeric part, so "12min" gives 12 and an empty box gives
            ' 0. CInt then rounds to even, so "2.5" gives 2.
            .TempoImpiegato = CInt(Val(Me.txtTempo.Text))
            .IdCausale = Me.MyCmdParUtility.Value
            .ToSend = 1
        End With

        ' An empty Key marks a new record. Only then does it get a progressive number and get
        ' added to the collection, so saving an existing record again does not add a duplicate.
        ' The site's SkipOnSave is also cleared here so the site is written too.
        If CurAttivita.Key = "" Then
            'aggiorno contatore progressivo
            CurAttivita.Progressivo = MyLocalSettings.getNextProgessivo
            'aggiungo l'oggetto alla collection che verrà scritta sui file
            MyJobLocali(KeyLocale).SkipOnSave = False
            MyJobAttivita.Add(CurAttivita)
        End If

        'Salvo i dati di lavoro
        GenFileManager.SaveFileWork("Salvataggio Attivita")

        ' This always returns True, so the Save button always closes the form.
        Return True

    End Function

#End Region

    Private Sub fAttivita_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        'SetTemaForm
        Me.LblApparecchio.ForeColor = Tema.LabelColor
        Me.LblDataApertura.ForeColor = Tema.LabelColor
        Me.LblDescrizione.ForeColor = Tema.LabelColor
        Me.LblLocale.ForeColor = Tema.LabelColor
        Me.LblCausale.ForeColor = Tema.LabelColor
        Me.LblTempo.ForeColor = Tema.LabelColor

        Me.cmdAnnulla.BackColor = Tema.ButtonColor
        Me.cmdAnnulla.BorderColor = Tema.ButtonColor
    End Sub

#Region "Gestione Resize form"

    Private Sub fAttivita_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

        Try
            'imposto la larghezza e l'altezza del pannello dei campi che tengo con lo scroll
            Me.BasePanel.Width = Me.ClientSize.Width - 2
            ' Leaves a strip at the bottom for the buttons. For example, a client height of 300
            ' and a button height of 30 give a panel height of 300-2-30-6 = 262, and the buttons
            ' sit 2 pixels below it.
            Me.BasePanel.Height = Me.ClientSize.Height - 2 - Me.cmdSalva.Height - 6
            'Pulsanti Salva / Annulla
            Me.cmdSalva.Top = Me.BasePanel.Bottom + 2
            Me.cmdAnnulla.Top = Me.BasePanel.Bottom + 2

            'imposto la larghezza dei campi lunghi in base alla larghezza del form
            Dim iNewWidth As Integer = Me.BasePanel.Width - 22
            ' Each long field stretches to 22 pixels short of the panel's width. For example, a
            ' panel width of 240 and a Left of 80 give 240-22-80 = 138.
            Me.cmbApparecchio.Width = iNewWidth - Me.cmbApparecchio.Left
            Me.txtDescrizione.Width = iNewWidth - Me.txtDescrizione.Left
            Me.CmbCausale.Width = iNewWidth - Me.CmbCausale.Left
            Me.txtLocale.Width = iNewWidth - Me.txtLocale.Left

        Catch ex As Exception

        End Try

    End Sub
#End Region

#Region "Input Tastiera"

    Private Sub cmdSalva_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSalva.Click
        If CAMPI_Save() Then Me.Close()
    End Sub

    Private Sub cmdAnnulla_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAnnulla.Click
        Me.Close()
    End Sub

    Private Sub txtDescrizione_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDescrizione.GotFocus
        ' The input panel is on only while a free-text field has focus. The matching LostFocus
        ' handlers turn it off again.
        Me.MyInput.Enabled = True
    End Sub

    Private Sub txtDescrizione_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDescrizione.LostFocus
        Me.MyInput.Enabled = False
    End Sub

    Private Sub txtTempo_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTempo.GotFocus
        Me.MyInput.Enabled = True
    End Sub

    Private Sub txtTempo_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTempo.LostFocus
        Me.MyInput.Enabled = False
    End Sub

#End Region

End Class
