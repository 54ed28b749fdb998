<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fGatewayMan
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fGatewayMan))
        Me.LblLicenza = New System.Windows.Forms.Label
        Me.cmdSalva = New Renvaren.Controls.OutlookControls.ImageButton
        Me.cmdAnnulla = New Renvaren.Controls.OutlookControls.ImageButton
        Me.PctLicenza = New System.Windows.Forms.PictureBox
        Me.LblHelp = New System.Windows.Forms.Label
        Me.LblRiferimento = New Renvaren.Controls.CommonControls.TransparentLabel
        Me.txtAdress = New Renvaren.Controls.CommonControls.TouchTextBox
        Me.TransparentLabel1 = New Renvaren.Controls.CommonControls.TransparentLabel
        Me.txtUID = New Renvaren.Controls.CommonControls.TouchTextBox
        Me.TransparentLabel2 = New Renvaren.Controls.CommonControls.TransparentLabel
        Me.TxtUPWD = New Renvaren.Controls.CommonControls.TouchTextBox
        Me.TransparentLabel3 = New Renvaren.Controls.CommonControls.TransparentLabel
        Me.TxtSK = New Renvaren.Controls.CommonControls.TouchTextBox
        Me.SuspendLayout()
        '
        'LblLicenza
        '
        Me.LblLicenza.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Bold)
        Me.LblLicenza.Location = New System.Drawing.Point(64, 7)
        Me.LblLicenza.Name = "LblLicenza"
        Me.LblLicenza.Size = New System.Drawing.Size(164, 29)
        Me.LblLicenza.Text = "Recupero parametri"
        '
        'cmdSalva
        '
        Me.cmdSalva.BackColor = System.Drawing.Color.CornflowerBlue
        Me.cmdSalva.BorderColor = System.Drawing.Color.MidnightBlue
        Me.cmdSalva.ButtonStyle = Renvaren.Controls.OutlookControls.ImageButton.ButtonType.Tab
        Me.cmdSalva.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.cmdSalva.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.cmdSalva.Location = New System.Drawing.Point(134, 254)
        Me.cmdSalva.Name = "cmdSalva"
        Me.cmdSalva.Size = New System.Drawing.Size(94, 38)
        Me.cmdSalva.TabIndex = 95
        Me.cmdSalva.Text = "Collegati"
        '
        'cmdAnnulla
        '
        Me.cmdAnnulla.BackColor = System.Drawing.Color.OrangeRed
        Me.cmdAnnulla.ButtonStyle = Renvaren.Controls.OutlookControls.ImageButton.ButtonType.Tab
        Me.cmdAnnulla.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.cmdAnnulla.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.cmdAnnulla.Location = New System.Drawing.Point(9, 254)
        Me.cmdAnnulla.Name = "cmdAnnulla"
        Me.cmdAnnulla.Size = New System.Drawing.Size(95, 38)
        Me.cmdAnnulla.TabIndex = 94
        Me.cmdAnnulla.Text = "Uscita"
        '
        'PctLicenza
        '
        Me.PctLicenza.Image = CType(resources.GetObject("PctLicenza.Image"), System.Drawing.Image)
        Me.PctLicenza.Location = New System.Drawing.Point(9, 7)
        Me.PctLicenza.Name = "PctLicenza"
        Me.PctLicenza.Size = New System.Drawing.Size(40, 38)
        '
        'LblHelp
        '
        Me.LblHelp.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.LblHelp.Location = New System.Drawing.Point(3, 185)
        Me.LblHelp.Name = "LblHelp"
        Me.LblHelp.Size = New System.Drawing.Size(235, 66)
        Me.LblHelp.Text = "Sul palmare non ci sono dati per lavorare. E' necessario, solo per questa volta, i" & _
            "ndicare i parametri di connessione al Money Gate. Consultare lo schedario Gatewa" & _
            "y per i settaggi, da utilizzare"
        '
        'LblRiferimento
        '
        Me.LblRiferimento.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.LblRiferimento.ForeColor = System.Drawing.Color.OrangeRed
        Me.LblRiferimento.Location = New System.Drawing.Point(12, 49)
        Me.LblRiferimento.Name = "LblRiferimento"
        Me.LblRiferimento.Size = New System.Drawing.Size(100, 13)
        Me.LblRiferimento.Text = "Indirizzo Money Gate"
        '
        'txtAdress
        '
        Me.txtAdress.BorderCornerSize = 2
        Me.txtAdress.BorderStyle = Renvaren.Controls.RenvarenBorderStyle.LowerBevel
        Me.txtAdress.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.txtAdress.Location = New System.Drawing.Point(9, 64)
        Me.txtAdress.Name = "txtAdress"
        Me.txtAdress.RealSelectionLength = 0
        Me.txtAdress.RealSelectionStart = 0
        Me.txtAdress.Size = New System.Drawing.Size(209, 30)
        Me.txtAdress.TabIndex = 100
        '
        'TransparentLabel1
        '
        Me.TransparentLabel1.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.TransparentLabel1.ForeColor = System.Drawing.Color.OrangeRed
        Me.TransparentLabel1.Location = New System.Drawing.Point(12, 98)
        Me.TransparentLabel1.Name = "TransparentLabel1"
        Me.TransparentLabel1.Size = New System.Drawing.Size(32, 13)
        Me.TransparentLabel1.Text = "Seriale"
        '
        'txtUID
        '
        Me.txtUID.BorderCornerSize = 2
        Me.txtUID.BorderStyle = Renvaren.Controls.RenvarenBorderStyle.LowerBevel
        Me.txtUID.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.txtUID.Location = New System.Drawing.Point(9, 114)
        Me.txtUID.Name = "txtUID"
        Me.txtUID.RealSelectionLength = 0
        Me.txtUID.RealSelectionStart = 0
        Me.txtUID.Size = New System.Drawing.Size(97, 30)
        Me.txtUID.TabIndex = 103
        '
        'TransparentLabel2
        '
        Me.TransparentLabel2.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.TransparentLabel2.ForeColor = System.Drawing.Color.OrangeRed
        Me.TransparentLabel2.Location = New System.Drawing.Point(126, 98)
        Me.TransparentLabel2.Name = "TransparentLabel2"
        Me.TransparentLabel2.Size = New System.Drawing.Size(42, 13)
        Me.TransparentLabel2.Text = "Pin Code"
        '
        'TxtUPWD
        '
        Me.TxtUPWD.BorderCornerSize = 2
        Me.TxtUPWD.BorderStyle = Renvaren.Controls.RenvarenBorderStyle.LowerBevel
        Me.TxtUPWD.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.TxtUPWD.Location = New System.Drawing.Point(123, 114)
        Me.TxtUPWD.Name = "TxtUPWD"
        Me.TxtUPWD.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TxtUPWD.RealSelectionLength = 0
        Me.TxtUPWD.RealSelectionStart = 0
        Me.TxtUPWD.Size = New System.Drawing.Size(97, 30)
        Me.TxtUPWD.TabIndex = 106
        '
        'TransparentLabel3
        '
        Me.TransparentLabel3.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.TransparentLabel3.ForeColor = System.Drawing.Color.OrangeRed
        Me.TransparentLabel3.Location = New System.Drawing.Point(15, 159)
        Me.TransparentLabel3.Name = "TransparentLabel3"
        Me.TransparentLabel3.Size = New System.Drawing.Size(39, 13)
        Me.TransparentLabel3.Text = "Site Key"
        '
        'TxtSK
        '
        Me.TxtSK.BorderCornerSize = 2
        Me.TxtSK.BorderStyle = Renvaren.Controls.RenvarenBorderStyle.LowerBevel
        Me.TxtSK.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.TxtSK.Location = New System.Drawing.Point(123, 150)
        Me.TxtSK.Name = "TxtSK"
        Me.TxtSK.RealSelectionLength = 0
        Me.TxtSK.RealSelectionStart = 0
        Me.TxtSK.Size = New System.Drawing.Size(97, 30)
        Me.TxtSK.TabIndex = 109
        '
        'fGatewayMan
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(240, 294)
        Me.ControlBox = False
        Me.Controls.Add(Me.TransparentLabel3)
        Me.Controls.Add(Me.TxtSK)
        Me.Controls.Add(Me.TransparentLabel2)
        Me.Controls.Add(Me.TxtUPWD)
        Me.Controls.Add(Me.TransparentLabel1)
        Me.Controls.Add(Me.txtUID)
        Me.Controls.Add(Me.LblRiferimento)
        Me.Controls.Add(Me.txtAdress)
        Me.Controls.Add(Me.LblHelp)
        Me.Controls.Add(Me.PctLicenza)
        Me.Controls.Add(Me.cmdSalva)
        Me.Controls.Add(Me.cmdAnnulla)
        Me.Controls.Add(Me.LblLicenza)
        Me.Name = "fGatewayMan"
        Me.Text = "Dati Generali"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LblLicenza As System.Windows.Forms.Label
    Friend WithEvents cmdSalva As Renvaren.Controls.OutlookControls.ImageButton
    Friend WithEvents cmdAnnulla As Renvaren.Controls.OutlookControls.ImageButton
    Friend WithEvents PctLicenza As System.Windows.Forms.PictureBox
    Friend WithEvents LblHelp As System.Windows.Forms.Label
    Friend WithEvents LblRiferimento As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents txtAdress As Renvaren.Controls.CommonControls.TouchTextBox
    Friend WithEvents TransparentLabel1 As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents txtUID As Renvaren.Controls.CommonControls.TouchTextBox
    Friend WithEvents TransparentLabel2 As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents TxtUPWD As Renvaren.Controls.CommonControls.TouchTextBox
    Friend WithEvents TransparentLabel3 As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents TxtSK As Renvaren.Controls.CommonControls.TouchTextBox
End Class
