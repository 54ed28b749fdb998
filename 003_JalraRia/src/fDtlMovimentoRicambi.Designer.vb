<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fDtlMovimentoRicambi
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco di componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub


    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'ATTENZIONE: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txtProvenienza = New Renvaren.Controls.CommonControls.TouchTextBox
        Me.BasePanel = New Renvaren.Controls.CommonControls.TouchPanel
        Me.TxtQta = New Renvaren.Controls.CommonControls.TouchTextBox
        Me.LblRif = New Renvaren.Controls.CommonControls.TransparentLabel
        Me.OptScarico = New Renvaren.Controls.CommonControls.TouchRadioButton
        Me.LblStatoGuasto = New Renvaren.Controls.CommonControls.TransparentLabel
        Me.OptCarico = New Renvaren.Controls.CommonControls.TouchRadioButton
        Me.txtRicambio = New Renvaren.Controls.CommonControls.TouchTextBox
        Me.TransparentLabel1 = New Renvaren.Controls.CommonControls.TransparentLabel
        Me.txtDestinazione = New Renvaren.Controls.CommonControls.TouchTextBox
        Me.LblRiferimento = New Renvaren.Controls.CommonControls.TransparentLabel
        Me.txtData = New Renvaren.Controls.CommonControls.TouchTextBox
        Me.LblTipo = New Renvaren.Controls.CommonControls.TransparentLabel
        Me.LblDataApertura = New Renvaren.Controls.CommonControls.TransparentLabel
        Me.cmdSalva = New Renvaren.Controls.OutlookControls.ImageButton
        Me.cmdAnnulla = New Renvaren.Controls.OutlookControls.ImageButton
        Me.cmdAggiungi = New Renvaren.Controls.OutlookControls.ImageButton
        Me.CmdSottrai = New Renvaren.Controls.OutlookControls.ImageButton
        Me.LblLocale = New Renvaren.Controls.CommonControls.TransparentLabel
        Me.cmbLocale = New Renvaren.Controls.AdvancedComboBox.AdvancedComboBox
        Me.btnUsaP = New Renvaren.Controls.OutlookControls.ImageButton
        Me.btnUsaD = New Renvaren.Controls.OutlookControls.ImageButton
        Me.BasePanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtProvenienza
        '
        Me.txtProvenienza.BorderCornerSize = 2
        Me.txtProvenienza.BorderStyle = Renvaren.Controls.RenvarenBorderStyle.RoundEdges16
        Me.txtProvenienza.DefaultTextFont = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.txtProvenienza.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.txtProvenienza.Location = New System.Drawing.Point(83, 43)
        Me.txtProvenienza.Multiline = True
        Me.txtProvenienza.Name = "txtProvenienza"
        Me.txtProvenienza.RealSelectionLength = 0
        Me.txtProvenienza.RealSelectionStart = 0
        Me.txtProvenienza.Size = New System.Drawing.Size(103, 28)
        Me.txtProvenienza.TabIndex = 1
        '
        'BasePanel
        '
        Me.BasePanel.Controls.Add(Me.btnUsaD)
        Me.BasePanel.Controls.Add(Me.btnUsaP)
        Me.BasePanel.Controls.Add(Me.TxtQta)
        Me.BasePanel.Controls.Add(Me.LblRif)
        Me.BasePanel.Controls.Add(Me.OptScarico)
        Me.BasePanel.Controls.Add(Me.LblStatoGuasto)
        Me.BasePanel.Controls.Add(Me.OptCarico)
        Me.BasePanel.Controls.Add(Me.txtRicambio)
        Me.BasePanel.Controls.Add(Me.TransparentLabel1)
        Me.BasePanel.Controls.Add(Me.txtProvenienza)
        Me.BasePanel.Controls.Add(Me.txtDestinazione)
        Me.BasePanel.Controls.Add(Me.LblRiferimento)
        Me.BasePanel.Controls.Add(Me.txtData)
        Me.BasePanel.Controls.Add(Me.LblTipo)
        Me.BasePanel.Controls.Add(Me.LblDataApertura)
        Me.BasePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BasePanel.HScrollBarProperties.Enabled = False
        Me.BasePanel.HScrollBarProperties.Show = False
        Me.BasePanel.Location = New System.Drawing.Point(0, 0)
        Me.BasePanel.Name = "BasePanel"
        Me.BasePanel.Size = New System.Drawing.Size(240, 227)
        Me.BasePanel.TouchScrollBounceMode = Renvaren.Controls.CommonControls.TouchScrollBounceMode.BounceUpDown
        Me.BasePanel.TouchScrollMode = Renvaren.Controls.CommonControls.TouchScrollMode.Auto
        '
        'TxtQta
        '
        Me.TxtQta.BorderCornerSize = 2
        Me.TxtQta.BorderStyle = Renvaren.Controls.RenvarenBorderStyle.RoundEdges16
        Me.TxtQta.CharacterCasing = Renvaren.Controls.CommonControls.TouchTextBoxCharacterCasing.Upper
        Me.TxtQta.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.TxtQta.Location = New System.Drawing.Point(156, 168)
        Me.TxtQta.Name = "TxtQta"
        Me.TxtQta.RealSelectionLength = 0
        Me.TxtQta.RealSelectionStart = 0
        Me.TxtQta.Size = New System.Drawing.Size(72, 31)
        Me.TxtQta.TabIndex = 4
        '
        'LblRif
        '
        Me.LblRif.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.LblRif.ForeColor = System.Drawing.Color.OrangeRed
        Me.LblRif.Location = New System.Drawing.Point(158, 152)
        Me.LblRif.Name = "LblRif"
        Me.LblRif.Size = New System.Drawing.Size(41, 13)
        Me.LblRif.Text = "Quantità"
        '
        'OptScarico
        '
        Me.OptScarico.BorderColor = System.Drawing.SystemColors.WindowFrame
        Me.OptScarico.BorderCornerSize = 10
        Me.OptScarico.BorderSize = 1
        Me.OptScarico.CheckBoxPadding = 0
        Me.OptScarico.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.OptScarico.Group = "Tipo"
        Me.OptScarico.Location = New System.Drawing.Point(12, 196)
        Me.OptScarico.Name = "OptScarico"
        Me.OptScarico.Size = New System.Drawing.Size(84, 23)
        Me.OptScarico.TabIndex = 6
        Me.OptScarico.Text = "Scarico"
        '
        'LblStatoGuasto
        '
        Me.LblStatoGuasto.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.LblStatoGuasto.ForeColor = System.Drawing.Color.OrangeRed
        Me.LblStatoGuasto.Location = New System.Drawing.Point(9, 154)
        Me.LblStatoGuasto.Name = "LblStatoGuasto"
        Me.LblStatoGuasto.Size = New System.Drawing.Size(76, 13)
        Me.LblStatoGuasto.Text = "Tipo Movimento"
        '
        'OptCarico
        '
        Me.OptCarico.BorderColor = System.Drawing.SystemColors.WindowFrame
        Me.OptCarico.BorderCornerSize = 10
        Me.OptCarico.BorderSize = 1
        Me.OptCarico.CheckBoxPadding = 0
        Me.OptCarico.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.OptCarico.Group = "Tipo"
        Me.OptCarico.Location = New System.Drawing.Point(12, 171)
        Me.OptCarico.Name = "OptCarico"
        Me.OptCarico.Size = New System.Drawing.Size(75, 23)
        Me.OptCarico.TabIndex = 5
        Me.OptCarico.Text = "Carico"
        '
        'txtRicambio
        '
        Me.txtRicambio.BorderCornerSize = 2
        Me.txtRicambio.BorderStyle = Renvaren.Controls.RenvarenBorderStyle.RoundEdges16
        Me.txtRicambio.DefaultTextFont = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.txtRicambio.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.txtRicambio.Location = New System.Drawing.Point(83, 111)
        Me.txtRicambio.Name = "txtRicambio"
        Me.txtRicambio.RealSelectionLength = 0
        Me.txtRicambio.RealSelectionStart = 0
        Me.txtRicambio.Size = New System.Drawing.Size(148, 28)
        Me.txtRicambio.TabIndex = 3
        '
        'TransparentLabel1
        '
        Me.TransparentLabel1.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.TransparentLabel1.ForeColor = System.Drawing.Color.OrangeRed
        Me.TransparentLabel1.Location = New System.Drawing.Point(9, 119)
        Me.TransparentLabel1.Name = "TransparentLabel1"
        Me.TransparentLabel1.Size = New System.Drawing.Size(43, 13)
        Me.TransparentLabel1.Text = "Ricambio"
        '
        'txtDestinazione
        '
        Me.txtDestinazione.BorderCornerSize = 2
        Me.txtDestinazione.BorderStyle = Renvaren.Controls.RenvarenBorderStyle.RoundEdges16
        Me.txtDestinazione.DefaultTextFont = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.txtDestinazione.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.txtDestinazione.Location = New System.Drawing.Point(83, 77)
        Me.txtDestinazione.Name = "txtDestinazione"
        Me.txtDestinazione.RealSelectionLength = 0
        Me.txtDestinazione.RealSelectionStart = 0
        Me.txtDestinazione.Size = New System.Drawing.Size(103, 28)
        Me.txtDestinazione.TabIndex = 2
        '
        'LblRiferimento
        '
        Me.LblRiferimento.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.LblRiferimento.ForeColor = System.Drawing.Color.OrangeRed
        Me.LblRiferimento.Location = New System.Drawing.Point(9, 84)
        Me.LblRiferimento.Name = "LblRiferimento"
        Me.LblRiferimento.Size = New System.Drawing.Size(60, 13)
        Me.LblRiferimento.Text = "Destinazione"
        '
        'txtData
        '
        Me.txtData.BorderCornerSize = 2
        Me.txtData.BorderStyle = Renvaren.Controls.RenvarenBorderStyle.RoundEdges16
        Me.txtData.DefaultTextFont = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.txtData.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.txtData.Location = New System.Drawing.Point(83, 9)
        Me.txtData.Multiline = True
        Me.txtData.Name = "txtData"
        Me.txtData.ReadOnly = True
        Me.txtData.RealSelectionLength = 0
        Me.txtData.RealSelectionStart = 0
        Me.txtData.Size = New System.Drawing.Size(148, 28)
        Me.txtData.TabIndex = 0
        '
        'LblTipo
        '
        Me.LblTipo.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.LblTipo.ForeColor = System.Drawing.Color.OrangeRed
        Me.LblTipo.Location = New System.Drawing.Point(9, 49)
        Me.LblTipo.Name = "LblTipo"
        Me.LblTipo.Size = New System.Drawing.Size(57, 13)
        Me.LblTipo.Text = "Provenienza"
        '
        'LblDataApertura
        '
        Me.LblDataApertura.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.LblDataApertura.ForeColor = System.Drawing.Color.OrangeRed
        Me.LblDataApertura.Location = New System.Drawing.Point(9, 14)
        Me.LblDataApertura.Name = "LblDataApertura"
        Me.LblDataApertura.Size = New System.Drawing.Size(22, 13)
        Me.LblDataApertura.Text = "Data"
        '
        'cmdSalva
        '
        Me.cmdSalva.BackColor = System.Drawing.Color.SeaGreen
        Me.cmdSalva.BorderColor = System.Drawing.Color.DarkGreen
        Me.cmdSalva.ButtonStyle = Renvaren.Controls.OutlookControls.ImageButton.ButtonType.Pill
        Me.cmdSalva.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.cmdSalva.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.cmdSalva.Location = New System.Drawing.Point(165, 279)
        Me.cmdSalva.Name = "cmdSalva"
        Me.cmdSalva.Size = New System.Drawing.Size(69, 38)
        Me.cmdSalva.TabIndex = 10
        Me.cmdSalva.Text = "Salva"
        '
        'cmdAnnulla
        '
        Me.cmdAnnulla.BackColor = System.Drawing.Color.OrangeRed
        Me.cmdAnnulla.ButtonStyle = Renvaren.Controls.OutlookControls.ImageButton.ButtonType.Pill
        Me.cmdAnnulla.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.cmdAnnulla.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.cmdAnnulla.Location = New System.Drawing.Point(89, 279)
        Me.cmdAnnulla.Name = "cmdAnnulla"
        Me.cmdAnnulla.Size = New System.Drawing.Size(71, 38)
        Me.cmdAnnulla.TabIndex = 8
        Me.cmdAnnulla.Text = "Annulla"
        '
        'cmdAggiungi
        '
        Me.cmdAggiungi.BackColor = System.Drawing.Color.RoyalBlue
        Me.cmdAggiungi.BorderColor = System.Drawing.Color.DarkBlue
        Me.cmdAggiungi.ButtonStyle = Renvaren.Controls.OutlookControls.ImageButton.ButtonType.Pill
        Me.cmdAggiungi.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.cmdAggiungi.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.cmdAggiungi.Location = New System.Drawing.Point(9, 279)
        Me.cmdAggiungi.Name = "cmdAggiungi"
        Me.cmdAggiungi.Size = New System.Drawing.Size(41, 38)
        Me.cmdAggiungi.TabIndex = 12
        Me.cmdAggiungi.Text = "+"
        '
        'CmdSottrai
        '
        Me.CmdSottrai.BackColor = System.Drawing.Color.RoyalBlue
        Me.CmdSottrai.BorderColor = System.Drawing.Color.DarkBlue
        Me.CmdSottrai.ButtonStyle = Renvaren.Controls.OutlookControls.ImageButton.ButtonType.Pill
        Me.CmdSottrai.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.CmdSottrai.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.CmdSottrai.Location = New System.Drawing.Point(48, 279)
        Me.CmdSottrai.Name = "CmdSottrai"
        Me.CmdSottrai.Size = New System.Drawing.Size(41, 38)
        Me.CmdSottrai.TabIndex = 13
        Me.CmdSottrai.Text = "-"
        '
        'LblLocale
        '
        Me.LblLocale.AutoSize = False
        Me.LblLocale.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.LblLocale.ForeColor = System.Drawing.Color.OrangeRed
        Me.LblLocale.Location = New System.Drawing.Point(9, 236)
        Me.LblLocale.Name = "LblLocale"
        Me.LblLocale.Size = New System.Drawing.Size(51, 30)
        Me.LblLocale.Text = "Utilizza un locale"
        '
        'cmbLocale
        '
        Me.cmbLocale.BorderCornerSize = 2
        Me.cmbLocale.BorderShadow = True
        Me.cmbLocale.BorderStyle = Renvaren.Controls.RenvarenBorderStyle.RoundEdges16
        Me.cmbLocale.CancelButtonFont = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.cmbLocale.Location = New System.Drawing.Point(66, 236)
        Me.cmbLocale.Name = "cmbLocale"
        Me.cmbLocale.Size = New System.Drawing.Size(167, 30)
        Me.cmbLocale.TabIndex = 16
        '
        'btnUsaP
        '
        Me.btnUsaP.BackColor = System.Drawing.Color.RoyalBlue
        Me.btnUsaP.BorderColor = System.Drawing.Color.DarkBlue
        Me.btnUsaP.ButtonStyle = Renvaren.Controls.OutlookControls.ImageButton.ButtonType.Pill
        Me.btnUsaP.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnUsaP.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.btnUsaP.Location = New System.Drawing.Point(195, 40)
        Me.btnUsaP.Name = "btnUsaP"
        Me.btnUsaP.Size = New System.Drawing.Size(38, 34)
        Me.btnUsaP.TabIndex = 13
        Me.btnUsaP.Text = "Usa"
        '
        'btnUsaD
        '
        Me.btnUsaD.BackColor = System.Drawing.Color.RoyalBlue
        Me.btnUsaD.BorderColor = System.Drawing.Color.DarkBlue
        Me.btnUsaD.ButtonStyle = Renvaren.Controls.OutlookControls.ImageButton.ButtonType.Pill
        Me.btnUsaD.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnUsaD.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.btnUsaD.Location = New System.Drawing.Point(195, 73)
        Me.btnUsaD.Name = "btnUsaD"
        Me.btnUsaD.Size = New System.Drawing.Size(38, 34)
        Me.btnUsaD.TabIndex = 14
        Me.btnUsaD.Text = "Usa"
        '
        'fDtlMovimentoRicambi
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(240, 320)
        Me.Controls.Add(Me.LblLocale)
        Me.Controls.Add(Me.cmbLocale)
        Me.Controls.Add(Me.CmdSottrai)
        Me.Controls.Add(Me.cmdAggiungi)
        Me.Controls.Add(Me.BasePanel)
        Me.Controls.Add(Me.cmdSalva)
        Me.Controls.Add(Me.cmdAnnulla)
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Name = "fDtlMovimentoRicambi"
        Me.Text = "fDtlMovimentoRicambi"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.BasePanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents txtProvenienza As Renvaren.Controls.CommonControls.TouchTextBox
    Friend WithEvents BasePanel As Renvaren.Controls.CommonControls.TouchPanel
    Friend WithEvents txtDestinazione As Renvaren.Controls.CommonControls.TouchTextBox
    Friend WithEvents LblRiferimento As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents txtData As Renvaren.Controls.CommonControls.TouchTextBox
    Friend WithEvents LblTipo As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents LblDataApertura As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents cmdSalva As Renvaren.Controls.OutlookControls.ImageButton
    Friend WithEvents cmdAnnulla As Renvaren.Controls.OutlookControls.ImageButton
    Friend WithEvents txtRicambio As Renvaren.Controls.CommonControls.TouchTextBox
    Friend WithEvents TransparentLabel1 As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents cmdAggiungi As Renvaren.Controls.OutlookControls.ImageButton
    Friend WithEvents CmdSottrai As Renvaren.Controls.OutlookControls.ImageButton
    Friend WithEvents OptScarico As Renvaren.Controls.CommonControls.TouchRadioButton
    Friend WithEvents LblStatoGuasto As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents OptCarico As Renvaren.Controls.CommonControls.TouchRadioButton
    Friend WithEvents TxtQta As Renvaren.Controls.CommonControls.TouchTextBox
    Friend WithEvents LblRif As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents LblLocale As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents cmbLocale As Renvaren.Controls.AdvancedComboBox.AdvancedComboBox
    Friend WithEvents btnUsaP As Renvaren.Controls.OutlookControls.ImageButton
    Friend WithEvents btnUsaD As Renvaren.Controls.OutlookControls.ImageButton
End Class
