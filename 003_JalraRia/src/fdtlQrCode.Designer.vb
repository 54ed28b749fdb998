<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fdtlQrCode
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
        Me.CmdLeggi = New Renvaren.Controls.OutlookControls.ImageButton()
        Me.cmdSalva = New Renvaren.Controls.OutlookControls.ImageButton()
        Me.cmdAnnulla = New Renvaren.Controls.OutlookControls.ImageButton()
        Me.BasePanel = New Renvaren.Controls.CommonControls.TouchPanel()
        Me.txtString = New Renvaren.Controls.CommonControls.TouchTextBox()
        Me.txtTipo = New Renvaren.Controls.CommonControls.TouchTextBox()
        Me.txtIdentificativo = New Renvaren.Controls.CommonControls.TouchTextBox()
        Me.LblRiferimento = New Renvaren.Controls.CommonControls.TransparentLabel()
        Me.txtData = New Renvaren.Controls.CommonControls.TouchTextBox()
        Me.LblTipo = New Renvaren.Controls.CommonControls.TransparentLabel()
        Me.LblDataApertura = New Renvaren.Controls.CommonControls.TransparentLabel()
        Me.txtLettura = New Renvaren.Controls.CommonControls.TouchTextBox()
        Me.TmrClose = New System.Windows.Forms.Timer()
        Me.CmdTest = New Renvaren.Controls.OutlookControls.ImageButton()
        Me.LblInfo = New System.Windows.Forms.Label()
        Me.tmrDecode = New System.Windows.Forms.Timer()
        Me.BasePanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'CmdLeggi
        '
        Me.CmdLeggi.BackColor = System.Drawing.Color.RoyalBlue
        Me.CmdLeggi.BorderColor = System.Drawing.Color.DarkBlue
        Me.CmdLeggi.ButtonStyle = Renvaren.Controls.OutlookControls.ImageButton.ButtonType.RoundCorners
        Me.CmdLeggi.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.CmdLeggi.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.CmdLeggi.Location = New System.Drawing.Point(29, 282)
        Me.CmdLeggi.Name = "CmdLeggi"
        Me.CmdLeggi.Size = New System.Drawing.Size(68, 38)
        Me.CmdLeggi.TabIndex = 4
        Me.CmdLeggi.Text = "Leggi"
        '
        'cmdSalva
        '
        Me.cmdSalva.BackColor = System.Drawing.Color.SeaGreen
        Me.cmdSalva.BorderColor = System.Drawing.Color.DarkGreen
        Me.cmdSalva.ButtonStyle = Renvaren.Controls.OutlookControls.ImageButton.ButtonType.RoundCorners
        Me.cmdSalva.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.cmdSalva.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.cmdSalva.Location = New System.Drawing.Point(172, 282)
        Me.cmdSalva.Name = "cmdSalva"
        Me.cmdSalva.Size = New System.Drawing.Size(64, 38)
        Me.cmdSalva.TabIndex = 6
        Me.cmdSalva.Text = "Salva"
        '
        'cmdAnnulla
        '
        Me.cmdAnnulla.BackColor = System.Drawing.Color.OrangeRed
        Me.cmdAnnulla.ButtonStyle = Renvaren.Controls.OutlookControls.ImageButton.ButtonType.RoundCorners
        Me.cmdAnnulla.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.cmdAnnulla.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.cmdAnnulla.Location = New System.Drawing.Point(101, 282)
        Me.cmdAnnulla.Name = "cmdAnnulla"
        Me.cmdAnnulla.Size = New System.Drawing.Size(68, 38)
        Me.cmdAnnulla.TabIndex = 5
        Me.cmdAnnulla.Text = "Annulla"
        '
        'BasePanel
        '
        Me.BasePanel.Controls.Add(Me.LblInfo)
        Me.BasePanel.Controls.Add(Me.txtTipo)
        Me.BasePanel.Controls.Add(Me.txtIdentificativo)
        Me.BasePanel.Controls.Add(Me.LblRiferimento)
        Me.BasePanel.Controls.Add(Me.txtData)
        Me.BasePanel.Controls.Add(Me.LblTipo)
        Me.BasePanel.Controls.Add(Me.LblDataApertura)
        Me.BasePanel.Controls.Add(Me.txtLettura)
        Me.BasePanel.Controls.Add(Me.txtString)
        Me.BasePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BasePanel.HScrollBarProperties.Enabled = False
        Me.BasePanel.HScrollBarProperties.Show = False
        Me.BasePanel.Location = New System.Drawing.Point(0, 0)
        Me.BasePanel.Name = "BasePanel"
        Me.BasePanel.Size = New System.Drawing.Size(240, 253)
        Me.BasePanel.TouchScrollBounceMode = Renvaren.Controls.CommonControls.TouchScrollBounceMode.None
        Me.BasePanel.TouchScrollMode = Renvaren.Controls.CommonControls.TouchScrollMode.None
        '
        'txtString
        '
        Me.txtString.BorderCornerSize = 2
        Me.txtString.BorderStyle = Renvaren.Controls.RenvarenBorderStyle.SingleLine
        Me.txtString.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.txtString.Location = New System.Drawing.Point(12, 120)
        Me.txtString.Multiline = True
        Me.txtString.Name = "txtString"
        Me.txtString.ReadOnly = True
        Me.txtString.RealSelectionLength = 0
        Me.txtString.RealSelectionStart = 0
        Me.txtString.Size = New System.Drawing.Size(204, 105)
        Me.txtString.TabIndex = 3
        '
        'txtTipo
        '
        Me.txtTipo.BorderCornerSize = 2
        Me.txtTipo.BorderStyle = Renvaren.Controls.RenvarenBorderStyle.SingleLine
        Me.txtTipo.DefaultTextFont = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.txtTipo.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.txtTipo.Location = New System.Drawing.Point(70, 45)
        Me.txtTipo.Multiline = True
        Me.txtTipo.Name = "txtTipo"
        Me.txtTipo.ReadOnly = True
        Me.txtTipo.RealSelectionLength = 0
        Me.txtTipo.RealSelectionStart = 0
        Me.txtTipo.Size = New System.Drawing.Size(146, 28)
        Me.txtTipo.TabIndex = 1
        '
        'txtIdentificativo
        '
        Me.txtIdentificativo.BorderCornerSize = 2
        Me.txtIdentificativo.BorderStyle = Renvaren.Controls.RenvarenBorderStyle.SingleLine
        Me.txtIdentificativo.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.txtIdentificativo.Location = New System.Drawing.Point(84, 81)
        Me.txtIdentificativo.Name = "txtIdentificativo"
        Me.txtIdentificativo.ReadOnly = True
        Me.txtIdentificativo.RealSelectionLength = 0
        Me.txtIdentificativo.RealSelectionStart = 0
        Me.txtIdentificativo.Size = New System.Drawing.Size(132, 28)
        Me.txtIdentificativo.TabIndex = 2
        '
        'LblRiferimento
        '
        Me.LblRiferimento.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.LblRiferimento.ForeColor = System.Drawing.Color.OrangeRed
        Me.LblRiferimento.Location = New System.Drawing.Point(12, 89)
        Me.LblRiferimento.Name = "LblRiferimento"
        Me.LblRiferimento.Size = New System.Drawing.Size(61, 13)
        Me.LblRiferimento.Text = "Identificativo"
        '
        'txtData
        '
        Me.txtData.BorderCornerSize = 2
        Me.txtData.BorderStyle = Renvaren.Controls.RenvarenBorderStyle.SingleLine
        Me.txtData.DefaultTextFont = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.txtData.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.txtData.Location = New System.Drawing.Point(70, 9)
        Me.txtData.Multiline = True
        Me.txtData.Name = "txtData"
        Me.txtData.ReadOnly = True
        Me.txtData.RealSelectionLength = 0
        Me.txtData.RealSelectionStart = 0
        Me.txtData.Size = New System.Drawing.Size(146, 28)
        Me.txtData.TabIndex = 0
        '
        'LblTipo
        '
        Me.LblTipo.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.LblTipo.ForeColor = System.Drawing.Color.OrangeRed
        Me.LblTipo.Location = New System.Drawing.Point(12, 51)
        Me.LblTipo.Name = "LblTipo"
        Me.LblTipo.Size = New System.Drawing.Size(21, 13)
        Me.LblTipo.Text = "Tipo"
        '
        'LblDataApertura
        '
        Me.LblDataApertura.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.LblDataApertura.ForeColor = System.Drawing.Color.OrangeRed
        Me.LblDataApertura.Location = New System.Drawing.Point(12, 14)
        Me.LblDataApertura.Name = "LblDataApertura"
        Me.LblDataApertura.Size = New System.Drawing.Size(22, 13)
        Me.LblDataApertura.Text = "Data"
        '
        'txtLettura
        '
        Me.txtLettura.BorderCornerSize = 2
        Me.txtLettura.BorderStyle = Renvaren.Controls.RenvarenBorderStyle.SingleLine
        Me.txtLettura.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.txtLettura.Location = New System.Drawing.Point(37, -200)
        Me.txtLettura.Multiline = True
        Me.txtLettura.Name = "txtLettura"
        Me.txtLettura.RealSelectionLength = 0
        Me.txtLettura.RealSelectionStart = 0
        Me.txtLettura.Size = New System.Drawing.Size(144, 56)
        Me.txtLettura.TabIndex = 17
        '
        'TmrClose
        '
        Me.TmrClose.Interval = 1000
        '
        'CmdTest
        '
        Me.CmdTest.BackColor = System.Drawing.Color.RoyalBlue
        Me.CmdTest.BorderColor = System.Drawing.Color.DarkBlue
        Me.CmdTest.ButtonStyle = Renvaren.Controls.OutlookControls.ImageButton.ButtonType.RoundCorners
        Me.CmdTest.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.CmdTest.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.CmdTest.Location = New System.Drawing.Point(0, 282)
        Me.CmdTest.Name = "CmdTest"
        Me.CmdTest.Size = New System.Drawing.Size(31, 38)
        Me.CmdTest.TabIndex = 10
        Me.CmdTest.Text = "?"
        '
        'LblInfo
        '
        Me.LblInfo.Location = New System.Drawing.Point(12, 228)
        Me.LblInfo.Name = "LblInfo"
        Me.LblInfo.Size = New System.Drawing.Size(204, 20)
        Me.LblInfo.Text = ".."
        Me.LblInfo.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'tmrDecode
        '
        Me.tmrDecode.Interval = 2000
        '
        'fdtlQrCode
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(240, 320)
        Me.ControlBox = False
        Me.Controls.Add(Me.CmdTest)
        Me.Controls.Add(Me.BasePanel)
        Me.Controls.Add(Me.CmdLeggi)
        Me.Controls.Add(Me.cmdSalva)
        Me.Controls.Add(Me.cmdAnnulla)
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Name = "fdtlQrCode"
        Me.Text = "Lettura QrCode"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.BasePanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CmdLeggi As Renvaren.Controls.OutlookControls.ImageButton
    Friend WithEvents cmdSalva As Renvaren.Controls.OutlookControls.ImageButton
    Friend WithEvents cmdAnnulla As Renvaren.Controls.OutlookControls.ImageButton
    Friend WithEvents BasePanel As Renvaren.Controls.CommonControls.TouchPanel
    Friend WithEvents txtIdentificativo As Renvaren.Controls.CommonControls.TouchTextBox
    Friend WithEvents LblRiferimento As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents LblTipo As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents txtData As Renvaren.Controls.CommonControls.TouchTextBox
    Friend WithEvents LblDataApertura As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents txtTipo As Renvaren.Controls.CommonControls.TouchTextBox
    Friend WithEvents txtString As Renvaren.Controls.CommonControls.TouchTextBox
    Friend WithEvents txtLettura As Renvaren.Controls.CommonControls.TouchTextBox
    Friend WithEvents TmrClose As System.Windows.Forms.Timer
    Friend WithEvents CmdTest As Renvaren.Controls.OutlookControls.ImageButton
    Friend WithEvents LblInfo As System.Windows.Forms.Label
    Friend WithEvents tmrDecode As System.Windows.Forms.Timer
End Class
