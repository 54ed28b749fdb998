<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dtlIncasso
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dtlIncasso))
        Dim Layout1 As Renvaren.Controls.Keyboard.Layout = New Renvaren.Controls.Keyboard.Layout
        Me.Key7 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.Key8 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.Key9 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.KeyDescriptor1 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.Key4 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.Key5 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.Key6 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.KeyDescriptor2 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.KeyDescriptor3 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.KeyDescriptor4 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.KeyDescriptor5 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.KeyDescriptor6 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.KeyPunto = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.KeyDescriptor7 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.txteffettivo = New Renvaren.Controls.CommonControls.TouchTextBox
        Me.TouchTextBoxButton1 = New Renvaren.Controls.CommonControls.TouchTextBoxButton
        Me.LblScarto = New Renvaren.Controls.CommonControls.TransparentLabel
        Me.TransparentLabel1 = New Renvaren.Controls.CommonControls.TransparentLabel
        Me.LblTipo = New Renvaren.Controls.CommonControls.TransparentLabel
        Me.LblInfo = New System.Windows.Forms.Label
        Me.txtTeorico = New Renvaren.Controls.CommonControls.TouchTextBox
        Me.MyNumKeyB = New Renvaren.Controls.Keyboard.CustomKeyboard
        Me.cmdSalva = New Renvaren.Controls.OutlookControls.ImageButton
        Me.lblCausale = New Renvaren.Controls.CommonControls.TransparentLabel
        Me.TouchTextBoxButton2 = New Renvaren.Controls.CommonControls.TouchTextBoxButton
        Me.txtScarto = New Renvaren.Controls.CommonControls.TouchTextBox
        Me.cmdAnnulla = New Renvaren.Controls.OutlookControls.ImageButton
        Me.CmbCausale = New Renvaren.Controls.AdvancedComboBox.AdvancedComboBox
        Me.btnAssorbi = New Renvaren.Controls.OutlookControls.ImageButton
        Me.btnRibalta = New Renvaren.Controls.OutlookControls.ImageButton
        Me.LblSaved = New Renvaren.Controls.CommonControls.TransparentLabel
        Me.tmrSave = New System.Windows.Forms.Timer
        Me.SuspendLayout()
        '
        'Key7
        '
        Me.Key7.Bounds = New System.Drawing.Rectangle(2, 1, 36, 34)
        Me.Key7.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.Key7.ForeColor = System.Drawing.Color.White
        Me.Key7.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.Vertical)
        Me.Key7.Keys = System.Windows.Forms.Keys.D7
        Me.Key7.KeyText = "D7"
        Me.Key7.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.KeyText
        Me.Key7.Name = Nothing
        Me.Key7.SelectedForeColor = System.Drawing.Color.White
        Me.Key7.Text = "7"
        Me.Key7.TextAlignment = Renvaren.Controls.Keyboard.Alignment.MiddleCenter
        '
        'Key8
        '
        Me.Key8.Bounds = New System.Drawing.Rectangle(40, 1, 36, 34)
        Me.Key8.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.Key8.ForeColor = System.Drawing.Color.White
        Me.Key8.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.Vertical)
        Me.Key8.Keys = System.Windows.Forms.Keys.D8
        Me.Key8.KeyText = "D8"
        Me.Key8.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.KeyText
        Me.Key8.Name = Nothing
        Me.Key8.SelectedForeColor = System.Drawing.Color.White
        Me.Key8.Text = "8"
        Me.Key8.TextAlignment = Renvaren.Controls.Keyboard.Alignment.MiddleCenter
        '
        'Key9
        '
        Me.Key9.Bounds = New System.Drawing.Rectangle(78, 1, 36, 34)
        Me.Key9.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.Key9.ForeColor = System.Drawing.Color.White
        Me.Key9.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.Vertical)
        Me.Key9.Keys = System.Windows.Forms.Keys.D9
        Me.Key9.KeyText = "D9"
        Me.Key9.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.KeyText
        Me.Key9.Name = Nothing
        Me.Key9.SelectedForeColor = System.Drawing.Color.White
        Me.Key9.Text = "9"
        Me.Key9.TextAlignment = Renvaren.Controls.Keyboard.Alignment.MiddleCenter
        '
        'KeyDescriptor1
        '
        Me.KeyDescriptor1.BorderColor = System.Drawing.Color.Brown
        Me.KeyDescriptor1.Bounds = New System.Drawing.Rectangle(117, 1, 39, 44)
        Me.KeyDescriptor1.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.KeyDescriptor1.ForeColor = System.Drawing.Color.White
        Me.KeyDescriptor1.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.LightCoral, System.Drawing.Color.Brown, Renvaren.Controls.Keyboard.FillDirection.Vertical)
        Me.KeyDescriptor1.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.Custom
        Me.KeyDescriptor1.Name = "KeyClear"
        Me.KeyDescriptor1.SelectedForeColor = System.Drawing.Color.White
        Me.KeyDescriptor1.Text = "C"
        Me.KeyDescriptor1.TextAlignment = Renvaren.Controls.Keyboard.Alignment.MiddleCenter
        '
        'Key4
        '
        Me.Key4.Bounds = New System.Drawing.Rectangle(2, 37, 36, 34)
        Me.Key4.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.Key4.ForeColor = System.Drawing.Color.White
        Me.Key4.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.Vertical)
        Me.Key4.Keys = System.Windows.Forms.Keys.D4
        Me.Key4.KeyText = "D4"
        Me.Key4.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.KeyText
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
        Me.Key5.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.Vertical)
        Me.Key5.Keys = System.Windows.Forms.Keys.D5
        Me.Key5.KeyText = "D5"
        Me.Key5.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.KeyText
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
        Me.Key6.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.Vertical)
        Me.Key6.Keys = System.Windows.Forms.Keys.D6
        Me.Key6.KeyText = "D6"
        Me.Key6.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.KeyText
        Me.Key6.Name = Nothing
        Me.Key6.SelectedForeColor = System.Drawing.Color.White
        Me.Key6.Text = "6"
        Me.Key6.TextAlignment = Renvaren.Controls.Keyboard.Alignment.MiddleCenter
        '
        'KeyDescriptor2
        '
        Me.KeyDescriptor2.Bounds = New System.Drawing.Rectangle(2, 73, 36, 34)
        Me.KeyDescriptor2.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.KeyDescriptor2.ForeColor = System.Drawing.Color.White
        Me.KeyDescriptor2.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.Vertical)
        Me.KeyDescriptor2.Keys = System.Windows.Forms.Keys.D1
        Me.KeyDescriptor2.KeyText = "D1"
        Me.KeyDescriptor2.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.KeyText
        Me.KeyDescriptor2.Name = "Key7"
        Me.KeyDescriptor2.SelectedForeColor = System.Drawing.Color.White
        Me.KeyDescriptor2.Text = "1"
        Me.KeyDescriptor2.TextAlignment = Renvaren.Controls.Keyboard.Alignment.MiddleCenter
        '
        'KeyDescriptor3
        '
        Me.KeyDescriptor3.Bounds = New System.Drawing.Rectangle(40, 73, 36, 34)
        Me.KeyDescriptor3.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.KeyDescriptor3.ForeColor = System.Drawing.Color.White
        Me.KeyDescriptor3.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.Vertical)
        Me.KeyDescriptor3.Keys = System.Windows.Forms.Keys.D2
        Me.KeyDescriptor3.KeyText = "D2"
        Me.KeyDescriptor3.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.KeyText
        Me.KeyDescriptor3.Name = "Key2"
        Me.KeyDescriptor3.SelectedForeColor = System.Drawing.Color.White
        Me.KeyDescriptor3.Text = "2"
        Me.KeyDescriptor3.TextAlignment = Renvaren.Controls.Keyboard.Alignment.MiddleCenter
        '
        'KeyDescriptor4
        '
        Me.KeyDescriptor4.Bounds = New System.Drawing.Rectangle(78, 73, 36, 34)
        Me.KeyDescriptor4.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.KeyDescriptor4.ForeColor = System.Drawing.Color.White
        Me.KeyDescriptor4.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.Vertical)
        Me.KeyDescriptor4.Keys = System.Windows.Forms.Keys.D3
        Me.KeyDescriptor4.KeyText = "D3"
        Me.KeyDescriptor4.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.KeyText
        Me.KeyDescriptor4.Name = "Key3"
        Me.KeyDescriptor4.SelectedForeColor = System.Drawing.Color.White
        Me.KeyDescriptor4.Text = "3"
        Me.KeyDescriptor4.TextAlignment = Renvaren.Controls.Keyboard.Alignment.MiddleCenter
        '
        'KeyDescriptor5
        '
        Me.KeyDescriptor5.Bounds = New System.Drawing.Rectangle(2, 109, 74, 34)
        Me.KeyDescriptor5.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.KeyDescriptor5.ForeColor = System.Drawing.Color.White
        Me.KeyDescriptor5.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.Vertical)
        Me.KeyDescriptor5.Keys = System.Windows.Forms.Keys.D0
        Me.KeyDescriptor5.KeyText = "D0"
        Me.KeyDescriptor5.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.KeyText
        Me.KeyDescriptor5.Name = "Key0"
        Me.KeyDescriptor5.SelectedForeColor = System.Drawing.Color.White
        Me.KeyDescriptor5.Text = "0"
        Me.KeyDescriptor5.TextAlignment = Renvaren.Controls.Keyboard.Alignment.MiddleCenter
        '
        'KeyDescriptor6
        '
        Me.KeyDescriptor6.BorderColor = System.Drawing.Color.Coral
        Me.KeyDescriptor6.Bounds = New System.Drawing.Rectangle(117, 109, 39, 34)
        Me.KeyDescriptor6.Font = New System.Drawing.Font("Tahoma", 13.0!, System.Drawing.FontStyle.Bold)
        Me.KeyDescriptor6.ForeColor = System.Drawing.Color.White
        Me.KeyDescriptor6.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.MistyRose, System.Drawing.Color.Coral, Renvaren.Controls.Keyboard.FillDirection.Vertical)
        Me.KeyDescriptor6.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.Custom
        Me.KeyDescriptor6.Name = "KeyCE"
        Me.KeyDescriptor6.SelectedForeColor = System.Drawing.Color.White
        Me.KeyDescriptor6.Text = "CE"
        Me.KeyDescriptor6.TextAlignment = Renvaren.Controls.Keyboard.Alignment.MiddleCenter
        '
        'KeyPunto
        '
        Me.KeyPunto.BorderColor = System.Drawing.Color.DimGray
        Me.KeyPunto.Bounds = New System.Drawing.Rectangle(78, 109, 36, 34)
        Me.KeyPunto.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Bold)
        Me.KeyPunto.ForeColor = System.Drawing.Color.White
        Me.KeyPunto.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gainsboro, System.Drawing.Color.DimGray, Renvaren.Controls.Keyboard.FillDirection.Vertical)
        Me.KeyPunto.KeyText = ","
        Me.KeyPunto.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.Custom
        Me.KeyPunto.Name = Nothing
        Me.KeyPunto.SelectedForeColor = System.Drawing.Color.White
        Me.KeyPunto.Text = ","
        Me.KeyPunto.TextAlignment = Renvaren.Controls.Keyboard.Alignment.MiddleCenter
        '
        'KeyDescriptor7
        '
        Me.KeyDescriptor7.BorderColor = System.Drawing.Color.Green
        Me.KeyDescriptor7.Bounds = New System.Drawing.Rectangle(117, 47, 39, 60)
        Me.KeyDescriptor7.Font = New System.Drawing.Font("Tahoma", 13.0!, System.Drawing.FontStyle.Bold)
        Me.KeyDescriptor7.ForeColor = System.Drawing.Color.White
        Me.KeyDescriptor7.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.LightGreen, System.Drawing.Color.DarkGreen, Renvaren.Controls.Keyboard.FillDirection.Vertical)
        Me.KeyDescriptor7.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.Custom
        Me.KeyDescriptor7.Name = "KeyOK"
        Me.KeyDescriptor7.SelectedForeColor = System.Drawing.Color.White
        Me.KeyDescriptor7.Text = "OK"
        Me.KeyDescriptor7.TextAlignment = Renvaren.Controls.Keyboard.Alignment.MiddleCenter
        '
        'txteffettivo
        '
        Me.txteffettivo.BorderColor = System.Drawing.Color.DimGray
        Me.txteffettivo.Buttons.Add(Me.TouchTextBoxButton1)
        Me.txteffettivo.ButtonSpace = 4
        Me.txteffettivo.ButtonTextSpace = 4
        Me.txteffettivo.ContentMargin = New System.Drawing.Rectangle(2, 2, 2, 2)
        Me.txteffettivo.DefaultTextFont = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Italic)
        Me.txteffettivo.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Bold)
        Me.txteffettivo.HideSelection = False
        Me.txteffettivo.Location = New System.Drawing.Point(64, 56)
        Me.txteffettivo.Name = "txteffettivo"
        Me.txteffettivo.RealSelectionLength = 0
        Me.txteffettivo.RealSelectionStart = 0
        Me.txteffettivo.Size = New System.Drawing.Size(172, 26)
        Me.txteffettivo.TabIndex = 94
        Me.txteffettivo.Text = "qweqwe"
        Me.txteffettivo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TouchTextBoxButton1
        '
        Me.TouchTextBoxButton1.Alignment = Renvaren.Controls.CommonControls.TouchTextBoxButtonAlignment.Left
        Me.TouchTextBoxButton1.Image = CType(resources.GetObject("TouchTextBoxButton1.Image"), System.Drawing.Image)
        Me.TouchTextBoxButton1.Name = "TouchTextBoxButton1"
        '
        'LblScarto
        '
        Me.LblScarto.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.LblScarto.ForeColor = System.Drawing.Color.OrangeRed
        Me.LblScarto.Location = New System.Drawing.Point(7, 92)
        Me.LblScarto.Name = "LblScarto"
        Me.LblScarto.Size = New System.Drawing.Size(30, 13)
        Me.LblScarto.Text = "Scarto"
        '
        'TransparentLabel1
        '
        Me.TransparentLabel1.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.TransparentLabel1.ForeColor = System.Drawing.Color.OrangeRed
        Me.TransparentLabel1.Location = New System.Drawing.Point(6, 36)
        Me.TransparentLabel1.Name = "TransparentLabel1"
        Me.TransparentLabel1.Size = New System.Drawing.Size(35, 13)
        Me.TransparentLabel1.Text = "Teorico"
        '
        'LblTipo
        '
        Me.LblTipo.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.LblTipo.ForeColor = System.Drawing.Color.OrangeRed
        Me.LblTipo.Location = New System.Drawing.Point(9, 64)
        Me.LblTipo.Name = "LblTipo"
        Me.LblTipo.Size = New System.Drawing.Size(40, 13)
        Me.LblTipo.Text = "Effettivo"
        '
        'LblInfo
        '
        Me.LblInfo.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.LblInfo.Location = New System.Drawing.Point(4, 9)
        Me.LblInfo.Name = "LblInfo"
        Me.LblInfo.Size = New System.Drawing.Size(232, 16)
        '
        'txtTeorico
        '
        Me.txtTeorico.BorderColor = System.Drawing.Color.DarkGray
        Me.txtTeorico.ButtonSpace = 4
        Me.txtTeorico.ButtonTextSpace = 4
        Me.txtTeorico.ContentMargin = New System.Drawing.Rectangle(2, 2, 2, 2)
        Me.txtTeorico.DefaultTextFont = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Italic)
        Me.txtTeorico.DisabledForeColor = System.Drawing.Color.SteelBlue
        Me.txtTeorico.Enabled = False
        Me.txtTeorico.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Bold)
        Me.txtTeorico.HideSelection = False
        Me.txtTeorico.Location = New System.Drawing.Point(64, 28)
        Me.txtTeorico.Name = "txtTeorico"
        Me.txtTeorico.RealSelectionLength = 0
        Me.txtTeorico.RealSelectionStart = 0
        Me.txtTeorico.Size = New System.Drawing.Size(172, 26)
        Me.txtTeorico.TabIndex = 93
        Me.txtTeorico.Text = "qweqwe"
        Me.txtTeorico.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'MyNumKeyB
        '
        Me.MyNumKeyB.AutoScroll = True
        Me.MyNumKeyB.BackColor = System.Drawing.Color.Silver
        Me.MyNumKeyB.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.MyNumKeyB.DebugMode = True
        Layout1.Height = 147
        Layout1.KeyDescriptors.Add(Me.Key7)
        Layout1.KeyDescriptors.Add(Me.Key8)
        Layout1.KeyDescriptors.Add(Me.Key9)
        Layout1.KeyDescriptors.Add(Me.KeyDescriptor1)
        Layout1.KeyDescriptors.Add(Me.Key4)
        Layout1.KeyDescriptors.Add(Me.Key5)
        Layout1.KeyDescriptors.Add(Me.Key6)
        Layout1.KeyDescriptors.Add(Me.KeyDescriptor2)
        Layout1.KeyDescriptors.Add(Me.KeyDescriptor3)
        Layout1.KeyDescriptors.Add(Me.KeyDescriptor4)
        Layout1.KeyDescriptors.Add(Me.KeyDescriptor5)
        Layout1.KeyDescriptors.Add(Me.KeyDescriptor6)
        Layout1.KeyDescriptors.Add(Me.KeyPunto)
        Layout1.KeyDescriptors.Add(Me.KeyDescriptor7)
        Layout1.Name = "Numeri"
        Layout1.UseSkin = Renvaren.Controls.Keyboard.SkinType.ClearBlue
        Layout1.Width = 160
        Me.MyNumKeyB.KeyboardLayouts.Add(Layout1)
        Me.MyNumKeyB.Location = New System.Drawing.Point(67, 139)
        Me.MyNumKeyB.Name = "MyNumKeyB"
        Me.MyNumKeyB.Size = New System.Drawing.Size(160, 147)
        Me.MyNumKeyB.Visible = False
        '
        'cmdSalva
        '
        Me.cmdSalva.BackColor = System.Drawing.Color.SeaGreen
        Me.cmdSalva.BorderColor = System.Drawing.Color.DarkGreen
        Me.cmdSalva.ButtonStyle = Renvaren.Controls.OutlookControls.ImageButton.ButtonType.Button
        Me.cmdSalva.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.cmdSalva.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.cmdSalva.Location = New System.Drawing.Point(133, 248)
        Me.cmdSalva.Name = "cmdSalva"
        Me.cmdSalva.Size = New System.Drawing.Size(94, 38)
        Me.cmdSalva.TabIndex = 103
        Me.cmdSalva.Text = "Salva"
        '
        'lblCausale
        '
        Me.lblCausale.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.lblCausale.ForeColor = System.Drawing.Color.OrangeRed
        Me.lblCausale.Location = New System.Drawing.Point(8, 122)
        Me.lblCausale.Name = "lblCausale"
        Me.lblCausale.Size = New System.Drawing.Size(37, 13)
        Me.lblCausale.Text = "Causale"
        '
        'TouchTextBoxButton2
        '
        Me.TouchTextBoxButton2.Alignment = Renvaren.Controls.CommonControls.TouchTextBoxButtonAlignment.Left
        Me.TouchTextBoxButton2.Image = CType(resources.GetObject("TouchTextBoxButton2.Image"), System.Drawing.Image)
        Me.TouchTextBoxButton2.Name = "TouchTextBoxButton2"
        '
        'txtScarto
        '
        Me.txtScarto.BorderColor = System.Drawing.Color.DimGray
        Me.txtScarto.Buttons.Add(Me.TouchTextBoxButton2)
        Me.txtScarto.ButtonSpace = 4
        Me.txtScarto.ButtonTextSpace = 4
        Me.txtScarto.ContentMargin = New System.Drawing.Rectangle(2, 2, 2, 2)
        Me.txtScarto.DefaultTextFont = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Italic)
        Me.txtScarto.DisabledForeColor = System.Drawing.Color.SteelBlue
        Me.txtScarto.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Bold)
        Me.txtScarto.HideSelection = False
        Me.txtScarto.Location = New System.Drawing.Point(64, 86)
        Me.txtScarto.Name = "txtScarto"
        Me.txtScarto.RealSelectionLength = 0
        Me.txtScarto.RealSelectionStart = 0
        Me.txtScarto.Size = New System.Drawing.Size(112, 26)
        Me.txtScarto.TabIndex = 96
        Me.txtScarto.Text = "qweqwe"
        Me.txtScarto.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'cmdAnnulla
        '
        Me.cmdAnnulla.BackColor = System.Drawing.Color.OrangeRed
        Me.cmdAnnulla.ButtonStyle = Renvaren.Controls.OutlookControls.ImageButton.ButtonType.Button
        Me.cmdAnnulla.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.cmdAnnulla.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.cmdAnnulla.Location = New System.Drawing.Point(17, 248)
        Me.cmdAnnulla.Name = "cmdAnnulla"
        Me.cmdAnnulla.Size = New System.Drawing.Size(95, 38)
        Me.cmdAnnulla.TabIndex = 102
        Me.cmdAnnulla.Text = "Annulla"
        '
        'CmbCausale
        '
        Me.CmbCausale.BorderCornerSize = 5
        Me.CmbCausale.BorderShadow = True
        Me.CmbCausale.BorderStyle = Renvaren.Controls.RenvarenBorderStyle.RoundCorner
        Me.CmbCausale.CancelButtonFont = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.CmbCausale.Location = New System.Drawing.Point(64, 116)
        Me.CmbCausale.Name = "CmbCausale"
        Me.CmbCausale.Size = New System.Drawing.Size(172, 28)
        Me.CmbCausale.TabIndex = 105
        '
        'btnAssorbi
        '
        Me.btnAssorbi.BackColor = System.Drawing.Color.SteelBlue
        Me.btnAssorbi.ButtonStyle = Renvaren.Controls.OutlookControls.ImageButton.ButtonType.Button
        Me.btnAssorbi.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnAssorbi.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.btnAssorbi.Location = New System.Drawing.Point(64, 149)
        Me.btnAssorbi.Name = "btnAssorbi"
        Me.btnAssorbi.Size = New System.Drawing.Size(163, 38)
        Me.btnAssorbi.TabIndex = 111
        Me.btnAssorbi.Text = "Assorbi Ammanco"
        '
        'btnRibalta
        '
        Me.btnRibalta.BackColor = System.Drawing.Color.SteelBlue
        Me.btnRibalta.ButtonStyle = Renvaren.Controls.OutlookControls.ImageButton.ButtonType.Button
        Me.btnRibalta.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnRibalta.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.btnRibalta.Location = New System.Drawing.Point(64, 187)
        Me.btnRibalta.Name = "btnRibalta"
        Me.btnRibalta.Size = New System.Drawing.Size(163, 38)
        Me.btnRibalta.TabIndex = 112
        Me.btnRibalta.Text = "Ribalta Ammanco"
        '
        'LblSaved
        '
        Me.LblSaved.AutoSize = False
        Me.LblSaved.BackColor = System.Drawing.Color.Green
        Me.LblSaved.BorderColor = System.Drawing.Color.DarkGreen
        Me.LblSaved.BorderCornerSize = 5
        Me.LblSaved.BorderStyle = Renvaren.Controls.RenvarenBorderStyle.RoundCorner
        Me.LblSaved.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.LblSaved.ForeColor = System.Drawing.Color.White
        Me.LblSaved.Location = New System.Drawing.Point(16, 223)
        Me.LblSaved.Name = "LblSaved"
        Me.LblSaved.Size = New System.Drawing.Size(207, 24)
        Me.LblSaved.Text = "Bonus calcolato e applicato"
        Me.LblSaved.TextAlignment = Renvaren.Controls.CommonControls.Alignment.MiddleCenter
        Me.LblSaved.Visible = False
        '
        'tmrSave
        '
        Me.tmrSave.Interval = 1500
        '
        'dtlIncasso
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(240, 294)
        Me.ControlBox = False
        Me.Controls.Add(Me.MyNumKeyB)
        Me.Controls.Add(Me.LblSaved)
        Me.Controls.Add(Me.btnRibalta)
        Me.Controls.Add(Me.btnAssorbi)
        Me.Controls.Add(Me.CmbCausale)
        Me.Controls.Add(Me.txteffettivo)
        Me.Controls.Add(Me.LblScarto)
        Me.Controls.Add(Me.TransparentLabel1)
        Me.Controls.Add(Me.LblTipo)
        Me.Controls.Add(Me.LblInfo)
        Me.Controls.Add(Me.txtTeorico)
        Me.Controls.Add(Me.cmdSalva)
        Me.Controls.Add(Me.lblCausale)
        Me.Controls.Add(Me.txtScarto)
        Me.Controls.Add(Me.cmdAnnulla)
        Me.Name = "dtlIncasso"
        Me.Text = "Variazioni Incasso"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents txteffettivo As Renvaren.Controls.CommonControls.TouchTextBox
    Friend WithEvents TouchTextBoxButton1 As Renvaren.Controls.CommonControls.TouchTextBoxButton
    Friend WithEvents LblScarto As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents TransparentLabel1 As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents LblTipo As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents LblInfo As System.Windows.Forms.Label
    Friend WithEvents txtTeorico As Renvaren.Controls.CommonControls.TouchTextBox
    Friend WithEvents MyNumKeyB As Renvaren.Controls.Keyboard.CustomKeyboard
    Friend WithEvents cmdSalva As Renvaren.Controls.OutlookControls.ImageButton
    Friend WithEvents lblCausale As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents TouchTextBoxButton2 As Renvaren.Controls.CommonControls.TouchTextBoxButton
    Friend WithEvents txtScarto As Renvaren.Controls.CommonControls.TouchTextBox
    Friend WithEvents cmdAnnulla As Renvaren.Controls.OutlookControls.ImageButton
    Friend WithEvents CmbCausale As Renvaren.Controls.AdvancedComboBox.AdvancedComboBox
    Friend WithEvents Key7 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents Key8 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents Key9 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents KeyDescriptor1 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents Key4 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents Key5 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents Key6 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents KeyDescriptor2 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents KeyDescriptor3 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents KeyDescriptor4 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents KeyDescriptor5 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents KeyDescriptor6 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents KeyPunto As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents KeyDescriptor7 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents btnAssorbi As Renvaren.Controls.OutlookControls.ImageButton
    Friend WithEvents btnRibalta As Renvaren.Controls.OutlookControls.ImageButton
    Friend WithEvents LblSaved As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents tmrSave As System.Windows.Forms.Timer
End Class
