<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fMissione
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
        Dim KeyboardLayout1 As Renvaren.Controls.Keyboard.Layout = New Renvaren.Controls.Keyboard.Layout
        Me.Key7 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.KeyDescriptor1 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.KeyDescriptor2 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.Key4 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.KeyDescriptor3 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.Key6 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.Key1 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.Key2 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.Key3 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.Key0 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.KeyClear = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.KeyOK = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.txtKMEnd = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtKMStart = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.CmbMezzo = New System.Windows.Forms.ComboBox
        Me.LblAuto = New System.Windows.Forms.Label
        Me.LblUser = New System.Windows.Forms.Label
        Me.cmdSalva = New Renvaren.Controls.OutlookControls.ImageButton
        Me.cmdAnnulla = New Renvaren.Controls.OutlookControls.ImageButton
        Me.LblInizio = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtDataStart = New System.Windows.Forms.TextBox
        Me.txtDataFine = New System.Windows.Forms.TextBox
        Me.MyNumKeyB = New Renvaren.Controls.Keyboard.CustomKeyboard
        Me.LblAggiorna = New Renvaren.Controls.CommonControls.TransparentLabel
        Me.btnFine = New Renvaren.Controls.OutlookControls.ImageButton
        Me.SuspendLayout()
        '
        'Key7
        '
        Me.Key7.Bounds = New System.Drawing.Rectangle(2, 1, 36, 34)
        Me.Key7.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.Key7.ForeColor = System.Drawing.Color.White
        Me.Key7.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.DownDiagonal)
        Me.Key7.Keys = System.Windows.Forms.Keys.D7
        Me.Key7.KeyText = "D7"
        Me.Key7.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.KeyText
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
        Me.KeyDescriptor1.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.DownDiagonal)
        Me.KeyDescriptor1.Keys = System.Windows.Forms.Keys.D8
        Me.KeyDescriptor1.KeyText = "D8"
        Me.KeyDescriptor1.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.KeyText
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
        Me.KeyDescriptor2.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.DownDiagonal)
        Me.KeyDescriptor2.Keys = System.Windows.Forms.Keys.D9
        Me.KeyDescriptor2.KeyText = "D9"
        Me.KeyDescriptor2.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.KeyText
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
        Me.Key4.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.DownDiagonal)
        Me.Key4.Keys = System.Windows.Forms.Keys.D4
        Me.Key4.KeyText = "D4"
        Me.Key4.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.KeyText
        Me.Key4.Name = Nothing
        Me.Key4.SelectedForeColor = System.Drawing.Color.White
        Me.Key4.Text = "4"
        Me.Key4.TextAlignment = Renvaren.Controls.Keyboard.Alignment.MiddleCenter
        '
        'KeyDescriptor3
        '
        Me.KeyDescriptor3.Bounds = New System.Drawing.Rectangle(40, 37, 36, 34)
        Me.KeyDescriptor3.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.KeyDescriptor3.ForeColor = System.Drawing.Color.White
        Me.KeyDescriptor3.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.DownDiagonal)
        Me.KeyDescriptor3.Keys = System.Windows.Forms.Keys.D5
        Me.KeyDescriptor3.KeyText = "D5"
        Me.KeyDescriptor3.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.KeyText
        Me.KeyDescriptor3.Name = "Key5"
        Me.KeyDescriptor3.SelectedForeColor = System.Drawing.Color.White
        Me.KeyDescriptor3.Text = "5"
        Me.KeyDescriptor3.TextAlignment = Renvaren.Controls.Keyboard.Alignment.MiddleCenter
        '
        'Key6
        '
        Me.Key6.Bounds = New System.Drawing.Rectangle(78, 37, 36, 34)
        Me.Key6.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.Key6.ForeColor = System.Drawing.Color.White
        Me.Key6.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.DownDiagonal)
        Me.Key6.Keys = System.Windows.Forms.Keys.D6
        Me.Key6.KeyText = "D6"
        Me.Key6.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.KeyText
        Me.Key6.Name = Nothing
        Me.Key6.SelectedForeColor = System.Drawing.Color.White
        Me.Key6.Text = "6"
        Me.Key6.TextAlignment = Renvaren.Controls.Keyboard.Alignment.MiddleCenter
        '
        'Key1
        '
        Me.Key1.Bounds = New System.Drawing.Rectangle(2, 73, 36, 34)
        Me.Key1.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.Key1.ForeColor = System.Drawing.Color.White
        Me.Key1.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.DownDiagonal)
        Me.Key1.Keys = System.Windows.Forms.Keys.D1
        Me.Key1.KeyText = "D1"
        Me.Key1.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.KeyText
        Me.Key1.Name = Nothing
        Me.Key1.SelectedForeColor = System.Drawing.Color.White
        Me.Key1.Text = "1"
        Me.Key1.TextAlignment = Renvaren.Controls.Keyboard.Alignment.MiddleCenter
        '
        'Key2
        '
        Me.Key2.Bounds = New System.Drawing.Rectangle(40, 73, 36, 34)
        Me.Key2.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.Key2.ForeColor = System.Drawing.Color.White
        Me.Key2.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.DownDiagonal)
        Me.Key2.Keys = System.Windows.Forms.Keys.D2
        Me.Key2.KeyText = "D2"
        Me.Key2.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.KeyText
        Me.Key2.Name = Nothing
        Me.Key2.SelectedForeColor = System.Drawing.Color.White
        Me.Key2.Text = "2"
        Me.Key2.TextAlignment = Renvaren.Controls.Keyboard.Alignment.MiddleCenter
        '
        'Key3
        '
        Me.Key3.Bounds = New System.Drawing.Rectangle(78, 73, 36, 34)
        Me.Key3.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.Key3.ForeColor = System.Drawing.Color.White
        Me.Key3.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.DownDiagonal)
        Me.Key3.Keys = System.Windows.Forms.Keys.D3
        Me.Key3.KeyText = "D3"
        Me.Key3.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.KeyText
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
        Me.Key0.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.DownDiagonal)
        Me.Key0.Keys = System.Windows.Forms.Keys.D0
        Me.Key0.KeyText = "D0"
        Me.Key0.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.KeyText
        Me.Key0.Name = Nothing
        Me.Key0.SelectedForeColor = System.Drawing.Color.White
        Me.Key0.Text = "0"
        Me.Key0.TextAlignment = Renvaren.Controls.Keyboard.Alignment.MiddleCenter
        '
        'KeyClear
        '
        Me.KeyClear.BorderColor = System.Drawing.Color.Brown
        Me.KeyClear.Bounds = New System.Drawing.Rectangle(117, 1, 38, 34)
        Me.KeyClear.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.KeyClear.ForeColor = System.Drawing.Color.White
        Me.KeyClear.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.LightCoral, System.Drawing.Color.Brown, Renvaren.Controls.Keyboard.FillDirection.DownDiagonal)
        Me.KeyClear.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.NoValue
        Me.KeyClear.Name = Nothing
        Me.KeyClear.SelectedForeColor = System.Drawing.Color.White
        Me.KeyClear.Text = "C"
        Me.KeyClear.TextAlignment = Renvaren.Controls.Keyboard.Alignment.MiddleCenter
        '
        'KeyOK
        '
        Me.KeyOK.BorderColor = System.Drawing.Color.Green
        Me.KeyOK.Bounds = New System.Drawing.Rectangle(117, 37, 38, 34)
        Me.KeyOK.Font = New System.Drawing.Font("Tahoma", 13.0!, System.Drawing.FontStyle.Bold)
        Me.KeyOK.ForeColor = System.Drawing.Color.White
        Me.KeyOK.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.LightGreen, System.Drawing.Color.DarkGreen, Renvaren.Controls.Keyboard.FillDirection.DownDiagonal)
        Me.KeyOK.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.NoValue
        Me.KeyOK.Name = Nothing
        Me.KeyOK.SelectedForeColor = System.Drawing.Color.White
        Me.KeyOK.Text = "OK"
        Me.KeyOK.TextAlignment = Renvaren.Controls.Keyboard.Alignment.MiddleCenter
        '
        'txtKMEnd
        '
        Me.txtKMEnd.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular)
        Me.txtKMEnd.Location = New System.Drawing.Point(139, 82)
        Me.txtKMEnd.Name = "txtKMEnd"
        Me.txtKMEnd.Size = New System.Drawing.Size(86, 26)
        Me.txtKMEnd.TabIndex = 78
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.Label2.ForeColor = System.Drawing.Color.OrangeRed
        Me.Label2.Location = New System.Drawing.Point(139, 68)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(98, 19)
        Me.Label2.Text = "KM Finali"
        '
        'txtKMStart
        '
        Me.txtKMStart.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular)
        Me.txtKMStart.Location = New System.Drawing.Point(4, 82)
        Me.txtKMStart.Name = "txtKMStart"
        Me.txtKMStart.Size = New System.Drawing.Size(86, 26)
        Me.txtKMStart.TabIndex = 77
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label1.ForeColor = System.Drawing.Color.OrangeRed
        Me.Label1.Location = New System.Drawing.Point(3, 67)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(98, 19)
        Me.Label1.Text = "KM Iniziali"
        '
        'CmbMezzo
        '
        Me.CmbMezzo.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular)
        Me.CmbMezzo.Location = New System.Drawing.Point(83, 35)
        Me.CmbMezzo.Name = "CmbMezzo"
        Me.CmbMezzo.Size = New System.Drawing.Size(144, 27)
        Me.CmbMezzo.TabIndex = 76
        '
        'LblAuto
        '
        Me.LblAuto.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.LblAuto.ForeColor = System.Drawing.Color.OrangeRed
        Me.LblAuto.Location = New System.Drawing.Point(3, 41)
        Me.LblAuto.Name = "LblAuto"
        Me.LblAuto.Size = New System.Drawing.Size(138, 19)
        Me.LblAuto.Text = "AUTOMEZZO"
        '
        'LblUser
        '
        Me.LblUser.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.LblUser.ForeColor = System.Drawing.Color.Coral
        Me.LblUser.Location = New System.Drawing.Point(8, 8)
        Me.LblUser.Name = "LblUser"
        Me.LblUser.Size = New System.Drawing.Size(221, 19)
        '
        'cmdSalva
        '
        Me.cmdSalva.BackColor = System.Drawing.Color.SeaGreen
        Me.cmdSalva.BorderColor = System.Drawing.Color.DarkGreen
        Me.cmdSalva.ButtonStyle = Renvaren.Controls.OutlookControls.ImageButton.ButtonType.Solid
        Me.cmdSalva.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.cmdSalva.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.cmdSalva.Location = New System.Drawing.Point(135, 253)
        Me.cmdSalva.Name = "cmdSalva"
        Me.cmdSalva.Size = New System.Drawing.Size(94, 38)
        Me.cmdSalva.TabIndex = 93
        Me.cmdSalva.Text = "Conferma"
        '
        'cmdAnnulla
        '
        Me.cmdAnnulla.BackColor = System.Drawing.Color.OrangeRed
        Me.cmdAnnulla.ButtonStyle = Renvaren.Controls.OutlookControls.ImageButton.ButtonType.Solid
        Me.cmdAnnulla.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.cmdAnnulla.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.cmdAnnulla.Location = New System.Drawing.Point(12, 253)
        Me.cmdAnnulla.Name = "cmdAnnulla"
        Me.cmdAnnulla.Size = New System.Drawing.Size(105, 38)
        Me.cmdAnnulla.TabIndex = 92
        Me.cmdAnnulla.Text = "Annulla"
        '
        'LblInizio
        '
        Me.LblInizio.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.LblInizio.ForeColor = System.Drawing.Color.OrangeRed
        Me.LblInizio.Location = New System.Drawing.Point(8, 120)
        Me.LblInizio.Name = "LblInizio"
        Me.LblInizio.Size = New System.Drawing.Size(98, 19)
        Me.LblInizio.Text = "Data Ora inizio"
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label3.ForeColor = System.Drawing.Color.OrangeRed
        Me.Label3.Location = New System.Drawing.Point(7, 152)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(98, 19)
        Me.Label3.Text = "Data Ora fine"
        '
        'txtDataStart
        '
        Me.txtDataStart.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular)
        Me.txtDataStart.Location = New System.Drawing.Point(87, 115)
        Me.txtDataStart.Name = "txtDataStart"
        Me.txtDataStart.ReadOnly = True
        Me.txtDataStart.Size = New System.Drawing.Size(146, 24)
        Me.txtDataStart.TabIndex = 98
        '
        'txtDataFine
        '
        Me.txtDataFine.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular)
        Me.txtDataFine.Location = New System.Drawing.Point(87, 144)
        Me.txtDataFine.Name = "txtDataFine"
        Me.txtDataFine.ReadOnly = True
        Me.txtDataFine.Size = New System.Drawing.Size(146, 24)
        Me.txtDataFine.TabIndex = 99
        '
        'MyNumKeyB
        '
        Me.MyNumKeyB.AutoScroll = True
        Me.MyNumKeyB.BackColor = System.Drawing.Color.Silver
        Me.MyNumKeyB.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.MyNumKeyB.DebugMode = True
        KeyboardLayout1.Height = 112
        KeyboardLayout1.KeyDescriptors.Add(Me.Key7)
        KeyboardLayout1.KeyDescriptors.Add(Me.KeyDescriptor1)
        KeyboardLayout1.KeyDescriptors.Add(Me.KeyDescriptor2)
        KeyboardLayout1.KeyDescriptors.Add(Me.Key4)
        KeyboardLayout1.KeyDescriptors.Add(Me.KeyDescriptor3)
        KeyboardLayout1.KeyDescriptors.Add(Me.Key6)
        KeyboardLayout1.KeyDescriptors.Add(Me.Key1)
        KeyboardLayout1.KeyDescriptors.Add(Me.Key2)
        KeyboardLayout1.KeyDescriptors.Add(Me.Key3)
        KeyboardLayout1.KeyDescriptors.Add(Me.Key0)
        KeyboardLayout1.KeyDescriptors.Add(Me.KeyClear)
        KeyboardLayout1.KeyDescriptors.Add(Me.KeyOK)
        KeyboardLayout1.Name = "Numeri"
        KeyboardLayout1.UseSkin = Renvaren.Controls.Keyboard.SkinType.Silver
        KeyboardLayout1.Width = 160
        Me.MyNumKeyB.KeyboardLayouts.Add(KeyboardLayout1)
        Me.MyNumKeyB.Location = New System.Drawing.Point(12, 41)
        Me.MyNumKeyB.Name = "MyNumKeyB"
        Me.MyNumKeyB.Size = New System.Drawing.Size(160, 112)
        Me.MyNumKeyB.Visible = False
        '
        'LblAggiorna
        '
        Me.LblAggiorna.AutoSize = False
        Me.LblAggiorna.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.LblAggiorna.ForeColor = System.Drawing.Color.LightSlateGray
        Me.LblAggiorna.Location = New System.Drawing.Point(12, 171)
        Me.LblAggiorna.Name = "LblAggiorna"
        Me.LblAggiorna.Size = New System.Drawing.Size(212, 46)
        Me.LblAggiorna.Text = "Completa il foglio missione indicando il mezzo e i KM finali al momento del termin" & _
            "e del turno di lavoro"
        '
        'btnFine
        '
        Me.btnFine.BackColor = System.Drawing.Color.SteelBlue
        Me.btnFine.ButtonStyle = Renvaren.Controls.OutlookControls.ImageButton.ButtonType.Solid
        Me.btnFine.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnFine.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.btnFine.Location = New System.Drawing.Point(12, 213)
        Me.btnFine.Name = "btnFine"
        Me.btnFine.Size = New System.Drawing.Size(212, 38)
        Me.btnFine.TabIndex = 113
        Me.btnFine.Text = "Aggiorna orario finale"
        '
        'fMissione
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(240, 294)
        Me.ControlBox = False
        Me.Controls.Add(Me.MyNumKeyB)
        Me.Controls.Add(Me.btnFine)
        Me.Controls.Add(Me.LblAggiorna)
        Me.Controls.Add(Me.txtDataFine)
        Me.Controls.Add(Me.txtDataStart)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.LblInizio)
        Me.Controls.Add(Me.cmdSalva)
        Me.Controls.Add(Me.cmdAnnulla)
        Me.Controls.Add(Me.LblUser)
        Me.Controls.Add(Me.txtKMEnd)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtKMStart)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.CmbMezzo)
        Me.Controls.Add(Me.LblAuto)
        Me.Name = "fMissione"
        Me.Text = "Foglio Missione"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents txtKMEnd As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtKMStart As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents CmbMezzo As System.Windows.Forms.ComboBox
    Friend WithEvents LblAuto As System.Windows.Forms.Label
    Friend WithEvents LblUser As System.Windows.Forms.Label
    Friend WithEvents cmdSalva As Renvaren.Controls.OutlookControls.ImageButton
    Friend WithEvents cmdAnnulla As Renvaren.Controls.OutlookControls.ImageButton
    Friend WithEvents LblInizio As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtDataStart As System.Windows.Forms.TextBox
    Friend WithEvents txtDataFine As System.Windows.Forms.TextBox
    Friend WithEvents MyNumKeyB As Renvaren.Controls.Keyboard.CustomKeyboard
    Friend WithEvents Key7 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents KeyDescriptor1 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents KeyDescriptor2 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents Key4 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents KeyDescriptor3 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents Key6 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents Key1 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents Key2 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents Key3 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents Key0 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents KeyClear As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents KeyOK As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents LblAggiorna As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents btnFine As Renvaren.Controls.OutlookControls.ImageButton
End Class
