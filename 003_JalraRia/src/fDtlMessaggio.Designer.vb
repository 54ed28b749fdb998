<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fDtlMessaggio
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
        Me.cmdSalva = New Renvaren.Controls.OutlookControls.ImageButton()
        Me.cmdAnnulla = New Renvaren.Controls.OutlookControls.ImageButton()
        Me.txtMsg = New Renvaren.Controls.CommonControls.TouchTextBox()
        Me.BasePanel = New Renvaren.Controls.CommonControls.TouchPanel()
        Me.txtMittente = New Renvaren.Controls.CommonControls.TouchTextBox()
        Me.txtTipo = New Renvaren.Controls.CommonControls.TouchTextBox()
        Me.LblRiferimento = New Renvaren.Controls.CommonControls.TransparentLabel()
        Me.txtData = New Renvaren.Controls.CommonControls.TouchTextBox()
        Me.LblTipo = New Renvaren.Controls.CommonControls.TransparentLabel()
        Me.LblDataApertura = New Renvaren.Controls.CommonControls.TransparentLabel()
        Me.CmdAzione = New Renvaren.Controls.OutlookControls.ImageButton()
        Me.MyInput = New Microsoft.WindowsCE.Forms.InputPanel()
        Me.BasePanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdSalva
        '
        Me.cmdSalva.BackColor = System.Drawing.Color.SeaGreen
        Me.cmdSalva.BorderColor = System.Drawing.Color.DarkGreen
        Me.cmdSalva.ButtonStyle = Renvaren.Controls.OutlookControls.ImageButton.ButtonType.Bordered
        Me.cmdSalva.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.cmdSalva.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.cmdSalva.Location = New System.Drawing.Point(160, 272)
        Me.cmdSalva.Name = "cmdSalva"
        Me.cmdSalva.Size = New System.Drawing.Size(75, 38)
        Me.cmdSalva.TabIndex = 16
        Me.cmdSalva.Text = "Invia"
        '
        'cmdAnnulla
        '
        Me.cmdAnnulla.BackColor = System.Drawing.Color.OrangeRed
        Me.cmdAnnulla.ButtonStyle = Renvaren.Controls.OutlookControls.ImageButton.ButtonType.Bordered
        Me.cmdAnnulla.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.cmdAnnulla.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.cmdAnnulla.Location = New System.Drawing.Point(83, 272)
        Me.cmdAnnulla.Name = "cmdAnnulla"
        Me.cmdAnnulla.Size = New System.Drawing.Size(77, 38)
        Me.cmdAnnulla.TabIndex = 15
        Me.cmdAnnulla.Text = "Annulla"
        '
        'txtMsg
        '
        Me.txtMsg.BorderCornerSize = 2
        Me.txtMsg.BorderStyle = Renvaren.Controls.RenvarenBorderStyle.Single
        Me.txtMsg.DefaultTextFont = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.txtMsg.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.txtMsg.Location = New System.Drawing.Point(9, 111)
        Me.txtMsg.Multiline = True
        Me.txtMsg.Name = "txtMsg"
        Me.txtMsg.RealSelectionLength = 0
        Me.txtMsg.RealSelectionStart = 0
        Me.txtMsg.Size = New System.Drawing.Size(222, 118)
        Me.txtMsg.TabIndex = 3
        '
        'BasePanel
        '
        Me.BasePanel.Controls.Add(Me.txtMsg)
        Me.BasePanel.Controls.Add(Me.txtMittente)
        Me.BasePanel.Controls.Add(Me.txtTipo)
        Me.BasePanel.Controls.Add(Me.LblRiferimento)
        Me.BasePanel.Controls.Add(Me.txtData)
        Me.BasePanel.Controls.Add(Me.LblTipo)
        Me.BasePanel.Controls.Add(Me.LblDataApertura)
        Me.BasePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BasePanel.HScrollBarProperties.Enabled = False
        Me.BasePanel.HScrollBarProperties.Show = False
        Me.BasePanel.Location = New System.Drawing.Point(0, 0)
        Me.BasePanel.Name = "BasePanel"
        Me.BasePanel.Size = New System.Drawing.Size(240, 232)
        Me.BasePanel.TouchScrollBounceMode = Renvaren.Controls.CommonControls.TouchScrollBounceMode.Top
        Me.BasePanel.TouchScrollMode = Renvaren.Controls.CommonControls.TouchScrollMode.VerticalOnly
        '
        'txtMittente
        '
        Me.txtMittente.BorderCornerSize = 2
        Me.txtMittente.BorderStyle = Renvaren.Controls.RenvarenBorderStyle.Single
        Me.txtMittente.DefaultTextFont = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.txtMittente.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.txtMittente.Location = New System.Drawing.Point(83, 43)
        Me.txtMittente.Multiline = True
        Me.txtMittente.Name = "txtMittente"
        Me.txtMittente.RealSelectionLength = 0
        Me.txtMittente.RealSelectionStart = 0
        Me.txtMittente.Size = New System.Drawing.Size(148, 28)
        Me.txtMittente.TabIndex = 1
        '
        'txtTipo
        '
        Me.txtTipo.BorderCornerSize = 2
        Me.txtTipo.BorderStyle = Renvaren.Controls.RenvarenBorderStyle.Single
        Me.txtTipo.DefaultTextFont = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.txtTipo.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.txtTipo.Location = New System.Drawing.Point(83, 77)
        Me.txtTipo.Name = "txtTipo"
        Me.txtTipo.RealSelectionLength = 0
        Me.txtTipo.RealSelectionStart = 0
        Me.txtTipo.Size = New System.Drawing.Size(148, 28)
        Me.txtTipo.TabIndex = 2
        '
        'LblRiferimento
        '
        Me.LblRiferimento.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.LblRiferimento.ForeColor = System.Drawing.Color.OrangeRed
        Me.LblRiferimento.Location = New System.Drawing.Point(9, 84)
        Me.LblRiferimento.Name = "LblRiferimento"
        Me.LblRiferimento.Size = New System.Drawing.Size(21, 13)
        Me.LblRiferimento.Text = "Tipo"
        '
        'txtData
        '
        Me.txtData.BorderCornerSize = 2
        Me.txtData.BorderStyle = Renvaren.Controls.RenvarenBorderStyle.Single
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
        Me.LblTipo.Size = New System.Drawing.Size(39, 13)
        Me.LblTipo.Text = "Mittente"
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
        'CmdAzione
        '
        Me.CmdAzione.BackColor = System.Drawing.Color.RoyalBlue
        Me.CmdAzione.BorderColor = System.Drawing.Color.DarkBlue
        Me.CmdAzione.ButtonStyle = Renvaren.Controls.OutlookControls.ImageButton.ButtonType.Bordered
        Me.CmdAzione.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.CmdAzione.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.CmdAzione.Location = New System.Drawing.Point(9, 272)
        Me.CmdAzione.Name = "CmdAzione"
        Me.CmdAzione.Size = New System.Drawing.Size(68, 38)
        Me.CmdAzione.TabIndex = 20
        Me.CmdAzione.Text = "Azione"
        '
        'fDtlMessaggio
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(240, 320)
        Me.Controls.Add(Me.CmdAzione)
        Me.Controls.Add(Me.cmdSalva)
        Me.Controls.Add(Me.cmdAnnulla)
        Me.Controls.Add(Me.BasePanel)
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Name = "fDtlMessaggio"
        Me.Text = "fDtlMessaggio"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.BasePanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmdSalva As Renvaren.Controls.OutlookControls.ImageButton
    Friend WithEvents cmdAnnulla As Renvaren.Controls.OutlookControls.ImageButton
    Friend WithEvents txtMsg As Renvaren.Controls.CommonControls.TouchTextBox
    Friend WithEvents BasePanel As Renvaren.Controls.CommonControls.TouchPanel
    Friend WithEvents txtMittente As Renvaren.Controls.CommonControls.TouchTextBox
    Friend WithEvents txtTipo As Renvaren.Controls.CommonControls.TouchTextBox
    Friend WithEvents LblRiferimento As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents txtData As Renvaren.Controls.CommonControls.TouchTextBox
    Friend WithEvents LblTipo As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents LblDataApertura As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents CmdAzione As Renvaren.Controls.OutlookControls.ImageButton
    Friend WithEvents MyInput As Microsoft.WindowsCE.Forms.InputPanel
End Class
