<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fSincronizzazione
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

    Private mainMenu1 As System.Windows.Forms.MainMenu
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.MnuFrm = New System.Windows.Forms.MainMenu
        Me.MnuLog = New System.Windows.Forms.MenuItem
        Me.MnuOrario = New System.Windows.Forms.MenuItem
        Me.MnuInfo = New System.Windows.Forms.MenuItem
        Me.MnuPredefinito = New System.Windows.Forms.MenuItem
        Me.MnuBack = New System.Windows.Forms.MenuItem
        Me.CmbGateway = New Renvaren.Controls.AdvancedComboBox.AdvancedComboBox
        Me.LblTipo = New Renvaren.Controls.CommonControls.TransparentLabel
        Me.CmdAggiorna = New Renvaren.Controls.OutlookControls.ImageButton
        Me.CmdInizializza = New Renvaren.Controls.OutlookControls.ImageButton
        Me.LblAggiorna = New Renvaren.Controls.CommonControls.TransparentLabel
        Me.LblInizializza = New Renvaren.Controls.CommonControls.TransparentLabel
        Me.CmbGiorno = New Renvaren.Controls.AdvancedComboBox.AdvancedComboBox
        Me.Lstlog = New System.Windows.Forms.ListBox
        Me.TmrOK = New System.Windows.Forms.Timer
        Me.ChkSoloInvio = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'MnuFrm
        '
        Me.MnuFrm.MenuItems.Add(Me.MnuLog)
        Me.MnuFrm.MenuItems.Add(Me.MnuBack)
        '
        'MnuLog
        '
        Me.MnuLog.MenuItems.Add(Me.MnuOrario)
        Me.MnuLog.MenuItems.Add(Me.MnuInfo)
        Me.MnuLog.MenuItems.Add(Me.MnuPredefinito)
        Me.MnuLog.Text = "Log"
        '
        'MnuOrario
        '
        Me.MnuOrario.Text = "Verifica Orario"
        '
        'MnuInfo
        '
        Me.MnuInfo.Text = "Informazioni"
        '
        'MnuPredefinito
        '
        Me.MnuPredefinito.Text = "Imposta Predefinito"
        '
        'MnuBack
        '
        Me.MnuBack.Text = "Back"
        '
        'CmbGateway
        '
        Me.CmbGateway.BorderCornerSize = 4
        Me.CmbGateway.BorderShadow = True
        Me.CmbGateway.BorderStyle = Renvaren.Controls.RenvarenBorderStyle.Squared
        Me.CmbGateway.CancelButtonFont = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.CmbGateway.Location = New System.Drawing.Point(63, 3)
        Me.CmbGateway.Name = "CmbGateway"
        Me.CmbGateway.Size = New System.Drawing.Size(172, 29)
        Me.CmbGateway.TabIndex = 2
        '
        'LblTipo
        '
        Me.LblTipo.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.LblTipo.ForeColor = System.Drawing.Color.Black
        Me.LblTipo.Location = New System.Drawing.Point(8, 9)
        Me.LblTipo.Name = "LblTipo"
        Me.LblTipo.Size = New System.Drawing.Size(48, 13)
        Me.LblTipo.Text = "Gateway"
        '
        'CmdAggiorna
        '
        Me.CmdAggiorna.BackColor = System.Drawing.Color.SteelBlue
        Me.CmdAggiorna.BorderColor = System.Drawing.Color.MidnightBlue
        Me.CmdAggiorna.ButtonStyle = Renvaren.Controls.OutlookControls.ImageButton.ButtonType.OK
        Me.CmdAggiorna.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.CmdAggiorna.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.CmdAggiorna.Location = New System.Drawing.Point(2, 34)
        Me.CmdAggiorna.Name = "CmdAggiorna"
        Me.CmdAggiorna.Size = New System.Drawing.Size(98, 50)
        Me.CmdAggiorna.TabIndex = 90
        Me.CmdAggiorna.Text = "Aggiorna"
        '
        'CmdInizializza
        '
        Me.CmdInizializza.BackColor = System.Drawing.Color.Violet
        Me.CmdInizializza.BorderColor = System.Drawing.Color.DarkMagenta
        Me.CmdInizializza.ButtonStyle = Renvaren.Controls.OutlookControls.ImageButton.ButtonType.OK
        Me.CmdInizializza.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.CmdInizializza.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.CmdInizializza.Location = New System.Drawing.Point(1, 85)
        Me.CmdInizializza.Name = "CmdInizializza"
        Me.CmdInizializza.Size = New System.Drawing.Size(98, 96)
        Me.CmdInizializza.TabIndex = 91
        Me.CmdInizializza.Text = "Invia e " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Ricevi"
        '
        'LblAggiorna
        '
        Me.LblAggiorna.AutoSize = False
        Me.LblAggiorna.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.LblAggiorna.ForeColor = System.Drawing.Color.LightSlateGray
        Me.LblAggiorna.Location = New System.Drawing.Point(108, 38)
        Me.LblAggiorna.Name = "LblAggiorna"
        Me.LblAggiorna.Size = New System.Drawing.Size(126, 46)
        Me.LblAggiorna.Text = "Invia i dati aggiornati e richiede nuove informazioni  alla sede"
        '
        'LblInizializza
        '
        Me.LblInizializza.AutoSize = False
        Me.LblInizializza.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.LblInizializza.ForeColor = System.Drawing.Color.DarkMagenta
        Me.LblInizializza.Location = New System.Drawing.Point(106, 88)
        Me.LblInizializza.Name = "LblInizializza"
        Me.LblInizializza.Size = New System.Drawing.Size(128, 49)
        Me.LblInizializza.Text = "Invia tutti i dati e scarica i nuovi giri per il giorno:"
        '
        'CmbGiorno
        '
        Me.CmbGiorno.ArrowBoxForeColor = System.Drawing.Color.Purple
        Me.CmbGiorno.BorderColor = System.Drawing.Color.Purple
        Me.CmbGiorno.BorderCornerSize = 4
        Me.CmbGiorno.BorderShadow = True
        Me.CmbGiorno.BorderStyle = Renvaren.Controls.RenvarenBorderStyle.Squared
        Me.CmbGiorno.CancelButtonFont = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.CmbGiorno.Location = New System.Drawing.Point(102, 135)
        Me.CmbGiorno.Name = "CmbGiorno"
        Me.CmbGiorno.Size = New System.Drawing.Size(137, 26)
        Me.CmbGiorno.TabIndex = 96
        '
        'Lstlog
        '
        Me.Lstlog.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Lstlog.Location = New System.Drawing.Point(0, 183)
        Me.Lstlog.Name = "Lstlog"
        Me.Lstlog.Size = New System.Drawing.Size(240, 80)
        Me.Lstlog.TabIndex = 101
        '
        'TmrOK
        '
        Me.TmrOK.Interval = 2000
        '
        'ChkSoloInvio
        '
        Me.ChkSoloInvio.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.ChkSoloInvio.ForeColor = System.Drawing.Color.DarkMagenta
        Me.ChkSoloInvio.Location = New System.Drawing.Point(99, 164)
        Me.ChkSoloInvio.Name = "ChkSoloInvio"
        Me.ChkSoloInvio.Size = New System.Drawing.Size(138, 15)
        Me.ChkSoloInvio.TabIndex = 105
        Me.ChkSoloInvio.Text = "Invia senza ricevere"
        '
        'fSincronizzazione
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(240, 268)
        Me.ControlBox = False
        Me.Controls.Add(Me.ChkSoloInvio)
        Me.Controls.Add(Me.Lstlog)
        Me.Controls.Add(Me.CmbGiorno)
        Me.Controls.Add(Me.LblInizializza)
        Me.Controls.Add(Me.LblAggiorna)
        Me.Controls.Add(Me.CmdInizializza)
        Me.Controls.Add(Me.CmdAggiorna)
        Me.Controls.Add(Me.CmbGateway)
        Me.Controls.Add(Me.LblTipo)
        Me.Menu = Me.MnuFrm
        Me.MinimizeBox = False
        Me.Name = "fSincronizzazione"
        Me.Text = "Sincronizzazione"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CmbGateway As Renvaren.Controls.AdvancedComboBox.AdvancedComboBox
    Friend WithEvents LblTipo As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents CmdAggiorna As Renvaren.Controls.OutlookControls.ImageButton
    Friend WithEvents CmdInizializza As Renvaren.Controls.OutlookControls.ImageButton
    Friend WithEvents LblAggiorna As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents LblInizializza As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents CmbGiorno As Renvaren.Controls.AdvancedComboBox.AdvancedComboBox
    Friend WithEvents MnuLog As System.Windows.Forms.MenuItem
    Private WithEvents MnuFrm As System.Windows.Forms.MainMenu
    Friend WithEvents Lstlog As System.Windows.Forms.ListBox
    Friend WithEvents MnuBack As System.Windows.Forms.MenuItem
    Friend WithEvents TmrOK As System.Windows.Forms.Timer
    Friend WithEvents MnuOrario As System.Windows.Forms.MenuItem
    Friend WithEvents MnuInfo As System.Windows.Forms.MenuItem
    Friend WithEvents ChkSoloInvio As System.Windows.Forms.CheckBox
    Friend WithEvents MnuPredefinito As System.Windows.Forms.MenuItem
End Class
