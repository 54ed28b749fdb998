<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fdtlAttivita
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fdtlAttivita))
        Me.BasePanel = New Renvaren.Controls.CommonControls.TouchPanel
        Me.lblTastiera = New System.Windows.Forms.Label
        Me.txtTempo = New Renvaren.Controls.CommonControls.TouchTextBox
        Me.LblTempo = New Renvaren.Controls.CommonControls.TransparentLabel
        Me.CmbCausale = New Renvaren.Controls.AdvancedComboBox.AdvancedComboBox
        Me.LblLocale = New Renvaren.Controls.CommonControls.TransparentLabel
        Me.txtLocale = New Renvaren.Controls.CommonControls.TouchTextBox
        Me.LblCausale = New Renvaren.Controls.CommonControls.TransparentLabel
        Me.txtDescrizione = New Renvaren.Controls.CommonControls.TouchTextBox
        Me.LblDescrizione = New Renvaren.Controls.CommonControls.TransparentLabel
        Me.LblApparecchio = New Renvaren.Controls.CommonControls.TransparentLabel
        Me.LblDataApertura = New Renvaren.Controls.CommonControls.TransparentLabel
        Me.txtDataApertura = New Renvaren.Controls.CommonControls.TouchTextBox
        Me.cmbApparecchio = New Renvaren.Controls.AdvancedComboBox.AdvancedComboBox
        Me.ImgApparecchi = New System.Windows.Forms.ImageList
        Me.cmdSalva = New Renvaren.Controls.OutlookControls.ImageButton
        Me.cmdAnnulla = New Renvaren.Controls.OutlookControls.ImageButton
        Me.MyInput = New Microsoft.WindowsCE.Forms.InputPanel
        Me.BasePanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'BasePanel
        '
        Me.BasePanel.Controls.Add(Me.lblTastiera)
        Me.BasePanel.Controls.Add(Me.txtTempo)
        Me.BasePanel.Controls.Add(Me.LblTempo)
        Me.BasePanel.Controls.Add(Me.CmbCausale)
        Me.BasePanel.Controls.Add(Me.LblLocale)
        Me.BasePanel.Controls.Add(Me.txtLocale)
        Me.BasePanel.Controls.Add(Me.LblCausale)
        Me.BasePanel.Controls.Add(Me.txtDescrizione)
        Me.BasePanel.Controls.Add(Me.LblDescrizione)
        Me.BasePanel.Controls.Add(Me.LblApparecchio)
        Me.BasePanel.Controls.Add(Me.LblDataApertura)
        Me.BasePanel.Controls.Add(Me.txtDataApertura)
        Me.BasePanel.Controls.Add(Me.cmbApparecchio)
        Me.BasePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BasePanel.HScrollBarProperties.Enabled = False
        Me.BasePanel.HScrollBarProperties.Show = False
        Me.BasePanel.Location = New System.Drawing.Point(0, 0)
        Me.BasePanel.Name = "BasePanel"
        Me.BasePanel.Size = New System.Drawing.Size(240, 228)
        Me.BasePanel.TouchScrollBounceMode = Renvaren.Controls.CommonControls.TouchScrollBounceMode.Boxed
        Me.BasePanel.TouchScrollMode = Renvaren.Controls.CommonControls.TouchScrollMode.Vertical
        '
        'lblTastiera
        '
        Me.lblTastiera.Location = New System.Drawing.Point(64, 380)
        Me.lblTastiera.Name = "lblTastiera"
        Me.lblTastiera.Size = New System.Drawing.Size(100, 20)
        '
        'txtTempo
        '
        Me.txtTempo.BorderCornerSize = 5
        Me.txtTempo.BorderStyle = Renvaren.Controls.RenvarenBorderStyle.RoundedRectangle
        Me.txtTempo.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.txtTempo.Location = New System.Drawing.Point(152, 20)
        Me.txtTempo.Name = "txtTempo"
        Me.txtTempo.RealSelectionLength = 0
        Me.txtTempo.RealSelectionStart = 0
        Me.txtTempo.Size = New System.Drawing.Size(67, 30)
        Me.txtTempo.TabIndex = 1
        '
        'LblTempo
        '
        Me.LblTempo.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.LblTempo.ForeColor = System.Drawing.Color.OrangeRed
        Me.LblTempo.Location = New System.Drawing.Point(158, 4)
        Me.LblTempo.Name = "LblTempo"
        Me.LblTempo.Size = New System.Drawing.Size(61, 13)
        Me.LblTempo.Text = "Durata (min)"
        '
        'CmbCausale
        '
        Me.CmbCausale.BorderCornerSize = 5
        Me.CmbCausale.BorderShadow = True
        Me.CmbCausale.BorderStyle = Renvaren.Controls.RenvarenBorderStyle.RoundedRectangle
        Me.CmbCausale.CancelButtonFont = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.CmbCausale.Location = New System.Drawing.Point(6, 176)
        Me.CmbCausale.Name = "CmbCausale"
        Me.CmbCausale.Size = New System.Drawing.Size(208, 30)
        Me.CmbCausale.TabIndex = 4
        '
        'LblLocale
        '
        Me.LblLocale.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.LblLocale.ForeColor = System.Drawing.Color.OrangeRed
        Me.LblLocale.Location = New System.Drawing.Point(11, 56)
        Me.LblLocale.Name = "LblLocale"
        Me.LblLocale.Size = New System.Drawing.Size(30, 13)
        Me.LblLocale.Text = "Locale"
        '
        'txtLocale
        '
        Me.txtLocale.BorderCornerSize = 5
        Me.txtLocale.BorderStyle = Renvaren.Controls.RenvarenBorderStyle.RoundedRectangle
        Me.txtLocale.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.txtLocale.Location = New System.Drawing.Point(6, 72)
        Me.txtLocale.Name = "txtLocale"
        Me.txtLocale.ReadOnly = True
        Me.txtLocale.RealSelectionLength = 0
        Me.txtLocale.RealSelectionStart = 0
        Me.txtLocale.Size = New System.Drawing.Size(216, 30)
        Me.txtLocale.TabIndex = 2
        '
        'LblCausale
        '
        Me.LblCausale.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.LblCausale.ForeColor = System.Drawing.Color.OrangeRed
        Me.LblCausale.Location = New System.Drawing.Point(11, 160)
        Me.LblCausale.Name = "LblCausale"
        Me.LblCausale.Size = New System.Drawing.Size(56, 13)
        Me.LblCausale.Text = "Tipo attività"
        '
        'txtDescrizione
        '
        Me.txtDescrizione.BorderCornerSize = 5
        Me.txtDescrizione.BorderStyle = Renvaren.Controls.RenvarenBorderStyle.RoundedRectangle
        Me.txtDescrizione.DefaultTextFont = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.txtDescrizione.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.txtDescrizione.Location = New System.Drawing.Point(6, 228)
        Me.txtDescrizione.Multiline = True
        Me.txtDescrizione.Name = "txtDescrizione"
        Me.txtDescrizione.RealSelectionLength = 0
        Me.txtDescrizione.RealSelectionStart = 0
        Me.txtDescrizione.Size = New System.Drawing.Size(215, 90)
        Me.txtDescrizione.TabIndex = 5
        '
        'LblDescrizione
        '
        Me.LblDescrizione.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.LblDescrizione.ForeColor = System.Drawing.Color.OrangeRed
        Me.LblDescrizione.Location = New System.Drawing.Point(11, 212)
        Me.LblDescrizione.Name = "LblDescrizione"
        Me.LblDescrizione.Size = New System.Drawing.Size(54, 13)
        Me.LblDescrizione.Text = "Descrizione"
        '
        'LblApparecchio
        '
        Me.LblApparecchio.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.LblApparecchio.ForeColor = System.Drawing.Color.OrangeRed
        Me.LblApparecchio.Location = New System.Drawing.Point(11, 108)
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
        Me.LblDataApertura.Size = New System.Drawing.Size(77, 13)
        Me.LblDataApertura.Text = "Data e ora inizio"
        '
        'txtDataApertura
        '
        Me.txtDataApertura.BackColor = System.Drawing.Color.Transparent
        Me.txtDataApertura.BorderCornerSize = 5
        Me.txtDataApertura.BorderStyle = Renvaren.Controls.RenvarenBorderStyle.RoundedRectangle
        Me.txtDataApertura.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.txtDataApertura.Location = New System.Drawing.Point(6, 20)
        Me.txtDataApertura.Name = "txtDataApertura"
        Me.txtDataApertura.ReadOnly = True
        Me.txtDataApertura.RealSelectionLength = 0
        Me.txtDataApertura.RealSelectionStart = 0
        Me.txtDataApertura.Size = New System.Drawing.Size(140, 30)
        Me.txtDataApertura.TabIndex = 0
        '
        'cmbApparecchio
        '
        Me.cmbApparecchio.BorderCornerSize = 5
        Me.cmbApparecchio.BorderShadow = True
        Me.cmbApparecchio.BorderStyle = Renvaren.Controls.RenvarenBorderStyle.RoundedRectangle
        Me.cmbApparecchio.CancelButtonFont = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.cmbApparecchio.Location = New System.Drawing.Point(6, 124)
        Me.cmbApparecchio.Name = "cmbApparecchio"
        Me.cmbApparecchio.Size = New System.Drawing.Size(208, 30)
        Me.cmbApparecchio.TabIndex = 3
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
        Me.cmdSalva.BorderColor = System.Drawing.Color.MidnightBlue
        Me.cmdSalva.ButtonStyle = Renvaren.Controls.OutlookControls.ImageButton.ButtonType.Style3D
        Me.cmdSalva.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.cmdSalva.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.cmdSalva.Location = New System.Drawing.Point(128, 276)
        Me.cmdSalva.Name = "cmdSalva"
        Me.cmdSalva.Size = New System.Drawing.Size(94, 38)
        Me.cmdSalva.TabIndex = 7
        Me.cmdSalva.Text = "Salva"
        '
        'cmdAnnulla
        '
        Me.cmdAnnulla.BackColor = System.Drawing.Color.OrangeRed
        Me.cmdAnnulla.ButtonStyle = Renvaren.Controls.OutlookControls.ImageButton.ButtonType.Style3D
        Me.cmdAnnulla.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.cmdAnnulla.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.cmdAnnulla.Location = New System.Drawing.Point(15, 276)
        Me.cmdAnnulla.Name = "cmdAnnulla"
        Me.cmdAnnulla.Size = New System.Drawing.Size(95, 38)
        Me.cmdAnnulla.TabIndex = 6
        Me.cmdAnnulla.Text = "Annulla"
        '
        'fdtlAttivita
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(240, 320)
        Me.ControlBox = False
        Me.Controls.Add(Me.cmdSalva)
        Me.Controls.Add(Me.cmdAnnulla)
        Me.Controls.Add(Me.BasePanel)
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Name = "fdtlAttivita"
        Me.Text = "Scheda Attivita"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.BasePanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BasePanel As Renvaren.Controls.CommonControls.TouchPanel
    Friend WithEvents CmbCausale As Renvaren.Controls.AdvancedComboBox.AdvancedComboBox
    Friend WithEvents LblLocale As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents txtLocale As Renvaren.Controls.CommonControls.TouchTextBox
    Friend WithEvents LblCausale As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents txtDescrizione As Renvaren.Controls.CommonControls.TouchTextBox
    Friend WithEvents LblDescrizione As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents LblApparecchio As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents LblDataApertura As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents txtDataApertura As Renvaren.Controls.CommonControls.TouchTextBox
    Friend WithEvents cmbApparecchio As Renvaren.Controls.AdvancedComboBox.AdvancedComboBox
    Friend WithEvents txtTempo As Renvaren.Controls.CommonControls.TouchTextBox
    Friend WithEvents LblTempo As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents ImgApparecchi As System.Windows.Forms.ImageList
    Friend WithEvents cmdSalva As Renvaren.Controls.OutlookControls.ImageButton
    Friend WithEvents cmdAnnulla As Renvaren.Controls.OutlookControls.ImageButton
    Friend WithEvents lblTastiera As System.Windows.Forms.Label
    Friend WithEvents MyInput As Microsoft.WindowsCE.Forms.InputPanel
End Class
