<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fLogin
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
        Dim Numeri As Renvaren.Controls.Keyboard.Layout = New Renvaren.Controls.Keyboard.Layout
        Me.Key7 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.KeyDescriptor1 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.KeyDescriptor2 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.Key4 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.Key5 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.Key6 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.KeyDescriptor3 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.KeyDescriptor4 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.Key3 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.Key0 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.KeyDescriptor5 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.KeyOK = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.CmbMezzo = New System.Windows.Forms.ComboBox
        Me.LblAuto = New System.Windows.Forms.Label
        Me.LblCopy = New System.Windows.Forms.Label
        Me.TxtPin = New System.Windows.Forms.TextBox
        Me.LblCodice = New System.Windows.Forms.Label
        Me.Pctlogo = New System.Windows.Forms.PictureBox
        Me.CmbUtenti = New System.Windows.Forms.ComboBox
        Me.Lbl = New System.Windows.Forms.Label
        Me.MyInput = New Microsoft.WindowsCE.Forms.InputPanel
        Me.cmdLogin = New Renvaren.Controls.OutlookControls.ImageButton
        Me.cmdUscita = New Renvaren.Controls.OutlookControls.ImageButton
        Me.cmdUpdate = New Renvaren.Controls.OutlookControls.ImageButton
        Me.MyNumKeyB = New Renvaren.Controls.Keyboard.CustomKeyboard
        Me.CmdInfoPwd = New Renvaren.Controls.OutlookControls.ImageButton
        Me.txtKMStart = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtKMEnd = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.MnuOpzioniP = New System.Windows.Forms.ContextMenu
        Me.MnuResetGiroP = New System.Windows.Forms.MenuItem
        Me.MnuResetLicenzaP = New System.Windows.Forms.MenuItem
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.MnuAggiornaLicenza = New System.Windows.Forms.MenuItem
        Me.btnOpzioni = New Renvaren.Controls.OutlookControls.ImageButton
        Me.tmrClear = New System.Windows.Forms.Timer
        Me.LblError = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'Key7
        '
        Me.Key7.Bounds = New System.Drawing.Rectangle(2, 1, 36, 34)
        Me.Key7.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.Key7.ForeColor = System.Drawing.Color.White
        Me.Key7.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.TopBottom)
        Me.Key7.Keys = System.Windows.Forms.Keys.D7
        Me.Key7.KeyText = "D7"
        Me.Key7.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.KeyEventArgs
        Me.Key7.Name = Nothing
        Me.Key7.SelectedForeColor = System.Drawing.Color.White
        Me.Key7.Text = "7"
        Me.Key7.TextAlignment = Renvaren.Controls.Keyboard.Alignment.MiddleCenter
        '
        'KeyDescriptor1
        '
        Me.KeyDescriptor1.Bounds = New System.Drawing.Rectangle(40, 1, 36, 34)
        Me.KeyDescriptor1.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.KeyDescriptor1.ForeColor = System.Drawing.Color.White
        Me.KeyDescriptor1.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.TopBottom)
        Me.KeyDescriptor1.Keys = System.Windows.Forms.Keys.D8
        Me.KeyDescriptor1.KeyText = "D8"
        Me.KeyDescriptor1.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.KeyEventArgs
        Me.KeyDescriptor1.Name = "Key8"
        Me.KeyDescriptor1.SelectedForeColor = System.Drawing.Color.White
        Me.KeyDescriptor1.Text = "8"
        Me.KeyDescriptor1.TextAlignment = Renvaren.Controls.Keyboard.Alignment.MiddleCenter
        '
        'KeyDescriptor2
        '
        Me.KeyDescriptor2.Bounds = New System.Drawing.Rectangle(78, 1, 36, 34)
        Me.KeyDescriptor2.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.KeyDescriptor2.ForeColor = System.Drawing.Color.White
        Me.KeyDescriptor2.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.TopBottom)
        Me.KeyDescriptor2.Keys = System.Windows.Forms.Keys.D9
        Me.KeyDescriptor2.KeyText = "D9"
        Me.KeyDescriptor2.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.KeyEventArgs
        Me.KeyDescriptor2.Name = "Key9"
        Me.KeyDescriptor2.SelectedForeColor = System.Drawing.Color.White
        Me.KeyDescriptor2.Text = "9"
        Me.KeyDescriptor2.TextAlignment = Renvaren.Controls.Keyboard.Alignment.MiddleCenter
        '
        'Key4
        '
        Me.Key4.Bounds = New System.Drawing.Rectangle(2, 37, 36, 34)
        Me.Key4.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.Key4.ForeColor = System.Drawing.Color.White
        Me.Key4.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.TopBottom)
        Me.Key4.Keys = System.Windows.Forms.Keys.D4
        Me.Key4.KeyText = "D4"
        Me.Key4.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.KeyEventArgs
        Me.Key4.Name = Nothing
        Me.Key4.SelectedForeColor = System.Drawing.Color.White
        Me.Key4.Text = "4"
        Me.Key4.TextAlignment = Renvaren.Controls.Keyboard.Alignment.MiddleCenter
        '
        'Key5
        '
        Me.Key5.Bounds = New System.Drawing.Rectangle(40, 37, 36, 34)
        Me.Key5.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.Key5.ForeColor = System.Drawing.Color.White
        Me.Key5.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.TopBottom)
        Me.Key5.Keys = System.Windows.Forms.Keys.D5
        Me.Key5.KeyText = "D5"
        Me.Key5.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.KeyEventArgs
        Me.Key5.Name = Nothing
        Me.Key5.SelectedForeColor = System.Drawing.Color.White
        Me.Key5.Text = "5"
        Me.Key5.TextAlignment = Renvaren.Controls.Keyboard.Alignment.MiddleCenter
        '
        'Key6
        '
        Me.Key6.Bounds = New System.Drawing.Rectangle(78, 37, 36, 34)
        Me.Key6.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.Key6.ForeColor = System.Drawing.Color.White
        Me.Key6.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.TopBottom)
        Me.Key6.Keys = System.Windows.Forms.Keys.D6
        Me.Key6.KeyText = "D6"
        Me.Key6.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.KeyEventArgs
        Me.Key6.Name = Nothing
        Me.Key6.SelectedForeColor = System.Drawing.Color.White
        Me.Key6.Text = "6"
        Me.Key6.TextAlignment = Renvaren.Controls.Keyboard.Alignment.MiddleCenter
        '
        'KeyDescriptor3
        '
        Me.KeyDescriptor3.Bounds = New System.Drawing.Rectangle(2, 73, 36, 34)
        Me.KeyDescriptor3.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.KeyDescriptor3.ForeColor = System.Drawing.Color.White
        Me.KeyDescriptor3.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.TopBottom)
        Me.KeyDescriptor3.Keys = System.Windows.Forms.Keys.D1
        Me.KeyDescriptor3.KeyText = "D1"
        Me.KeyDescriptor3.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.KeyEventArgs
        Me.KeyDescriptor3.Name = "Key1"
        Me.KeyDescriptor3.SelectedForeColor = System.Drawing.Color.White
        Me.KeyDescriptor3.Text = "1"
        Me.KeyDescriptor3.TextAlignment = Renvaren.Controls.Keyboard.Alignment.MiddleCenter
        '
        'KeyDescriptor4
        '
        Me.KeyDescriptor4.Bounds = New System.Drawing.Rectangle(40, 73, 36, 34)
        Me.KeyDescriptor4.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.KeyDescriptor4.ForeColor = System.Drawing.Color.White
        Me.KeyDescriptor4.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.TopBottom)
        Me.KeyDescriptor4.Keys = System.Windows.Forms.Keys.D2
        Me.KeyDescriptor4.KeyText = "D2"
        Me.KeyDescriptor4.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.KeyEventArgs
        Me.KeyDescriptor4.Name = "Key2"
        Me.KeyDescriptor4.SelectedForeColor = System.Drawing.Color.White
        Me.KeyDescriptor4.Text = "2"
        Me.KeyDescriptor4.TextAlignment = Renvaren.Controls.Keyboard.Alignment.MiddleCenter
        '
        'Key3
        '
        Me.Key3.Bounds = New System.Drawing.Rectangle(78, 73, 36, 34)
        Me.Key3.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.Key3.ForeColor = System.Drawing.Color.White
        Me.Key3.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.TopBottom)
        Me.Key3.Keys = System.Windows.Forms.Keys.D3
        Me.Key3.KeyText = "D3"
        Me.Key3.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.KeyEventArgs
        Me.Key3.Name = Nothing
        Me.Key3.SelectedForeColor = System.Drawing.Color.White
        Me.Key3.Text = "3"
        Me.Key3.TextAlignment = Renvaren.Controls.Keyboard.Alignment.MiddleCenter
        '
        'Key0
        '
        Me.Key0.Bounds = New System.Drawing.Rectangle(117, 73, 38, 34)
        Me.Key0.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.Key0.ForeColor = System.Drawing.Color.White
        Me.Key0.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.TopBottom)
        Me.Key0.Keys = System.Windows.Forms.Keys.D0
        Me.Key0.KeyText = "D0"
        Me.Key0.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.KeyEventArgs
        Me.Key0.Name = Nothing
        Me.Key0.SelectedForeColor = System.Drawing.Color.White
        Me.Key0.Text = "0"
        Me.Key0.TextAlignment = Renvaren.Controls.Keyboard.Alignment.MiddleCenter
        '
        'KeyDescriptor5
        '
        Me.KeyDescriptor5.BorderColor = System.Drawing.Color.Brown
        Me.KeyDescriptor5.Bounds = New System.Drawing.Rectangle(117, 1, 38, 34)
        Me.KeyDescriptor5.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.KeyDescriptor5.ForeColor = System.Drawing.Color.White
        Me.KeyDescriptor5.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.LightCoral, System.Drawing.Color.Brown, Renvaren.Controls.Keyboard.FillDirection.TopBottom)
        Me.KeyDescriptor5.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.CustomKey
        Me.KeyDescriptor5.Name = "KeyClear"
        Me.KeyDescriptor5.SelectedForeColor = System.Drawing.Color.White
        Me.KeyDescriptor5.Text = "C"
        Me.KeyDescriptor5.TextAlignment = Renvaren.Controls.Keyboard.Alignment.MiddleCenter
        '
        'KeyOK
        '
        Me.KeyOK.BorderColor = System.Drawing.Color.Green
        Me.KeyOK.Bounds = New System.Drawing.Rectangle(117, 37, 38, 34)
        Me.KeyOK.Font = New System.Drawing.Font("Tahoma", 13.0!, System.Drawing.FontStyle.Bold)
        Me.KeyOK.ForeColor = System.Drawing.Color.White
        Me.KeyOK.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.LightGreen, System.Drawing.Color.DarkGreen, Renvaren.Controls.Keyboard.FillDirection.TopBottom)
        Me.KeyOK.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.CustomKey
        Me.KeyOK.Name = Nothing
        Me.KeyOK.SelectedForeColor = System.Drawing.Color.White
        Me.KeyOK.Text = "OK"
        Me.KeyOK.TextAlignment = Renvaren.Controls.Keyboard.Alignment.MiddleCenter
        '
        'CmbMezzo
        '
        Me.CmbMezzo.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular)
        Me.CmbMezzo.Location = New System.Drawing.Point(88, 77)
        Me.CmbMezzo.Name = "CmbMezzo"
        Me.CmbMezzo.Size = New System.Drawing.Size(144, 27)
        Me.CmbMezzo.TabIndex = 38
        '
        'LblAuto
        '
        Me.LblAuto.BackColor = System.Drawing.Color.White
        Me.LblAuto.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.LblAuto.ForeColor = System.Drawing.Color.MidnightBlue
        Me.LblAuto.Location = New System.Drawing.Point(10, 81)
        Me.LblAuto.Name = "LblAuto"
        Me.LblAuto.Size = New System.Drawing.Size(138, 19)
        Me.LblAuto.Text = "AUTOMEZZO"
        '
        'LblCopy
        '
        Me.LblCopy.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Italic)
        Me.LblCopy.ForeColor = System.Drawing.Color.DimGray
        Me.LblCopy.Location = New System.Drawing.Point(11, 302)
        Me.LblCopy.Name = "LblCopy"
        Me.LblCopy.Size = New System.Drawing.Size(222, 16)
        Me.LblCopy.Text = "UTENTE"
        '
        'TxtPin
        '
        Me.TxtPin.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Regular)
        Me.TxtPin.Location = New System.Drawing.Point(10, 165)
        Me.TxtPin.Name = "TxtPin"
        Me.TxtPin.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TxtPin.Size = New System.Drawing.Size(124, 32)
        Me.TxtPin.TabIndex = 37
        '
        'LblCodice
        '
        Me.LblCodice.BackColor = System.Drawing.Color.White
        Me.LblCodice.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.LblCodice.ForeColor = System.Drawing.Color.MidnightBlue
        Me.LblCodice.Location = New System.Drawing.Point(10, 151)
        Me.LblCodice.Name = "LblCodice"
        Me.LblCodice.Size = New System.Drawing.Size(98, 19)
        Me.LblCodice.Text = "CODICE PIN"
        '
        'Pctlogo
        '
        Me.Pctlogo.BackColor = System.Drawing.Color.White
        Me.Pctlogo.Location = New System.Drawing.Point(88, 3)
        Me.Pctlogo.Name = "Pctlogo"
        Me.Pctlogo.Size = New System.Drawing.Size(146, 39)
        Me.Pctlogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'CmbUtenti
        '
        Me.CmbUtenti.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular)
        Me.CmbUtenti.Location = New System.Drawing.Point(10, 44)
        Me.CmbUtenti.Name = "CmbUtenti"
        Me.CmbUtenti.Size = New System.Drawing.Size(222, 27)
        Me.CmbUtenti.TabIndex = 36
        '
        'Lbl
        '
        Me.Lbl.BackColor = System.Drawing.Color.White
        Me.Lbl.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.Lbl.ForeColor = System.Drawing.Color.SaddleBrown
        Me.Lbl.Location = New System.Drawing.Point(10, 30)
        Me.Lbl.Name = "Lbl"
        Me.Lbl.Size = New System.Drawing.Size(138, 19)
        Me.Lbl.Text = "UTENTE"
        '
        'cmdLogin
        '
        Me.cmdLogin.BackColor = System.Drawing.Color.OrangeRed
        Me.cmdLogin.BorderColor = System.Drawing.Color.OrangeRed
        Me.cmdLogin.ButtonStyle = Renvaren.Controls.OutlookControls.ImageButton.ButtonType.FadeText
        Me.cmdLogin.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.cmdLogin.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.cmdLogin.Location = New System.Drawing.Point(135, 162)
        Me.cmdLogin.Name = "cmdLogin"
        Me.cmdLogin.Size = New System.Drawing.Size(69, 38)
        Me.cmdLogin.TabIndex = 45
        Me.cmdLogin.Text = "Accedi"
        '
        'cmdUscita
        '
        Me.cmdUscita.BackColor = System.Drawing.Color.OrangeRed
        Me.cmdUscita.ButtonStyle = Renvaren.Controls.OutlookControls.ImageButton.ButtonType.FadeText
        Me.cmdUscita.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.cmdUscita.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.cmdUscita.Location = New System.Drawing.Point(6, 201)
        Me.cmdUscita.Name = "cmdUscita"
        Me.cmdUscita.Size = New System.Drawing.Size(70, 38)
        Me.cmdUscita.TabIndex = 54
        Me.cmdUscita.Text = "Uscita"
        '
        'cmdUpdate
        '
        Me.cmdUpdate.BackColor = System.Drawing.Color.SteelBlue
        Me.cmdUpdate.BorderColor = System.Drawing.Color.Navy
        Me.cmdUpdate.ButtonStyle = Renvaren.Controls.OutlookControls.ImageButton.ButtonType.FadeText
        Me.cmdUpdate.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.cmdUpdate.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.cmdUpdate.Location = New System.Drawing.Point(76, 201)
        Me.cmdUpdate.Name = "cmdUpdate"
        Me.cmdUpdate.Size = New System.Drawing.Size(96, 38)
        Me.cmdUpdate.TabIndex = 55
        Me.cmdUpdate.Text = "Liveupdate"
        '
        'MyNumKeyB
        '
        Me.MyNumKeyB.AutoScroll = True
        Me.MyNumKeyB.BackColor = System.Drawing.Color.Silver
        Me.MyNumKeyB.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.MyNumKeyB.DebugMode = True
        Numeri.Height = 112
        Numeri.KeyDescriptors.Add(Me.Key7)
        Numeri.KeyDescriptors.Add(Me.KeyDescriptor1)
        Numeri.KeyDescriptors.Add(Me.KeyDescriptor2)
        Numeri.KeyDescriptors.Add(Me.Key4)
        Numeri.KeyDescriptors.Add(Me.Key5)
        Numeri.KeyDescriptors.Add(Me.Key6)
        Numeri.KeyDescriptors.Add(Me.KeyDescriptor3)
        Numeri.KeyDescriptors.Add(Me.KeyDescriptor4)
        Numeri.KeyDescriptors.Add(Me.Key3)
        Numeri.KeyDescriptors.Add(Me.Key0)
        Numeri.KeyDescriptors.Add(Me.KeyDescriptor5)
        Numeri.KeyDescriptors.Add(Me.KeyOK)
        Numeri.Name = "Numeri"
        Numeri.UseSkin = Renvaren.Controls.Keyboard.SkinType.Desktop
        Numeri.Width = 160
        Me.MyNumKeyB.KeyboardLayouts.Add(Numeri)
        Me.MyNumKeyB.Location = New System.Drawing.Point(35, 187)
        Me.MyNumKeyB.Name = "MyNumKeyB"
        Me.MyNumKeyB.Size = New System.Drawing.Size(160, 112)
        Me.MyNumKeyB.Visible = False
        '
        'CmdInfoPwd
        '
        Me.CmdInfoPwd.BackColor = System.Drawing.Color.OrangeRed
        Me.CmdInfoPwd.BorderColor = System.Drawing.Color.OrangeRed
        Me.CmdInfoPwd.ButtonStyle = Renvaren.Controls.OutlookControls.ImageButton.ButtonType.FadeText
        Me.CmdInfoPwd.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.CmdInfoPwd.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.CmdInfoPwd.Location = New System.Drawing.Point(201, 162)
        Me.CmdInfoPwd.Name = "CmdInfoPwd"
        Me.CmdInfoPwd.Size = New System.Drawing.Size(32, 38)
        Me.CmdInfoPwd.TabIndex = 61
        Me.CmdInfoPwd.Text = "?"
        '
        'txtKMStart
        '
        Me.txtKMStart.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular)
        Me.txtKMStart.Location = New System.Drawing.Point(11, 120)
        Me.txtKMStart.Name = "txtKMStart"
        Me.txtKMStart.Size = New System.Drawing.Size(86, 26)
        Me.txtKMStart.TabIndex = 69
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.White
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label1.ForeColor = System.Drawing.Color.MidnightBlue
        Me.Label1.Location = New System.Drawing.Point(10, 105)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(98, 19)
        Me.Label1.Text = "KM Iniziali"
        '
        'txtKMEnd
        '
        Me.txtKMEnd.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular)
        Me.txtKMEnd.Location = New System.Drawing.Point(146, 120)
        Me.txtKMEnd.Name = "txtKMEnd"
        Me.txtKMEnd.Size = New System.Drawing.Size(86, 26)
        Me.txtKMEnd.TabIndex = 72
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.White
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label2.ForeColor = System.Drawing.Color.MidnightBlue
        Me.Label2.Location = New System.Drawing.Point(146, 106)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(98, 19)
        Me.Label2.Text = "KM Finali"
        '
        'MnuOpzioniP
        '
        Me.MnuOpzioniP.MenuItems.Add(Me.MnuResetGiroP)
        Me.MnuOpzioniP.MenuItems.Add(Me.MnuResetLicenzaP)
        Me.MnuOpzioniP.MenuItems.Add(Me.MenuItem1)
        Me.MnuOpzioniP.MenuItems.Add(Me.MnuAggiornaLicenza)
        '
        'MnuResetGiroP
        '
        Me.MnuResetGiroP.Text = "Reset Giro"
        '
        'MnuResetLicenzaP
        '
        Me.MnuResetLicenzaP.Text = "Reset Licenza"
        '
        'MenuItem1
        '
        Me.MenuItem1.Text = "-"
        '
        'MnuAggiornaLicenza
        '
        Me.MnuAggiornaLicenza.Text = "Aggiorna Licenza"
        '
        'btnOpzioni
        '
        Me.btnOpzioni.BackColor = System.Drawing.Color.Crimson
        Me.btnOpzioni.BorderColor = System.Drawing.Color.Red
        Me.btnOpzioni.ButtonStyle = Renvaren.Controls.OutlookControls.ImageButton.ButtonType.FadeText
        Me.btnOpzioni.ContextMenu = Me.MnuOpzioniP
        Me.btnOpzioni.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnOpzioni.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.btnOpzioni.Location = New System.Drawing.Point(174, 201)
        Me.btnOpzioni.Name = "btnOpzioni"
        Me.btnOpzioni.Size = New System.Drawing.Size(67, 38)
        Me.btnOpzioni.TabIndex = 80
        Me.btnOpzioni.Text = "Opzioni"
        '
        'tmrClear
        '
        Me.tmrClear.Interval = 1000
        '
        'LblError
        '
        Me.LblError.BackColor = System.Drawing.Color.White
        Me.LblError.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.LblError.ForeColor = System.Drawing.Color.Red
        Me.LblError.Location = New System.Drawing.Point(6, 240)
        Me.LblError.Name = "LblError"
        Me.LblError.Size = New System.Drawing.Size(238, 60)
        Me.LblError.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.LblError.Visible = False
        '
        'fLogin
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(259, 339)
        Me.ControlBox = False
        Me.Controls.Add(Me.MyNumKeyB)
        Me.Controls.Add(Me.LblError)
        Me.Controls.Add(Me.btnOpzioni)
        Me.Controls.Add(Me.txtKMEnd)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtKMStart)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.CmdInfoPwd)
        Me.Controls.Add(Me.cmdUpdate)
        Me.Controls.Add(Me.cmdUscita)
        Me.Controls.Add(Me.cmdLogin)
        Me.Controls.Add(Me.CmbMezzo)
        Me.Controls.Add(Me.LblAuto)
        Me.Controls.Add(Me.LblCopy)
        Me.Controls.Add(Me.TxtPin)
        Me.Controls.Add(Me.LblCodice)
        Me.Controls.Add(Me.Pctlogo)
        Me.Controls.Add(Me.CmbUtenti)
        Me.Controls.Add(Me.Lbl)
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Name = "fLogin"
        Me.Text = "Accesso al sistema"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CmbMezzo As System.Windows.Forms.ComboBox
    Friend WithEvents LblAuto As System.Windows.Forms.Label
    Friend WithEvents LblCopy As System.Windows.Forms.Label
    Friend WithEvents TxtPin As System.Windows.Forms.TextBox
    Friend WithEvents LblCodice As System.Windows.Forms.Label
    Friend WithEvents Pctlogo As System.Windows.Forms.PictureBox
    Friend WithEvents CmbUtenti As System.Windows.Forms.ComboBox
    Friend WithEvents Lbl As System.Windows.Forms.Label
    Friend WithEvents MyInput As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents cmdLogin As Renvaren.Controls.OutlookControls.ImageButton
    Friend WithEvents cmdUscita As Renvaren.Controls.OutlookControls.ImageButton
    Friend WithEvents cmdUpdate As Renvaren.Controls.OutlookControls.ImageButton
    Friend WithEvents MyNumKeyB As Renvaren.Controls.Keyboard.CustomKeyboard
    Friend WithEvents Key7 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents KeyDescriptor1 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents KeyDescriptor2 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents Key4 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents Key5 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents Key6 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents KeyDescriptor3 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents KeyDescriptor4 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents Key3 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents Key0 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents KeyDescriptor5 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents KeyOK As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents CmdInfoPwd As Renvaren.Controls.OutlookControls.ImageButton
    Friend WithEvents txtKMStart As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtKMEnd As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents MnuOpzioniP As System.Windows.Forms.ContextMenu
    Friend WithEvents MnuResetGiroP As System.Windows.Forms.MenuItem
    Friend WithEvents MnuResetLicenzaP As System.Windows.Forms.MenuItem
    Friend WithEvents btnOpzioni As Renvaren.Controls.OutlookControls.ImageButton
    Friend WithEvents tmrClear As System.Windows.Forms.Timer
    Friend WithEvents LblError As System.Windows.Forms.Label
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MnuAggiornaLicenza As System.Windows.Forms.MenuItem
End Class
