<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fdtlSconto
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
        Dim Layout1 As Renvaren.Controls.Keyboard.Layout = New Renvaren.Controls.Keyboard.Layout
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fdtlSconto))
        Me.Key7 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.Key8 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.Key9 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.KeyDescriptor1 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.Key4 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.KeyDescriptor2 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.Key6 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.KeyDescriptor3 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.Key2 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.KeyDescriptor4 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.Key0 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.KeySegno = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.KeyPunto = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.KeyOK = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.LblLocaleNome = New System.Windows.Forms.Label
        Me.DataPanel = New Renvaren.Controls.CommonControls.TouchPanel
        Me.CmbCausale = New Renvaren.Controls.AdvancedComboBox.AdvancedComboBox
        Me.LblCausale = New Renvaren.Controls.CommonControls.TransparentLabel
        Me.CmbConcessionario = New Renvaren.Controls.AdvancedComboBox.AdvancedComboBox
        Me.LblConcessionario = New Renvaren.Controls.CommonControls.TransparentLabel
        Me.CmbSocieta = New Renvaren.Controls.AdvancedComboBox.AdvancedComboBox
        Me.CmbTipoSconto = New Renvaren.Controls.AdvancedComboBox.AdvancedComboBox
        Me.MyNumKeyB = New Renvaren.Controls.Keyboard.CustomKeyboard
        Me.txtImporto = New Renvaren.Controls.CommonControls.TouchTextBox
        Me.Clear = New Renvaren.Controls.CommonControls.TouchTextBoxButton
        Me.LblImporto = New Renvaren.Controls.CommonControls.TransparentLabel
        Me.LblSocieta = New Renvaren.Controls.CommonControls.TransparentLabel
        Me.LblTipo = New Renvaren.Controls.CommonControls.TransparentLabel
        Me.cmdSalva = New Renvaren.Controls.OutlookControls.ImageButton
        Me.cmdAnnulla = New Renvaren.Controls.OutlookControls.ImageButton
        Me.DataPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'Key7
        '
        Me.Key7.Bounds = New System.Drawing.Rectangle(2, 1, 36, 34)
        Me.Key7.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.Key7.ForeColor = System.Drawing.Color.White
        Me.Key7.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.LeftToRight)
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
        Me.Key8.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.LeftToRight)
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
        Me.Key9.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.LeftToRight)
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
        Me.KeyDescriptor1.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.LightCoral, System.Drawing.Color.Brown, Renvaren.Controls.Keyboard.FillDirection.LeftToRight)
        Me.KeyDescriptor1.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.SpecialKey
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
        Me.Key4.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.LeftToRight)
        Me.Key4.Keys = System.Windows.Forms.Keys.D4
        Me.Key4.KeyText = "D4"
        Me.Key4.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.KeyText
        Me.Key4.Name = Nothing
        Me.Key4.SelectedForeColor = System.Drawing.Color.White
        Me.Key4.Text = "4"
        Me.Key4.TextAlignment = Renvaren.Controls.Keyboard.Alignment.MiddleCenter
        '
        'KeyDescriptor2
        '
        Me.KeyDescriptor2.Bounds = New System.Drawing.Rectangle(40, 37, 36, 34)
        Me.KeyDescriptor2.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.KeyDescriptor2.ForeColor = System.Drawing.Color.White
        Me.KeyDescriptor2.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.LeftToRight)
        Me.KeyDescriptor2.Keys = System.Windows.Forms.Keys.D5
        Me.KeyDescriptor2.KeyText = "D5"
        Me.KeyDescriptor2.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.KeyText
        Me.KeyDescriptor2.Name = "Key5"
        Me.KeyDescriptor2.SelectedForeColor = System.Drawing.Color.White
        Me.KeyDescriptor2.Text = "5"
        Me.KeyDescriptor2.TextAlignment = Renvaren.Controls.Keyboard.Alignment.MiddleCenter
        '
        'Key6
        '
        Me.Key6.Bounds = New System.Drawing.Rectangle(78, 37, 36, 34)
        Me.Key6.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.Key6.ForeColor = System.Drawing.Color.White
        Me.Key6.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.LeftToRight)
        Me.Key6.Keys = System.Windows.Forms.Keys.D6
        Me.Key6.KeyText = "D6"
        Me.Key6.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.KeyText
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
        Me.KeyDescriptor3.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.LeftToRight)
        Me.KeyDescriptor3.Keys = System.Windows.Forms.Keys.D1
        Me.KeyDescriptor3.KeyText = "D1"
        Me.KeyDescriptor3.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.KeyText
        Me.KeyDescriptor3.Name = Nothing
        Me.KeyDescriptor3.SelectedForeColor = System.Drawing.Color.White
        Me.KeyDescriptor3.Text = "1"
        Me.KeyDescriptor3.TextAlignment = Renvaren.Controls.Keyboard.Alignment.MiddleCenter
        '
        'Key2
        '
        Me.Key2.Bounds = New System.Drawing.Rectangle(40, 73, 36, 34)
        Me.Key2.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.Key2.ForeColor = System.Drawing.Color.White
        Me.Key2.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.LeftToRight)
        Me.Key2.Keys = System.Windows.Forms.Keys.D2
        Me.Key2.KeyText = "D2"
        Me.Key2.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.KeyText
        Me.Key2.Name = Nothing
        Me.Key2.SelectedForeColor = System.Drawing.Color.White
        Me.Key2.Text = "2"
        Me.Key2.TextAlignment = Renvaren.Controls.Keyboard.Alignment.MiddleCenter
        '
        'KeyDescriptor4
        '
        Me.KeyDescriptor4.Bounds = New System.Drawing.Rectangle(78, 73, 36, 34)
        Me.KeyDescriptor4.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.KeyDescriptor4.ForeColor = System.Drawing.Color.White
        Me.KeyDescriptor4.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.LeftToRight)
        Me.KeyDescriptor4.Keys = System.Windows.Forms.Keys.D3
        Me.KeyDescriptor4.KeyText = "D3"
        Me.KeyDescriptor4.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.KeyText
        Me.KeyDescriptor4.Name = "Key3"
        Me.KeyDescriptor4.SelectedForeColor = System.Drawing.Color.White
        Me.KeyDescriptor4.Text = "3"
        Me.KeyDescriptor4.TextAlignment = Renvaren.Controls.Keyboard.Alignment.MiddleCenter
        '
        'Key0
        '
        Me.Key0.Bounds = New System.Drawing.Rectangle(2, 109, 74, 34)
        Me.Key0.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.Key0.ForeColor = System.Drawing.Color.White
        Me.Key0.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.LeftToRight)
        Me.Key0.Keys = System.Windows.Forms.Keys.D0
        Me.Key0.KeyText = "D0"
        Me.Key0.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.KeyText
        Me.Key0.Name = Nothing
        Me.Key0.SelectedForeColor = System.Drawing.Color.White
        Me.Key0.Text = "0"
        Me.Key0.TextAlignment = Renvaren.Controls.Keyboard.Alignment.MiddleCenter
        '
        'KeySegno
        '
        Me.KeySegno.BorderColor = System.Drawing.Color.SteelBlue
        Me.KeySegno.Bounds = New System.Drawing.Rectangle(117, 109, 39, 34)
        Me.KeySegno.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.KeySegno.ForeColor = System.Drawing.Color.White
        Me.KeySegno.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.LightBlue, System.Drawing.Color.SteelBlue, Renvaren.Controls.Keyboard.FillDirection.LeftToRight)
        Me.KeySegno.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.SpecialKey
        Me.KeySegno.Name = Nothing
        Me.KeySegno.SelectedForeColor = System.Drawing.Color.White
        Me.KeySegno.Text = "+/-"
        Me.KeySegno.TextAlignment = Renvaren.Controls.Keyboard.Alignment.MiddleCenter
        '
        'KeyPunto
        '
        Me.KeyPunto.BorderColor = System.Drawing.Color.DimGray
        Me.KeyPunto.Bounds = New System.Drawing.Rectangle(78, 109, 36, 34)
        Me.KeyPunto.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Bold)
        Me.KeyPunto.ForeColor = System.Drawing.Color.White
        Me.KeyPunto.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gainsboro, System.Drawing.Color.DimGray, Renvaren.Controls.Keyboard.FillDirection.LeftToRight)
        Me.KeyPunto.KeyText = ","
        Me.KeyPunto.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.SpecialKey
        Me.KeyPunto.Name = Nothing
        Me.KeyPunto.SelectedForeColor = System.Drawing.Color.White
        Me.KeyPunto.Text = ","
        Me.KeyPunto.TextAlignment = Renvaren.Controls.Keyboard.Alignment.MiddleCenter
        '
        'KeyOK
        '
        Me.KeyOK.BorderColor = System.Drawing.Color.Green
        Me.KeyOK.Bounds = New System.Drawing.Rectangle(117, 47, 39, 60)
        Me.KeyOK.Font = New System.Drawing.Font("Tahoma", 13.0!, System.Drawing.FontStyle.Bold)
        Me.KeyOK.ForeColor = System.Drawing.Color.White
        Me.KeyOK.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.LightGreen, System.Drawing.Color.DarkGreen, Renvaren.Controls.Keyboard.FillDirection.LeftToRight)
        Me.KeyOK.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.SpecialKey
        Me.KeyOK.Name = Nothing
        Me.KeyOK.SelectedForeColor = System.Drawing.Color.White
        Me.KeyOK.Text = "OK"
        Me.KeyOK.TextAlignment = Renvaren.Controls.Keyboard.Alignment.MiddleCenter
        '
        'LblLocaleNome
        '
        Me.LblLocaleNome.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.LblLocaleNome.Location = New System.Drawing.Point(4, 2)
        Me.LblLocaleNome.Name = "LblLocaleNome"
        Me.LblLocaleNome.Size = New System.Drawing.Size(232, 16)
        '
        'DataPanel
        '
        Me.DataPanel.Controls.Add(Me.CmbCausale)
        Me.DataPanel.Controls.Add(Me.LblCausale)
        Me.DataPanel.Controls.Add(Me.CmbConcessionario)
        Me.DataPanel.Controls.Add(Me.LblConcessionario)
        Me.DataPanel.Controls.Add(Me.CmbSocieta)
        Me.DataPanel.Controls.Add(Me.CmbTipoSconto)
        Me.DataPanel.Controls.Add(Me.MyNumKeyB)
        Me.DataPanel.Controls.Add(Me.txtImporto)
        Me.DataPanel.Controls.Add(Me.LblImporto)
        Me.DataPanel.Controls.Add(Me.LblSocieta)
        Me.DataPanel.Controls.Add(Me.LblTipo)
        Me.DataPanel.Location = New System.Drawing.Point(0, 22)
        Me.DataPanel.Name = "DataPanel"
        Me.DataPanel.Size = New System.Drawing.Size(240, 226)
        '
        'CmbCausale
        '
        Me.CmbCausale.BorderCornerSize = 4
        Me.CmbCausale.BorderShadow = True
        Me.CmbCausale.BorderStyle = Renvaren.Controls.RenvarenBorderStyle.Sunken
        Me.CmbCausale.CancelButtonFont = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.CmbCausale.Location = New System.Drawing.Point(8, 183)
        Me.CmbCausale.Name = "CmbCausale"
        Me.CmbCausale.Size = New System.Drawing.Size(211, 29)
        Me.CmbCausale.TabIndex = 13
        '
        'LblCausale
        '
        Me.LblCausale.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.LblCausale.ForeColor = System.Drawing.Color.OrangeRed
        Me.LblCausale.Location = New System.Drawing.Point(5, 166)
        Me.LblCausale.Name = "LblCausale"
        Me.LblCausale.Size = New System.Drawing.Size(37, 13)
        Me.LblCausale.Text = "Causale"
        '
        'CmbConcessionario
        '
        Me.CmbConcessionario.BorderCornerSize = 4
        Me.CmbConcessionario.BorderShadow = True
        Me.CmbConcessionario.BorderStyle = Renvaren.Controls.RenvarenBorderStyle.Sunken
        Me.CmbConcessionario.CancelButtonFont = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.CmbConcessionario.Location = New System.Drawing.Point(10, 127)
        Me.CmbConcessionario.Name = "CmbConcessionario"
        Me.CmbConcessionario.Size = New System.Drawing.Size(211, 29)
        Me.CmbConcessionario.TabIndex = 6
        '
        'LblConcessionario
        '
        Me.LblConcessionario.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.LblConcessionario.ForeColor = System.Drawing.Color.OrangeRed
        Me.LblConcessionario.Location = New System.Drawing.Point(7, 110)
        Me.LblConcessionario.Name = "LblConcessionario"
        Me.LblConcessionario.Size = New System.Drawing.Size(71, 13)
        Me.LblConcessionario.Text = "Concessionario"
        '
        'CmbSocieta
        '
        Me.CmbSocieta.BorderCornerSize = 4
        Me.CmbSocieta.BorderShadow = True
        Me.CmbSocieta.BorderStyle = Renvaren.Controls.RenvarenBorderStyle.Sunken
        Me.CmbSocieta.CancelButtonFont = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.CmbSocieta.Location = New System.Drawing.Point(10, 76)
        Me.CmbSocieta.Name = "CmbSocieta"
        Me.CmbSocieta.Size = New System.Drawing.Size(211, 29)
        Me.CmbSocieta.TabIndex = 1
        '
        'CmbTipoSconto
        '
        Me.CmbTipoSconto.BorderCornerSize = 4
        Me.CmbTipoSconto.BorderShadow = True
        Me.CmbTipoSconto.BorderStyle = Renvaren.Controls.RenvarenBorderStyle.Sunken
        Me.CmbTipoSconto.CancelButtonFont = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.CmbTipoSconto.Location = New System.Drawing.Point(10, 24)
        Me.CmbTipoSconto.Name = "CmbTipoSconto"
        Me.CmbTipoSconto.Size = New System.Drawing.Size(209, 29)
        Me.CmbTipoSconto.TabIndex = 0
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
        Layout1.KeyDescriptors.Add(Me.KeyDescriptor2)
        Layout1.KeyDescriptors.Add(Me.Key6)
        Layout1.KeyDescriptors.Add(Me.KeyDescriptor3)
        Layout1.KeyDescriptors.Add(Me.Key2)
        Layout1.KeyDescriptors.Add(Me.KeyDescriptor4)
        Layout1.KeyDescriptors.Add(Me.Key0)
        Layout1.KeyDescriptors.Add(Me.KeySegno)
        Layout1.KeyDescriptors.Add(Me.KeyPunto)
        Layout1.KeyDescriptors.Add(Me.KeyOK)
        Layout1.Name = "Numeri"
        Layout1.UseSkin = Renvaren.Controls.Keyboard.SkinType.Black
        Layout1.Width = 160
        Me.MyNumKeyB.KeyboardLayouts.Add(Layout1)
        Me.MyNumKeyB.Location = New System.Drawing.Point(50, 262)
        Me.MyNumKeyB.Name = "MyNumKeyB"
        Me.MyNumKeyB.Size = New System.Drawing.Size(160, 147)
        Me.MyNumKeyB.Visible = False
        '
        'txtImporto
        '
        Me.txtImporto.Buttons.Add(Me.Clear)
        Me.txtImporto.DefaultTextFont = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Italic)
        Me.txtImporto.HideSelection = False
        Me.txtImporto.Location = New System.Drawing.Point(65, 225)
        Me.txtImporto.Name = "txtImporto"
        Me.txtImporto.RealSelectionLength = 0
        Me.txtImporto.RealSelectionStart = 0
        Me.txtImporto.Size = New System.Drawing.Size(150, 28)
        Me.txtImporto.TabIndex = 2
        Me.txtImporto.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Clear
        '
        Me.Clear.Alignment = Renvaren.Controls.CommonControls.TouchTextBoxButtonAlignment.Right
        Me.Clear.Image = CType(resources.GetObject("Clear.Image"), System.Drawing.Image)
        Me.Clear.Name = "Clear"
        '
        'LblImporto
        '
        Me.LblImporto.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.LblImporto.ForeColor = System.Drawing.Color.OrangeRed
        Me.LblImporto.Location = New System.Drawing.Point(10, 234)
        Me.LblImporto.Name = "LblImporto"
        Me.LblImporto.Size = New System.Drawing.Size(38, 13)
        Me.LblImporto.Text = "Importo"
        '
        'LblSocieta
        '
        Me.LblSocieta.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.LblSocieta.ForeColor = System.Drawing.Color.OrangeRed
        Me.LblSocieta.Location = New System.Drawing.Point(10, 60)
        Me.LblSocieta.Name = "LblSocieta"
        Me.LblSocieta.Size = New System.Drawing.Size(34, 13)
        Me.LblSocieta.Text = "Società"
        '
        'LblTipo
        '
        Me.LblTipo.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.LblTipo.ForeColor = System.Drawing.Color.OrangeRed
        Me.LblTipo.Location = New System.Drawing.Point(12, 7)
        Me.LblTipo.Name = "LblTipo"
        Me.LblTipo.Size = New System.Drawing.Size(101, 13)
        Me.LblTipo.Text = "Tipo Arrotondamento"
        '
        'cmdSalva
        '
        Me.cmdSalva.BackColor = System.Drawing.Color.SeaGreen
        Me.cmdSalva.BorderColor = System.Drawing.Color.DarkGreen
        Me.cmdSalva.ButtonStyle = Renvaren.Controls.OutlookControls.ImageButton.ButtonType.Rounded
        Me.cmdSalva.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.cmdSalva.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.cmdSalva.Location = New System.Drawing.Point(130, 254)
        Me.cmdSalva.Name = "cmdSalva"
        Me.cmdSalva.Size = New System.Drawing.Size(94, 38)
        Me.cmdSalva.TabIndex = 93
        Me.cmdSalva.Text = "Salva"
        '
        'cmdAnnulla
        '
        Me.cmdAnnulla.BackColor = System.Drawing.Color.OrangeRed
        Me.cmdAnnulla.ButtonStyle = Renvaren.Controls.OutlookControls.ImageButton.ButtonType.Rounded
        Me.cmdAnnulla.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.cmdAnnulla.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.cmdAnnulla.Location = New System.Drawing.Point(14, 254)
        Me.cmdAnnulla.Name = "cmdAnnulla"
        Me.cmdAnnulla.Size = New System.Drawing.Size(95, 38)
        Me.cmdAnnulla.TabIndex = 92
        Me.cmdAnnulla.Text = "Annulla"
        '
        'fdtlSconto
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(240, 294)
        Me.ControlBox = False
        Me.Controls.Add(Me.LblLocaleNome)
        Me.Controls.Add(Me.DataPanel)
        Me.Controls.Add(Me.cmdSalva)
        Me.Controls.Add(Me.cmdAnnulla)
        Me.Name = "fdtlSconto"
        Me.Text = "Arrotondamento"
        Me.DataPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LblLocaleNome As System.Windows.Forms.Label
    Friend WithEvents Key7 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents DataPanel As Renvaren.Controls.CommonControls.TouchPanel
    Friend WithEvents CmbSocieta As Renvaren.Controls.AdvancedComboBox.AdvancedComboBox
    Friend WithEvents CmbTipoSconto As Renvaren.Controls.AdvancedComboBox.AdvancedComboBox
    Friend WithEvents MyNumKeyB As Renvaren.Controls.Keyboard.CustomKeyboard
    Friend WithEvents Key8 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents Key9 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents KeyDescriptor1 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents Key4 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents KeyDescriptor2 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents Key6 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents KeyDescriptor3 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents Key2 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents KeyDescriptor4 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents Key0 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents KeySegno As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents KeyPunto As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents KeyOK As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents txtImporto As Renvaren.Controls.CommonControls.TouchTextBox
    Friend WithEvents Clear As Renvaren.Controls.CommonControls.TouchTextBoxButton
    Friend WithEvents LblImporto As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents LblSocieta As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents LblTipo As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents cmdSalva As Renvaren.Controls.OutlookControls.ImageButton
    Friend WithEvents cmdAnnulla As Renvaren.Controls.OutlookControls.ImageButton
    Friend WithEvents CmbConcessionario As Renvaren.Controls.AdvancedComboBox.AdvancedComboBox
    Friend WithEvents LblConcessionario As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents CmbCausale As Renvaren.Controls.AdvancedComboBox.AdvancedComboBox
    Friend WithEvents LblCausale As Renvaren.Controls.CommonControls.TransparentLabel
End Class
