<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fdtlGuasto
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fdtlGuasto))
        Me.BasePanel = New Renvaren.Controls.CommonControls.TouchPanel
        Me.cmbTipoIntervento = New Renvaren.Controls.AdvancedComboBox.AdvancedComboBox
        Me.LblTipoIntervento = New Renvaren.Controls.CommonControls.TransparentLabel
        Me.cmbTecnico = New Renvaren.Controls.AdvancedComboBox.AdvancedComboBox
        Me.lblTecnico = New Renvaren.Controls.CommonControls.TransparentLabel
        Me.LblTastiera = New System.Windows.Forms.Label
        Me.CmbSegnalato = New Renvaren.Controls.AdvancedComboBox.AdvancedComboBox
        Me.LblLocale = New Renvaren.Controls.CommonControls.TransparentLabel
        Me.txtLocale = New Renvaren.Controls.CommonControls.TouchTextBox
        Me.LblSegnalatoDa = New Renvaren.Controls.CommonControls.TransparentLabel
        Me.txtRif = New Renvaren.Controls.CommonControls.TouchTextBox
        Me.LblRif = New Renvaren.Controls.CommonControls.TransparentLabel
        Me.CmbUrgenza = New Renvaren.Controls.AdvancedComboBox.TouchComboBox
        Me.lblUrgenza = New Renvaren.Controls.CommonControls.TransparentLabel
        Me.OptStatoMB = New Renvaren.Controls.CommonControls.TouchRadioButton
        Me.OptStatoMF = New Renvaren.Controls.CommonControls.TouchRadioButton
        Me.OptStatoGuastoC = New Renvaren.Controls.CommonControls.TouchRadioButton
        Me.txtNoteIntervento = New Renvaren.Controls.CommonControls.TouchTextBox
        Me.LblNoteIntervento = New Renvaren.Controls.CommonControls.TransparentLabel
        Me.txtDescrizione = New Renvaren.Controls.CommonControls.TouchTextBox
        Me.LblDescrizione = New Renvaren.Controls.CommonControls.TransparentLabel
        Me.LblApparecchio = New Renvaren.Controls.CommonControls.TransparentLabel
        Me.LblDataApertura = New Renvaren.Controls.CommonControls.TransparentLabel
        Me.LblStatoGuasto = New Renvaren.Controls.CommonControls.TransparentLabel
        Me.LblStatoMacchina = New Renvaren.Controls.CommonControls.TransparentLabel
        Me.txtDataApertura = New Renvaren.Controls.CommonControls.TouchTextBox
        Me.OptStatoGuastoA = New Renvaren.Controls.CommonControls.TouchRadioButton
        Me.cmbApparecchio = New Renvaren.Controls.AdvancedComboBox.AdvancedComboBox
        Me.ImgApparecchi = New System.Windows.Forms.ImageList
        Me.cmdSalva = New Renvaren.Controls.OutlookControls.ImageButton
        Me.cmdAnnulla = New Renvaren.Controls.OutlookControls.ImageButton
        Me.MyInput = New Microsoft.WindowsCE.Forms.InputPanel
        Me.cmdStorico = New Renvaren.Controls.OutlookControls.ImageButton
        Me.BasePanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'BasePanel
        '
        Me.BasePanel.Controls.Add(Me.cmbTipoIntervento)
        Me.BasePanel.Controls.Add(Me.LblTipoIntervento)
        Me.BasePanel.Controls.Add(Me.cmbTecnico)
        Me.BasePanel.Controls.Add(Me.lblTecnico)
        Me.BasePanel.Controls.Add(Me.LblTastiera)
        Me.BasePanel.Controls.Add(Me.CmbSegnalato)
        Me.BasePanel.Controls.Add(Me.LblLocale)
        Me.BasePanel.Controls.Add(Me.txtLocale)
        Me.BasePanel.Controls.Add(Me.LblSegnalatoDa)
        Me.BasePanel.Controls.Add(Me.txtRif)
        Me.BasePanel.Controls.Add(Me.LblRif)
        Me.BasePanel.Controls.Add(Me.CmbUrgenza)
        Me.BasePanel.Controls.Add(Me.lblUrgenza)
        Me.BasePanel.Controls.Add(Me.OptStatoMB)
        Me.BasePanel.Controls.Add(Me.OptStatoMF)
        Me.BasePanel.Controls.Add(Me.OptStatoGuastoC)
        Me.BasePanel.Controls.Add(Me.txtNoteIntervento)
        Me.BasePanel.Controls.Add(Me.LblNoteIntervento)
        Me.BasePanel.Controls.Add(Me.txtDescrizione)
        Me.BasePanel.Controls.Add(Me.LblDescrizione)
        Me.BasePanel.Controls.Add(Me.LblApparecchio)
        Me.BasePanel.Controls.Add(Me.LblDataApertura)
        Me.BasePanel.Controls.Add(Me.LblStatoGuasto)
        Me.BasePanel.Controls.Add(Me.LblStatoMacchina)
        Me.BasePanel.Controls.Add(Me.txtDataApertura)
        Me.BasePanel.Controls.Add(Me.OptStatoGuastoA)
        Me.BasePanel.Controls.Add(Me.cmbApparecchio)
        Me.BasePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BasePanel.HScrollBarProperties.Enabled = False
        Me.BasePanel.HScrollBarProperties.Show = False
        Me.BasePanel.Location = New System.Drawing.Point(0, 0)
        Me.BasePanel.Name = "BasePanel"
        Me.BasePanel.Size = New System.Drawing.Size(240, 267)
        Me.BasePanel.TouchScrollBounceMode = Renvaren.Controls.CommonControls.TouchScrollBounceMode.Both
        Me.BasePanel.TouchScrollMode = Renvaren.Controls.CommonControls.TouchScrollMode.Vertical
        '
        'cmbTipoIntervento
        '
        Me.cmbTipoIntervento.BorderCornerSize = 2
        Me.cmbTipoIntervento.BorderShadow = True
        Me.cmbTipoIntervento.BorderStyle = Renvaren.Controls.RenvarenBorderStyle.RoundedFlat
        Me.cmbTipoIntervento.CancelButtonFont = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.cmbTipoIntervento.Location = New System.Drawing.Point(6, 456)
        Me.cmbTipoIntervento.Name = "cmbTipoIntervento"
        Me.cmbTipoIntervento.Size = New System.Drawing.Size(208, 30)
        Me.cmbTipoIntervento.TabIndex = 25
        '
        'LblTipoIntervento
        '
        Me.LblTipoIntervento.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.LblTipoIntervento.ForeColor = System.Drawing.Color.OrangeRed
        Me.LblTipoIntervento.Location = New System.Drawing.Point(11, 440)
        Me.LblTipoIntervento.Name = "LblTipoIntervento"
        Me.LblTipoIntervento.Size = New System.Drawing.Size(73, 13)
        Me.LblTipoIntervento.Text = "Tipo Intervento"
        '
        'cmbTecnico
        '
        Me.cmbTecnico.BorderCornerSize = 2
        Me.cmbTecnico.BorderShadow = True
        Me.cmbTecnico.BorderStyle = Renvaren.Controls.RenvarenBorderStyle.RoundedFlat
        Me.cmbTecnico.CancelButtonFont = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.cmbTecnico.Location = New System.Drawing.Point(6, 559)
        Me.cmbTecnico.Name = "cmbTecnico"
        Me.cmbTecnico.Size = New System.Drawing.Size(208, 30)
        Me.cmbTecnico.TabIndex = 23
        '
        'lblTecnico
        '
        Me.lblTecnico.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.lblTecnico.ForeColor = System.Drawing.Color.OrangeRed
        Me.lblTecnico.Location = New System.Drawing.Point(11, 543)
        Me.lblTecnico.Name = "lblTecnico"
        Me.lblTecnico.Size = New System.Drawing.Size(36, 13)
        Me.lblTecnico.Text = "Tecnico"
        '
        'LblTastiera
        '
        Me.LblTastiera.Location = New System.Drawing.Point(66, 565)
        Me.LblTastiera.Name = "LblTastiera"
        Me.LblTastiera.Size = New System.Drawing.Size(100, 20)
        '
        'CmbSegnalato
        '
        Me.CmbSegnalato.BorderCornerSize = 2
        Me.CmbSegnalato.BorderShadow = True
        Me.CmbSegnalato.BorderStyle = Renvaren.Controls.RenvarenBorderStyle.RoundedFlat
        Me.CmbSegnalato.CancelButtonFont = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.CmbSegnalato.Location = New System.Drawing.Point(6, 323)
        Me.CmbSegnalato.Name = "CmbSegnalato"
        Me.CmbSegnalato.Size = New System.Drawing.Size(208, 30)
        Me.CmbSegnalato.TabIndex = 11
        '
        'LblLocale
        '
        Me.LblLocale.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.LblLocale.ForeColor = System.Drawing.Color.OrangeRed
        Me.LblLocale.Location = New System.Drawing.Point(11, 124)
        Me.LblLocale.Name = "LblLocale"
        Me.LblLocale.Size = New System.Drawing.Size(30, 13)
        Me.LblLocale.Text = "Locale"
        '
        'txtLocale
        '
        Me.txtLocale.BackColor = System.Drawing.Color.WhiteSmoke
        Me.txtLocale.BorderCornerSize = 2
        Me.txtLocale.BorderStyle = Renvaren.Controls.RenvarenBorderStyle.RoundedFlat
        Me.txtLocale.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.txtLocale.Location = New System.Drawing.Point(6, 140)
        Me.txtLocale.Name = "txtLocale"
        Me.txtLocale.ReadOnly = True
        Me.txtLocale.RealSelectionLength = 0
        Me.txtLocale.RealSelectionStart = 0
        Me.txtLocale.Size = New System.Drawing.Size(216, 30)
        Me.txtLocale.TabIndex = 6
        '
        'LblSegnalatoDa
        '
        Me.LblSegnalatoDa.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.LblSegnalatoDa.ForeColor = System.Drawing.Color.OrangeRed
        Me.LblSegnalatoDa.Location = New System.Drawing.Point(11, 307)
        Me.LblSegnalatoDa.Name = "LblSegnalatoDa"
        Me.LblSegnalatoDa.Size = New System.Drawing.Size(78, 13)
        Me.LblSegnalatoDa.Text = "Tipologia guasto"
        '
        'txtRif
        '
        Me.txtRif.BorderCornerSize = 2
        Me.txtRif.BorderStyle = Renvaren.Controls.RenvarenBorderStyle.RoundedFlat
        Me.txtRif.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.txtRif.Location = New System.Drawing.Point(147, 20)
        Me.txtRif.Name = "txtRif"
        Me.txtRif.RealSelectionLength = 0
        Me.txtRif.RealSelectionStart = 0
        Me.txtRif.Size = New System.Drawing.Size(72, 30)
        Me.txtRif.TabIndex = 1
        '
        'LblRif
        '
        Me.LblRif.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.LblRif.ForeColor = System.Drawing.Color.OrangeRed
        Me.LblRif.Location = New System.Drawing.Point(153, 4)
        Me.LblRif.Name = "LblRif"
        Me.LblRif.Size = New System.Drawing.Size(13, 13)
        Me.LblRif.Text = "Rif"
        '
        'CmbUrgenza
        '
        Me.CmbUrgenza.BorderCornerSize = 2
        Me.CmbUrgenza.DefaultFont = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.CmbUrgenza.Location = New System.Drawing.Point(6, 508)
        Me.CmbUrgenza.Name = "CmbUrgenza"
        Me.CmbUrgenza.Size = New System.Drawing.Size(208, 30)
        Me.CmbUrgenza.TabIndex = 10
        '
        'lblUrgenza
        '
        Me.lblUrgenza.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.lblUrgenza.ForeColor = System.Drawing.Color.OrangeRed
        Me.lblUrgenza.Location = New System.Drawing.Point(11, 492)
        Me.lblUrgenza.Name = "lblUrgenza"
        Me.lblUrgenza.Size = New System.Drawing.Size(39, 13)
        Me.lblUrgenza.Text = "Urgenza"
        '
        'OptStatoMB
        '
        Me.OptStatoMB.BorderColor = System.Drawing.SystemColors.WindowFrame
        Me.OptStatoMB.BorderCornerSize = 10
        Me.OptStatoMB.BorderSize = 1
        Me.OptStatoMB.CheckBoxPadding = 0
        Me.OptStatoMB.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.OptStatoMB.Group = "StatoMacchina"
        Me.OptStatoMB.Location = New System.Drawing.Point(102, 95)
        Me.OptStatoMB.Name = "OptStatoMB"
        Me.OptStatoMB.Size = New System.Drawing.Size(89, 25)
        Me.OptStatoMB.TabIndex = 5
        Me.OptStatoMB.Text = "Bloccata"
        '
        'OptStatoMF
        '
        Me.OptStatoMF.BorderColor = System.Drawing.SystemColors.WindowFrame
        Me.OptStatoMF.BorderCornerSize = 10
        Me.OptStatoMF.BorderSize = 1
        Me.OptStatoMF.CheckBoxPadding = 0
        Me.OptStatoMF.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.OptStatoMF.Group = "StatoMacchina"
        Me.OptStatoMF.Location = New System.Drawing.Point(102, 72)
        Me.OptStatoMF.Name = "OptStatoMF"
        Me.OptStatoMF.Size = New System.Drawing.Size(117, 25)
        Me.OptStatoMF.TabIndex = 4
        Me.OptStatoMF.Text = "Funzionante"
        '
        'OptStatoGuastoC
        '
        Me.OptStatoGuastoC.BorderColor = System.Drawing.SystemColors.WindowFrame
        Me.OptStatoGuastoC.BorderCornerSize = 10
        Me.OptStatoGuastoC.BorderSize = 1
        Me.OptStatoGuastoC.CheckBoxPadding = 0
        Me.OptStatoGuastoC.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.OptStatoGuastoC.Group = "StatoGuasto"
        Me.OptStatoGuastoC.Location = New System.Drawing.Point(14, 97)
        Me.OptStatoGuastoC.Name = "OptStatoGuastoC"
        Me.OptStatoGuastoC.Size = New System.Drawing.Size(76, 23)
        Me.OptStatoGuastoC.TabIndex = 3
        Me.OptStatoGuastoC.Text = "Chiuso"
        '
        'txtNoteIntervento
        '
        Me.txtNoteIntervento.BorderCornerSize = 2
        Me.txtNoteIntervento.BorderStyle = Renvaren.Controls.RenvarenBorderStyle.RoundedFlat
        Me.txtNoteIntervento.DefaultTextFont = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.txtNoteIntervento.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.txtNoteIntervento.Location = New System.Drawing.Point(6, 375)
        Me.txtNoteIntervento.Multiline = True
        Me.txtNoteIntervento.Name = "txtNoteIntervento"
        Me.txtNoteIntervento.RealSelectionLength = 0
        Me.txtNoteIntervento.RealSelectionStart = 0
        Me.txtNoteIntervento.Size = New System.Drawing.Size(216, 60)
        Me.txtNoteIntervento.TabIndex = 9
        '
        'LblNoteIntervento
        '
        Me.LblNoteIntervento.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.LblNoteIntervento.ForeColor = System.Drawing.Color.OrangeRed
        Me.LblNoteIntervento.Location = New System.Drawing.Point(11, 359)
        Me.LblNoteIntervento.Name = "LblNoteIntervento"
        Me.LblNoteIntervento.Size = New System.Drawing.Size(74, 13)
        Me.LblNoteIntervento.Text = "Note intervento"
        '
        'txtDescrizione
        '
        Me.txtDescrizione.BorderCornerSize = 2
        Me.txtDescrizione.BorderStyle = Renvaren.Controls.RenvarenBorderStyle.RoundedFlat
        Me.txtDescrizione.DefaultTextFont = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.txtDescrizione.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.txtDescrizione.Location = New System.Drawing.Point(6, 244)
        Me.txtDescrizione.Multiline = True
        Me.txtDescrizione.Name = "txtDescrizione"
        Me.txtDescrizione.RealSelectionLength = 0
        Me.txtDescrizione.RealSelectionStart = 0
        Me.txtDescrizione.Size = New System.Drawing.Size(215, 60)
        Me.txtDescrizione.TabIndex = 8
        '
        'LblDescrizione
        '
        Me.LblDescrizione.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.LblDescrizione.ForeColor = System.Drawing.Color.OrangeRed
        Me.LblDescrizione.Location = New System.Drawing.Point(11, 228)
        Me.LblDescrizione.Name = "LblDescrizione"
        Me.LblDescrizione.Size = New System.Drawing.Size(54, 13)
        Me.LblDescrizione.Text = "Descrizione"
        '
        'LblApparecchio
        '
        Me.LblApparecchio.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.LblApparecchio.ForeColor = System.Drawing.Color.OrangeRed
        Me.LblApparecchio.Location = New System.Drawing.Point(11, 176)
        Me.LblApparecchio.Name = "LblApparecchio"
        Me.LblApparecchio.Size = New System.Drawing.Size(58, 13)
        Me.LblApparecchio.Text = "Apparecchio"
        '
        'LblDataApertura
        '
        Me.LblDataApertura.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.LblDataApertura.ForeColor = System.Drawing.Color.OrangeRed
        Me.LblDataApertura.Location = New System.Drawing.Point(11, 4)
        Me.LblDataApertura.Name = "LblDataApertura"
        Me.LblDataApertura.Size = New System.Drawing.Size(93, 13)
        Me.LblDataApertura.Text = "Data e ora apertura"
        '
        'LblStatoGuasto
        '
        Me.LblStatoGuasto.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.LblStatoGuasto.ForeColor = System.Drawing.Color.OrangeRed
        Me.LblStatoGuasto.Location = New System.Drawing.Point(11, 56)
        Me.LblStatoGuasto.Name = "LblStatoGuasto"
        Me.LblStatoGuasto.Size = New System.Drawing.Size(60, 13)
        Me.LblStatoGuasto.Text = "Stato guasto"
        '
        'LblStatoMacchina
        '
        Me.LblStatoMacchina.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.LblStatoMacchina.ForeColor = System.Drawing.Color.OrangeRed
        Me.LblStatoMacchina.Location = New System.Drawing.Point(108, 56)
        Me.LblStatoMacchina.Name = "LblStatoMacchina"
        Me.LblStatoMacchina.Size = New System.Drawing.Size(73, 13)
        Me.LblStatoMacchina.Text = "Stato macchina"
        '
        'txtDataApertura
        '
        Me.txtDataApertura.BackColor = System.Drawing.Color.Transparent
        Me.txtDataApertura.BorderCornerSize = 2
        Me.txtDataApertura.BorderStyle = Renvaren.Controls.RenvarenBorderStyle.RoundedFlat
        Me.txtDataApertura.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.txtDataApertura.Location = New System.Drawing.Point(6, 20)
        Me.txtDataApertura.Name = "txtDataApertura"
        Me.txtDataApertura.ReadOnly = True
        Me.txtDataApertura.RealSelectionLength = 0
        Me.txtDataApertura.RealSelectionStart = 0
        Me.txtDataApertura.Size = New System.Drawing.Size(134, 30)
        Me.txtDataApertura.TabIndex = 0
        '
        'OptStatoGuastoA
        '
        Me.OptStatoGuastoA.BorderColor = System.Drawing.SystemColors.WindowFrame
        Me.OptStatoGuastoA.BorderCornerSize = 10
        Me.OptStatoGuastoA.BorderSize = 1
        Me.OptStatoGuastoA.CheckBoxPadding = 0
        Me.OptStatoGuastoA.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.OptStatoGuastoA.Group = "StatoGuasto"
        Me.OptStatoGuastoA.Location = New System.Drawing.Point(14, 72)
        Me.OptStatoGuastoA.Name = "OptStatoGuastoA"
        Me.OptStatoGuastoA.Size = New System.Drawing.Size(75, 23)
        Me.OptStatoGuastoA.TabIndex = 2
        Me.OptStatoGuastoA.Text = "Aperto"
        '
        'cmbApparecchio
        '
        Me.cmbApparecchio.BorderCornerSize = 2
        Me.cmbApparecchio.BorderShadow = True
        Me.cmbApparecchio.BorderStyle = Renvaren.Controls.RenvarenBorderStyle.RoundedFlat
        Me.cmbApparecchio.CancelButtonFont = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.cmbApparecchio.Location = New System.Drawing.Point(6, 192)
        Me.cmbApparecchio.Name = "cmbApparecchio"
        Me.cmbApparecchio.Size = New System.Drawing.Size(208, 30)
        Me.cmbApparecchio.TabIndex = 7
        '
        'ImgApparecchi
        '
        Me.ImgApparecchi.ImageSize = New System.Drawing.Size(20, 20)
        Me.ImgApparecchi.Images.Clear()
        Me.ImgApparecchi.Images.Add(CType(resources.GetObject("resource"), System.Drawing.Image))
        Me.ImgApparecchi.Images.Add(CType(resources.GetObject("resource1"), System.Drawing.Image))
        Me.ImgApparecchi.Images.Add(CType(resources.GetObject("resource2"), System.Drawing.Image))
        Me.ImgApparecchi.Images.Add(CType(resources.GetObject("resource3"), System.Drawing.Image))
        Me.ImgApparecchi.Images.Add(CType(resources.GetObject("resource4"), System.Drawing.Image))
        Me.ImgApparecchi.Images.Add(CType(resources.GetObject("resource5"), System.Drawing.Image))
        Me.ImgApparecchi.Images.Add(CType(resources.GetObject("resource6"), System.Drawing.Image))
        Me.ImgApparecchi.Images.Add(CType(resources.GetObject("resource7"), System.Drawing.Image))
        '
        'cmdSalva
        '
        Me.cmdSalva.BackColor = System.Drawing.Color.SeaGreen
        Me.cmdSalva.BorderColor = System.Drawing.Color.DarkGreen
        Me.cmdSalva.ButtonStyle = Renvaren.Controls.OutlookControls.ImageButton.ButtonType.ToggleButton
        Me.cmdSalva.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.cmdSalva.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.cmdSalva.Location = New System.Drawing.Point(162, 273)
        Me.cmdSalva.Name = "cmdSalva"
        Me.cmdSalva.Size = New System.Drawing.Size(74, 38)
        Me.cmdSalva.TabIndex = 13
        Me.cmdSalva.Text = "Salva"
        '
        'cmdAnnulla
        '
        Me.cmdAnnulla.BackColor = System.Drawing.Color.OrangeRed
        Me.cmdAnnulla.ButtonStyle = Renvaren.Controls.OutlookControls.ImageButton.ButtonType.ToggleButton
        Me.cmdAnnulla.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.cmdAnnulla.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.cmdAnnulla.Location = New System.Drawing.Point(84, 273)
        Me.cmdAnnulla.Name = "cmdAnnulla"
        Me.cmdAnnulla.Size = New System.Drawing.Size(78, 38)
        Me.cmdAnnulla.TabIndex = 12
        Me.cmdAnnulla.Text = "Annulla"
        '
        'cmdStorico
        '
        Me.cmdStorico.BackColor = System.Drawing.Color.RoyalBlue
        Me.cmdStorico.ButtonStyle = Renvaren.Controls.OutlookControls.ImageButton.ButtonType.ToggleButton
        Me.cmdStorico.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.cmdStorico.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.cmdStorico.Location = New System.Drawing.Point(5, 273)
        Me.cmdStorico.Name = "cmdStorico"
        Me.cmdStorico.Size = New System.Drawing.Size(78, 38)
        Me.cmdStorico.TabIndex = 15
        Me.cmdStorico.Text = "Storico"
        '
        'fdtlGuasto
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(240, 320)
        Me.ControlBox = False
        Me.Controls.Add(Me.cmdStorico)
        Me.Controls.Add(Me.cmdSalva)
        Me.Controls.Add(Me.cmdAnnulla)
        Me.Controls.Add(Me.BasePanel)
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Name = "fdtlGuasto"
        Me.Text = "Scheda Guasto"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.BasePanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BasePanel As Renvaren.Controls.CommonControls.TouchPanel
    Friend WithEvents txtDataApertura As Renvaren.Controls.CommonControls.TouchTextBox
    Friend WithEvents LblDataApertura As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents LblStatoGuasto As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents LblStatoMacchina As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents LblApparecchio As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents txtNoteIntervento As Renvaren.Controls.CommonControls.TouchTextBox
    Friend WithEvents LblNoteIntervento As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents txtDescrizione As Renvaren.Controls.CommonControls.TouchTextBox
    Friend WithEvents LblDescrizione As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents OptStatoGuastoC As Renvaren.Controls.CommonControls.TouchRadioButton
    Friend WithEvents OptStatoGuastoA As Renvaren.Controls.CommonControls.TouchRadioButton
    Friend WithEvents OptStatoMF As Renvaren.Controls.CommonControls.TouchRadioButton
    Friend WithEvents OptStatoMB As Renvaren.Controls.CommonControls.TouchRadioButton
    Friend WithEvents lblUrgenza As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents CmbUrgenza As Renvaren.Controls.AdvancedComboBox.TouchComboBox
    Friend WithEvents txtRif As Renvaren.Controls.CommonControls.TouchTextBox
    Friend WithEvents LblRif As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents LblSegnalatoDa As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents LblLocale As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents txtLocale As Renvaren.Controls.CommonControls.TouchTextBox
    Friend WithEvents cmbApparecchio As Renvaren.Controls.AdvancedComboBox.AdvancedComboBox
    Friend WithEvents ImgApparecchi As System.Windows.Forms.ImageList
    Friend WithEvents CmbSegnalato As Renvaren.Controls.AdvancedComboBox.AdvancedComboBox
    Friend WithEvents cmdSalva As Renvaren.Controls.OutlookControls.ImageButton
    Friend WithEvents cmdAnnulla As Renvaren.Controls.OutlookControls.ImageButton
    Friend WithEvents LblTastiera As System.Windows.Forms.Label
    Friend WithEvents MyInput As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents cmdStorico As Renvaren.Controls.OutlookControls.ImageButton
    Friend WithEvents cmbTecnico As Renvaren.Controls.AdvancedComboBox.AdvancedComboBox
    Friend WithEvents lblTecnico As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents cmbTipoIntervento As Renvaren.Controls.AdvancedComboBox.AdvancedComboBox
    Friend WithEvents LblTipoIntervento As Renvaren.Controls.CommonControls.TransparentLabel
End Class
