<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fLicenza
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fLicenza))
        Me.PctLicenza = New System.Windows.Forms.PictureBox
        Me.cmdSalva = New Renvaren.Controls.OutlookControls.ImageButton
        Me.cmdAnnulla = New Renvaren.Controls.OutlookControls.ImageButton
        Me.LblLicenza = New System.Windows.Forms.Label
        Me.LblMessaggio = New System.Windows.Forms.Label
        Me.txtPnr = New Renvaren.Controls.CommonControls.TouchTextBox
        Me.LblRiferimento = New Renvaren.Controls.CommonControls.TransparentLabel
        Me.LblHelp = New System.Windows.Forms.Label
        Me.MyInput = New Microsoft.WindowsCE.Forms.InputPanel
        Me.SuspendLayout()
        '
        'PctLicenza
        '
        Me.PctLicenza.Image = CType(resources.GetObject("PctLicenza.Image"), System.Drawing.Image)
        Me.PctLicenza.Location = New System.Drawing.Point(6, 5)
        Me.PctLicenza.Name = "PctLicenza"
        Me.PctLicenza.Size = New System.Drawing.Size(40, 38)
        '
        'cmdSalva
        '
        Me.cmdSalva.BackColor = System.Drawing.Color.SeaGreen
        Me.cmdSalva.BorderColor = System.Drawing.Color.MidnightBlue
        Me.cmdSalva.ButtonStyle = Renvaren.Controls.OutlookControls.ImageButton.ButtonType.Color
        Me.cmdSalva.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.cmdSalva.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.cmdSalva.Location = New System.Drawing.Point(133, 238)
        Me.cmdSalva.Name = "cmdSalva"
        Me.cmdSalva.Size = New System.Drawing.Size(94, 38)
        Me.cmdSalva.TabIndex = 93
        Me.cmdSalva.Text = "Attiva"
        '
        'cmdAnnulla
        '
        Me.cmdAnnulla.BackColor = System.Drawing.Color.OrangeRed
        Me.cmdAnnulla.ButtonStyle = Renvaren.Controls.OutlookControls.ImageButton.ButtonType.Color
        Me.cmdAnnulla.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.cmdAnnulla.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.cmdAnnulla.Location = New System.Drawing.Point(14, 238)
        Me.cmdAnnulla.Name = "cmdAnnulla"
        Me.cmdAnnulla.Size = New System.Drawing.Size(95, 38)
        Me.cmdAnnulla.TabIndex = 92
        Me.cmdAnnulla.Text = "Annulla"
        '
        'LblLicenza
        '
        Me.LblLicenza.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Bold)
        Me.LblLicenza.Location = New System.Drawing.Point(52, 5)
        Me.LblLicenza.Name = "LblLicenza"
        Me.LblLicenza.Size = New System.Drawing.Size(154, 29)
        Me.LblLicenza.Text = "Attivazione Licenza"
        '
        'LblMessaggio
        '
        Me.LblMessaggio.Location = New System.Drawing.Point(9, 46)
        Me.LblMessaggio.Name = "LblMessaggio"
        Me.LblMessaggio.Size = New System.Drawing.Size(218, 77)
        Me.LblMessaggio.Text = "..."
        '
        'txtPnr
        '
        Me.txtPnr.AcceptsReturn = False
        Me.txtPnr.BorderCornerSize = 2
        Me.txtPnr.BorderStyle = Renvaren.Controls.RenvarenBorderStyle.FixedSingle
        Me.txtPnr.CharacterCasing = Renvaren.Controls.CommonControls.TouchTextBoxCharacterCasing.Upper
        Me.txtPnr.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.txtPnr.Location = New System.Drawing.Point(114, 111)
        Me.txtPnr.MaxLength = 6
        Me.txtPnr.Name = "txtPnr"
        Me.txtPnr.RealSelectionLength = 0
        Me.txtPnr.RealSelectionStart = 0
        Me.txtPnr.Size = New System.Drawing.Size(113, 53)
        Me.txtPnr.TabIndex = 1
        '
        'LblRiferimento
        '
        Me.LblRiferimento.ForeColor = System.Drawing.Color.OrangeRed
        Me.LblRiferimento.Location = New System.Drawing.Point(14, 126)
        Me.LblRiferimento.Name = "LblRiferimento"
        Me.LblRiferimento.Size = New System.Drawing.Size(75, 15)
        Me.LblRiferimento.Text = "Codice Cliente"
        '
        'LblHelp
        '
        Me.LblHelp.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.LblHelp.Location = New System.Drawing.Point(10, 175)
        Me.LblHelp.Name = "LblHelp"
        Me.LblHelp.Size = New System.Drawing.Size(217, 34)
        Me.LblHelp.Text = "Collegare il palmare alla rete, inserire il codice Cliente a premere Attiva."
        '
        'fLicenza
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(240, 294)
        Me.ControlBox = False
        Me.Controls.Add(Me.LblHelp)
        Me.Controls.Add(Me.LblRiferimento)
        Me.Controls.Add(Me.txtPnr)
        Me.Controls.Add(Me.LblMessaggio)
        Me.Controls.Add(Me.LblLicenza)
        Me.Controls.Add(Me.cmdSalva)
        Me.Controls.Add(Me.cmdAnnulla)
        Me.Controls.Add(Me.PctLicenza)
        Me.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Name = "fLicenza"
        Me.Text = "Licenza"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PctLicenza As System.Windows.Forms.PictureBox
    Friend WithEvents cmdSalva As Renvaren.Controls.OutlookControls.ImageButton
    Friend WithEvents cmdAnnulla As Renvaren.Controls.OutlookControls.ImageButton
    Friend WithEvents LblLicenza As System.Windows.Forms.Label
    Friend WithEvents LblMessaggio As System.Windows.Forms.Label
    Friend WithEvents txtPnr As Renvaren.Controls.CommonControls.TouchTextBox
    Friend WithEvents LblRiferimento As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents LblHelp As System.Windows.Forms.Label
    Friend WithEvents MyInput As Microsoft.WindowsCE.Forms.InputPanel
End Class
