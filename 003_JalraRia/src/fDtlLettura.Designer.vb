Imports Renvaren.Controls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fDtlLettura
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
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txtTipo = New Renvaren.Controls.CommonControls.TouchTextBox
        Me.txtString = New Renvaren.Controls.CommonControls.TouchTextBox
        Me.CmdLeggi = New Renvaren.Controls.OutlookControls.ImageButton
        Me.BasePanel = New Renvaren.Controls.CommonControls.TouchPanel
        Me.txtOUT = New Renvaren.Controls.CommonControls.TouchTextBox
        Me.TransparentLabel2 = New Renvaren.Controls.CommonControls.TransparentLabel
        Me.txtIN = New Renvaren.Controls.CommonControls.TouchTextBox
        Me.TransparentLabel1 = New Renvaren.Controls.CommonControls.TransparentLabel
        Me.txtIdentificativo = New Renvaren.Controls.CommonControls.TouchTextBox
        Me.LblRiferimento = New Renvaren.Controls.CommonControls.TransparentLabel
        Me.txtData = New Renvaren.Controls.CommonControls.TouchTextBox
        Me.LblTipo = New Renvaren.Controls.CommonControls.TransparentLabel
        Me.LblDataApertura = New Renvaren.Controls.CommonControls.TransparentLabel
        Me.cmdAnnulla = New Renvaren.Controls.OutlookControls.ImageButton
        Me.cmdSalva = New Renvaren.Controls.OutlookControls.ImageButton
        Me.TmrClose = New System.Windows.Forms.Timer
        Me.CmdTest = New Renvaren.Controls.OutlookControls.ImageButton
        Me.LblStatus = New Renvaren.Controls.CommonControls.TransparentLabel
        Me.BasePanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtTipo
        '
        Me.txtTipo.BorderCornerSize = 2
        Me.txtTipo.BorderStyle = Renvaren.Controls.RenvarenBorderStyle.ThreeD
        Me.txtTipo.DefaultTextFont = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.txtTipo.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular)
        Me.txtTipo.Location = New System.Drawing.Point(80, 45)
        Me.txtTipo.Multiline = True
        Me.txtTipo.Name = "txtTipo"
        Me.txtTipo.ReadOnly = True
        Me.txtTipo.RealSelectionLength = 0
        Me.txtTipo.RealSelectionStart = 0
        Me.txtTipo.Size = New System.Drawing.Size(146, 28)
        Me.txtTipo.TabIndex = 1
        '
        'txtString
        '
        Me.txtString.BackColor = System.Drawing.Color.WhiteSmoke
        Me.txtString.BorderCornerSize = 2
        Me.txtString.BorderStyle = Renvaren.Controls.RenvarenBorderStyle.ThreeD
        Me.txtString.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.txtString.Location = New System.Drawing.Point(14, 183)
        Me.txtString.Multiline = True
        Me.txtString.Name = "txtString"
        Me.txtString.ReadOnly = True
        Me.txtString.RealSelectionLength = 0
        Me.txtString.RealSelectionStart = 0
        Me.txtString.Size = New System.Drawing.Size(212, 48)
        Me.txtString.TabIndex = 5
        '
        'CmdLeggi
        '
        Me.CmdLeggi.BackColor = System.Drawing.Color.RoyalBlue
        Me.CmdLeggi.BorderColor = System.Drawing.Color.DarkBlue
        Me.CmdLeggi.ButtonStyle = Renvaren.Controls.OutlookControls.ImageButton.ButtonType.Square
        Me.CmdLeggi.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.CmdLeggi.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.CmdLeggi.Location = New System.Drawing.Point(33, 282)
        Me.CmdLeggi.Name = "CmdLeggi"
        Me.CmdLeggi.Size = New System.Drawing.Size(68, 38)
        Me.CmdLeggi.TabIndex = 6
        Me.CmdLeggi.Text = "Leggi"
        '
        'BasePanel
        '
        Me.BasePanel.Controls.Add(Me.LblStatus)
        Me.BasePanel.Controls.Add(Me.txtOUT)
        Me.BasePanel.Controls.Add(Me.TransparentLabel2)
        Me.BasePanel.Controls.Add(Me.txtIN)
        Me.BasePanel.Controls.Add(Me.TransparentLabel1)
        Me.BasePanel.Controls.Add(Me.txtString)
        Me.BasePanel.Controls.Add(Me.txtTipo)
        Me.BasePanel.Controls.Add(Me.txtIdentificativo)
        Me.BasePanel.Controls.Add(Me.LblRiferimento)
        Me.BasePanel.Controls.Add(Me.txtData)
        Me.BasePanel.Controls.Add(Me.LblTipo)
        Me.BasePanel.Controls.Add(Me.LblDataApertura)
        Me.BasePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BasePanel.HScrollBarProperties.Enabled = False
        Me.BasePanel.HScrollBarProperties.Show = False
        Me.BasePanel.Location = New System.Drawing.Point(0, 0)
        Me.BasePanel.Name = "BasePanel"
        Me.BasePanel.Size = New System.Drawing.Size(240, 253)
        Me.BasePanel.TouchScrollBounceMode = Renvaren.Controls.CommonControls.TouchScrollBounceMode.Horizontal
        Me.BasePanel.TouchScrollMode = Renvaren.Controls.CommonControls.TouchScrollMode.Vertical
        '
        'txtOUT
        '
        Me.txtOUT.BorderCornerSize = 2
        Me.txtOUT.BorderStyle = Renvaren.Controls.RenvarenBorderStyle.ThreeD
        Me.txtOUT.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular)
        Me.txtOUT.Location = New System.Drawing.Point(80, 149)
        Me.txtOUT.Name = "txtOUT"
        Me.txtOUT.ReadOnly = True
        Me.txtOUT.RealSelectionLength = 0
        Me.txtOUT.RealSelectionStart = 0
        Me.txtOUT.Size = New System.Drawing.Size(143, 28)
        Me.txtOUT.TabIndex = 4
        '
        'TransparentLabel2
        '
        Me.TransparentLabel2.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.TransparentLabel2.ForeColor = System.Drawing.Color.OrangeRed
        Me.TransparentLabel2.Location = New System.Drawing.Point(6, 157)
        Me.TransparentLabel2.Name = "TransparentLabel2"
        Me.TransparentLabel2.Size = New System.Drawing.Size(71, 13)
        Me.TransparentLabel2.Text = "Contatore OUT"
        '
        'txtIN
        '
        Me.txtIN.BorderCornerSize = 2
        Me.txtIN.BorderStyle = Renvaren.Controls.RenvarenBorderStyle.ThreeD
        Me.txtIN.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular)
        Me.txtIN.Location = New System.Drawing.Point(80, 115)
        Me.txtIN.Name = "txtIN"
        Me.txtIN.ReadOnly = True
        Me.txtIN.RealSelectionLength = 0
        Me.txtIN.RealSelectionStart = 0
        Me.txtIN.Size = New System.Drawing.Size(143, 28)
        Me.txtIN.TabIndex = 3
        '
        'TransparentLabel1
        '
        Me.TransparentLabel1.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.TransparentLabel1.ForeColor = System.Drawing.Color.OrangeRed
        Me.TransparentLabel1.Location = New System.Drawing.Point(5, 123)
        Me.TransparentLabel1.Name = "TransparentLabel1"
        Me.TransparentLabel1.Size = New System.Drawing.Size(61, 13)
        Me.TransparentLabel1.Text = "Contatore IN"
        '
        'txtIdentificativo
        '
        Me.txtIdentificativo.BorderCornerSize = 2
        Me.txtIdentificativo.BorderStyle = Renvaren.Controls.RenvarenBorderStyle.ThreeD
        Me.txtIdentificativo.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular)
        Me.txtIdentificativo.Location = New System.Drawing.Point(80, 81)
        Me.txtIdentificativo.Name = "txtIdentificativo"
        Me.txtIdentificativo.ReadOnly = True
        Me.txtIdentificativo.RealSelectionLength = 0
        Me.txtIdentificativo.RealSelectionStart = 0
        Me.txtIdentificativo.Size = New System.Drawing.Size(143, 28)
        Me.txtIdentificativo.TabIndex = 2
        '
        'LblRiferimento
        '
        Me.LblRiferimento.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.LblRiferimento.ForeColor = System.Drawing.Color.OrangeRed
        Me.LblRiferimento.Location = New System.Drawing.Point(4, 89)
        Me.LblRiferimento.Name = "LblRiferimento"
        Me.LblRiferimento.Size = New System.Drawing.Size(61, 13)
        Me.LblRiferimento.Text = "Identificativo"
        '
        'txtData
        '
        Me.txtData.BorderCornerSize = 2
        Me.txtData.BorderStyle = Renvaren.Controls.RenvarenBorderStyle.ThreeD
        Me.txtData.DefaultTextFont = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.txtData.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular)
        Me.txtData.Location = New System.Drawing.Point(80, 9)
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
        Me.LblTipo.Location = New System.Drawing.Point(9, 51)
        Me.LblTipo.Name = "LblTipo"
        Me.LblTipo.Size = New System.Drawing.Size(21, 13)
        Me.LblTipo.Text = "Tipo"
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
        'cmdAnnulla
        '
        Me.cmdAnnulla.BackColor = System.Drawing.Color.OrangeRed
        Me.cmdAnnulla.BorderColor = System.Drawing.Color.OrangeRed
        Me.cmdAnnulla.ButtonStyle = Renvaren.Controls.OutlookControls.ImageButton.ButtonType.Square
        Me.cmdAnnulla.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.cmdAnnulla.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.cmdAnnulla.Location = New System.Drawing.Point(103, 282)
        Me.cmdAnnulla.Name = "cmdAnnulla"
        Me.cmdAnnulla.Size = New System.Drawing.Size(68, 38)
        Me.cmdAnnulla.TabIndex = 7
        Me.cmdAnnulla.Text = "Annulla"
        '
        'cmdSalva
        '
        Me.cmdSalva.BackColor = System.Drawing.Color.SeaGreen
        Me.cmdSalva.BorderColor = System.Drawing.Color.DarkGreen
        Me.cmdSalva.ButtonStyle = Renvaren.Controls.OutlookControls.ImageButton.ButtonType.Square
        Me.cmdSalva.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.cmdSalva.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.cmdSalva.Location = New System.Drawing.Point(172, 282)
        Me.cmdSalva.Name = "cmdSalva"
        Me.cmdSalva.Size = New System.Drawing.Size(64, 38)
        Me.cmdSalva.TabIndex = 8
        Me.cmdSalva.Text = "Salva"
        '
        'TmrClose
        '
        Me.TmrClose.Interval = 1000
        '
        'CmdTest
        '
        Me.CmdTest.BackColor = System.Drawing.Color.RoyalBlue
        Me.CmdTest.BorderColor = System.Drawing.Color.DarkBlue
        Me.CmdTest.ButtonStyle = Renvaren.Controls.OutlookControls.ImageButton.ButtonType.Square
        Me.CmdTest.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.CmdTest.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.CmdTest.Location = New System.Drawing.Point(3, 282)
        Me.CmdTest.Name = "CmdTest"
        Me.CmdTest.Size = New System.Drawing.Size(31, 38)
        Me.CmdTest.TabIndex = 9
        Me.CmdTest.Text = "?"
        '
        'LblStatus
        '
        Me.LblStatus.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.LblStatus.ForeColor = System.Drawing.Color.MidnightBlue
        Me.LblStatus.Location = New System.Drawing.Point(14, 235)
        Me.LblStatus.Name = "LblStatus"
        Me.LblStatus.Size = New System.Drawing.Size(0, 0)
        '
        'fDtlLettura
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(240, 320)
        Me.ControlBox = False
        Me.Controls.Add(Me.CmdTest)
        Me.Controls.Add(Me.CmdLeggi)
        Me.Controls.Add(Me.BasePanel)
        Me.Controls.Add(Me.cmdAnnulla)
        Me.Controls.Add(Me.cmdSalva)
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Name = "fDtlLettura"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.BasePanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents txtTipo As Renvaren.Controls.CommonControls.TouchTextBox
    Friend WithEvents txtString As Renvaren.Controls.CommonControls.TouchTextBox
    Friend WithEvents CmdLeggi As Renvaren.Controls.OutlookControls.ImageButton
    Friend WithEvents BasePanel As Renvaren.Controls.CommonControls.TouchPanel
    Friend WithEvents txtIdentificativo As Renvaren.Controls.CommonControls.TouchTextBox
    Friend WithEvents LblRiferimento As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents txtData As Renvaren.Controls.CommonControls.TouchTextBox
    Friend WithEvents LblTipo As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents LblDataApertura As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents cmdAnnulla As Renvaren.Controls.OutlookControls.ImageButton
    Friend WithEvents cmdSalva As Renvaren.Controls.OutlookControls.ImageButton
    Friend WithEvents txtIN As Renvaren.Controls.CommonControls.TouchTextBox
    Friend WithEvents TransparentLabel1 As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents txtOUT As Renvaren.Controls.CommonControls.TouchTextBox
    Friend WithEvents TransparentLabel2 As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents TmrClose As System.Windows.Forms.Timer
    Friend WithEvents CmdTest As Renvaren.Controls.OutlookControls.ImageButton
    Friend WithEvents LblStatus As Renvaren.Controls.CommonControls.TransparentLabel
End Class
