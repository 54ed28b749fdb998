<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fdtlMovimento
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
        Dim Layout1 As Renvaren.Controls.Keyboard.Layout = New Renvaren.Controls.Keyboard.Layout
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fdtlMovimento))
        Me.Key7 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.Key8 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.Key9 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.KeyDescriptor1 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.Key4 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.Key5 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.KeyDescriptor2 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.KeyDescriptor3 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.KeyDescriptor4 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.Key3 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.KeyDescriptor5 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.KeyCE = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.KeyDescriptor6 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.KeyOK = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.BasePanel = New Renvaren.Controls.CommonControls.TouchPanel
        Me.MyNumKeyB = New Renvaren.Controls.Keyboard.CustomKeyboard
        Me.TxtRiferimento = New Renvaren.Controls.CommonControls.TouchTextBox
        Me.txtImporto = New Renvaren.Controls.CommonControls.TouchTextBox
        Me.TouchTextBoxButton1 = New Renvaren.Controls.CommonControls.TouchTextBoxButton
        Me.LblRiferimento = New Renvaren.Controls.CommonControls.TransparentLabel
        Me.DtpData = New Renvaren.Controls.OutlookControls.TouchDateTimePicker
        Me.LblImporto = New Renvaren.Controls.CommonControls.TransparentLabel
        Me.CmbCausale = New Renvaren.Controls.AdvancedComboBox.AdvancedComboBox
        Me.LblLocale = New Renvaren.Controls.CommonControls.TransparentLabel
        Me.LblCausale = New Renvaren.Controls.CommonControls.TransparentLabel
        Me.txtDescrizione = New Renvaren.Controls.CommonControls.TouchTextBox
        Me.LblDescrizione = New Renvaren.Controls.CommonControls.TransparentLabel
        Me.LblDataApertura = New Renvaren.Controls.CommonControls.TransparentLabel
        Me.cmbLocale = New Renvaren.Controls.AdvancedComboBox.AdvancedComboBox
        Me.cmdSalva = New Renvaren.Controls.OutlookControls.ImageButton
        Me.cmdAnnulla = New Renvaren.Controls.OutlookControls.ImageButton
        Me.MyInput = New Microsoft.WindowsCE.Forms.InputPanel
        Me.MnuLogout = New System.Windows.Forms.MenuItem
        Me.MnuSetup = New System.Windows.Forms.MenuItem
        Me.MnuSincronizzazione = New System.Windows.Forms.MenuItem
        Me.MnuRiepilogo = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.MnuUtilizzo = New System.Windows.Forms.MenuItem
        Me.MnuVersamento = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.MnuPrincipale = New System.Windows.Forms.MenuItem
        Me.MnuUscita = New System.Windows.Forms.MenuItem
        Me.MnuAzioni = New System.Windows.Forms.MenuItem
        Me.MnuBack = New System.Windows.Forms.MenuItem
        Me.Mnu = New System.Windows.Forms.MainMenu
        Me.BasePanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'Key7
        '
        Me.Key7.Bounds = New System.Drawing.Rectangle(2, 1, 36, 34)
        Me.Key7.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.Key7.ForeColor = System.Drawing.Color.White
        Me.Key7.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.TopToBottom)
        Me.Key7.Keys = System.Windows.Forms.Keys.D7
        Me.Key7.KeyText = "D7"
        Me.Key7.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.Text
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
        Me.Key8.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.TopToBottom)
        Me.Key8.Keys = System.Windows.Forms.Keys.D8
        Me.Key8.KeyText = "D8"
        Me.Key8.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.Text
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
        Me.Key9.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.TopToBottom)
        Me.Key9.Keys = System.Windows.Forms.Keys.D9
        Me.Key9.KeyText = "D9"
        Me.Key9.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.Text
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
        Me.KeyDescriptor1.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.LightCoral, System.Drawing.Color.Brown, Renvaren.Controls.Keyboard.FillDirection.TopToBottom)
        Me.KeyDescriptor1.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.Function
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
        Me.Key4.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.TopToBottom)
        Me.Key4.Keys = System.Windows.Forms.Keys.D4
        Me.Key4.KeyText = "D4"
        Me.Key4.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.Text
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
        Me.Key5.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.TopToBottom)
        Me.Key5.Keys = System.Windows.Forms.Keys.D5
        Me.Key5.KeyText = "D5"
        Me.Key5.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.Text
        Me.Key5.Name = Nothing
        Me.Key5.SelectedForeColor = System.Drawing.Color.White
        Me.Key5.Text = "5"
        Me.Key5.TextAlignment = Renvaren.Controls.Keyboard.Alignment.MiddleCenter
        '
        'KeyDescriptor2
        '
        Me.KeyDescriptor2.Bounds = New System.Drawing.Rectangle(78, 37, 36, 34)
        Me.KeyDescriptor2.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.KeyDescriptor2.ForeColor = System.Drawing.Color.White
        Me.KeyDescriptor2.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.TopToBottom)
        Me.KeyDescriptor2.Keys = System.Windows.Forms.Keys.D6
        Me.KeyDescriptor2.KeyText = "D6"
        Me.KeyDescriptor2.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.Text
        Me.KeyDescriptor2.Name = "Key6"
        Me.KeyDescriptor2.SelectedForeColor = System.Drawing.Color.White
        Me.KeyDescriptor2.Text = "6"
        Me.KeyDescriptor2.TextAlignment = Renvaren.Controls.Keyboard.Alignment.MiddleCenter
        '
        'KeyDescriptor3
        '
        Me.KeyDescriptor3.Bounds = New System.Drawing.Rectangle(2, 73, 36, 34)
        Me.KeyDescriptor3.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.KeyDescriptor3.ForeColor = System.Drawing.Color.White
        Me.KeyDescriptor3.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.TopToBottom)
        Me.KeyDescriptor3.Keys = System.Windows.Forms.Keys.D1
        Me.KeyDescriptor3.KeyText = "D1"
        Me.KeyDescriptor3.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.Text
        Me.KeyDescriptor3.Name = "Key7"
        Me.KeyDescriptor3.SelectedForeColor = System.Drawing.Color.White
        Me.KeyDescriptor3.Text = "1"
        Me.KeyDescriptor3.TextAlignment = Renvaren.Controls.Keyboard.Alignment.MiddleCenter
        '
        'KeyDescriptor4
        '
        Me.KeyDescriptor4.Bounds = New System.Drawing.Rectangle(40, 73, 36, 34)
        Me.KeyDescriptor4.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.KeyDescriptor4.ForeColor = System.Drawing.Color.White
        Me.KeyDescriptor4.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.TopToBottom)
        Me.KeyDescriptor4.Keys = System.Windows.Forms.Keys.D2
        Me.KeyDescriptor4.KeyText = "D2"
        Me.KeyDescriptor4.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.Text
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
        Me.Key3.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.TopToBottom)
        Me.Key3.Keys = System.Windows.Forms.Keys.D3
        Me.Key3.KeyText = "D3"
        Me.Key3.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.Text
        Me.Key3.Name = Nothing
        Me.Key3.SelectedForeColor = System.Drawing.Color.White
        Me.Key3.Text = "3"
        Me.Key3.TextAlignment = Renvaren.Controls.Keyboard.Alignment.MiddleCenter
        '
        'KeyDescriptor5
        '
        Me.KeyDescriptor5.Bounds = New System.Drawing.Rectangle(2, 109, 74, 34)
        Me.KeyDescriptor5.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.KeyDescriptor5.ForeColor = System.Drawing.Color.White
        Me.KeyDescriptor5.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.TopToBottom)
        Me.KeyDescriptor5.Keys = System.Windows.Forms.Keys.D0
        Me.KeyDescriptor5.KeyText = "D0"
        Me.KeyDescriptor5.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.Text
        Me.KeyDescriptor5.Name = "Key0"
        Me.KeyDescriptor5.SelectedForeColor = System.Drawing.Color.White
        Me.KeyDescriptor5.Text = "0"
        Me.KeyDescriptor5.TextAlignment = Renvaren.Controls.Keyboard.Alignment.MiddleCenter
        '
        'KeyCE
        '
        Me.KeyCE.BorderColor = System.Drawing.Color.Coral
        Me.KeyCE.Bounds = New System.Drawing.Rectangle(117, 109, 39, 34)
        Me.KeyCE.Font = New System.Drawing.Font("Tahoma", 13.0!, System.Drawing.FontStyle.Bold)
        Me.KeyCE.ForeColor = System.Drawing.Color.White
        Me.KeyCE.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.MistyRose, System.Drawing.Color.Coral, Renvaren.Controls.Keyboard.FillDirection.TopToBottom)
        Me.KeyCE.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.Function
        Me.KeyCE.Name = Nothing
        Me.KeyCE.SelectedForeColor = System.Drawing.Color.White
        Me.KeyCE.Text = "CE"
        Me.KeyCE.TextAlignment = Renvaren.Controls.Keyboard.Alignment.MiddleCenter
        '
        'KeyDescriptor6
        '
        Me.KeyDescriptor6.BorderColor = System.Drawing.Color.DimGray
        Me.KeyDescriptor6.Bounds = New System.Drawing.Rectangle(78, 109, 36, 34)
        Me.KeyDescriptor6.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Bold)
        Me.KeyDescriptor6.ForeColor = System.Drawing.Color.White
        Me.KeyDescriptor6.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gainsboro, System.Drawing.Color.DimGray, Renvaren.Controls.Keyboard.FillDirection.TopToBottom)
        Me.KeyDescriptor6.KeyText = ","
        Me.KeyDescriptor6.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.Function
        Me.KeyDescriptor6.Name = "KeyPunto"
        Me.KeyDescriptor6.SelectedForeColor = System.Drawing.Color.White
        Me.KeyDescriptor6.Text = ","
        Me.KeyDescriptor6.TextAlignment = Renvaren.Controls.Keyboard.Alignment.MiddleCenter
        '
        'KeyOK
        '
        Me.KeyOK.BorderColor = System.Drawing.Color.Green
        Me.KeyOK.Bounds = New System.Drawing.Rectangle(117, 47, 39, 60)
        Me.KeyOK.Font = New System.Drawing.Font("Tahoma", 13.0!, System.Drawing.FontStyle.Bold)
        Me.KeyOK.ForeColor = System.Drawing.Color.White
        Me.KeyOK.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.LightGreen, System.Drawing.Color.DarkGreen, Renvaren.Controls.Keyboard.FillDirection.TopToBottom)
        Me.KeyOK.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.Function
        Me.KeyOK.Name = Nothing
        Me.KeyOK.SelectedForeColor = System.Drawing.Color.White
        Me.KeyOK.Text = "OK"
        Me.KeyOK.TextAlignment = Renvaren.Controls.Keyboard.Alignment.MiddleCenter
        '
        'BasePanel
        '
        Me.BasePanel.Controls.Add(Me.MyNumKeyB)
        Me.BasePanel.Controls.Add(Me.TxtRiferimento)
        Me.BasePanel.Controls.Add(Me.txtImporto)
        Me.BasePanel.Controls.Add(Me.LblRiferimento)
        Me.BasePanel.Controls.Add(Me.DtpData)
        Me.BasePanel.Controls.Add(Me.LblImporto)
        Me.BasePanel.Controls.Add(Me.CmbCausale)
        Me.BasePanel.Controls.Add(Me.LblLocale)
        Me.BasePanel.Controls.Add(Me.LblCausale)
        Me.BasePanel.Controls.Add(Me.txtDescrizione)
        Me.BasePanel.Controls.Add(Me.LblDescrizione)
        Me.BasePanel.Controls.Add(Me.LblDataApertura)
        Me.BasePanel.Controls.Add(Me.cmbLocale)
        Me.BasePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BasePanel.HScrollBarProperties.Enabled = False
        Me.BasePanel.HScrollBarProperties.Show = False
        Me.BasePanel.Location = New System.Drawing.Point(0, 0)
        Me.BasePanel.Name = "BasePanel"
        Me.BasePanel.Size = New System.Drawing.Size(240, 211)
        Me.BasePanel.TouchScrollBounceMode = Renvaren.Controls.CommonControls.TouchScrollBounceMode.Both
        Me.BasePanel.TouchScrollMode = Renvaren.Controls.CommonControls.TouchScrollMode.VerticalOnly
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
        Layout1.KeyDescriptors.Add(Me.KeyDescriptor2)
        Layout1.KeyDescriptors.Add(Me.KeyDescriptor3)
        Layout1.KeyDescriptors.Add(Me.KeyDescriptor4)
        Layout1.KeyDescriptors.Add(Me.Key3)
        Layout1.KeyDescriptors.Add(Me.KeyDescriptor5)
        Layout1.KeyDescriptors.Add(Me.KeyCE)
        Layout1.KeyDescriptors.Add(Me.KeyDescriptor6)
        Layout1.KeyDescriptors.Add(Me.KeyOK)
        Layout1.Name = "Numeri"
        Layout1.UseSkin = Renvaren.Controls.Keyboard.SkinType.All
        Layout1.Width = 160
        Me.MyNumKeyB.KeyboardLayouts.Add(Layout1)
        Me.MyNumKeyB.Location = New System.Drawing.Point(61, 310)
        Me.MyNumKeyB.Name = "MyNumKeyB"
        Me.MyNumKeyB.Size = New System.Drawing.Size(160, 147)
        Me.MyNumKeyB.Visible = False
        '
        'TxtRiferimento
        '
        Me.TxtRiferimento.BorderCornerSize = 2
        Me.TxtRiferimento.BorderStyle = Renvaren.Controls.RenvarenBorderStyle.Lowered
        Me.TxtRiferimento.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.TxtRiferimento.Location = New System.Drawing.Point(89, 242)
        Me.TxtRiferimento.Name = "TxtRiferimento"
        Me.TxtRiferimento.RealSelectionLength = 0
        Me.TxtRiferimento.RealSelectionStart = 0
        Me.TxtRiferimento.Size = New System.Drawing.Size(132, 30)
        Me.TxtRiferimento.TabIndex = 4
        '
        'txtImporto
        '
        Me.txtImporto.BorderColor = System.Drawing.Color.DimGray
        Me.txtImporto.BorderCornerSize = 2
        Me.txtImporto.BorderStyle = Renvaren.Controls.RenvarenBorderStyle.Lowered
        Me.txtImporto.Buttons.Add(Me.TouchTextBoxButton1)
        Me.txtImporto.ButtonSpace = 4
        Me.txtImporto.ButtonTextSpace = 4
        Me.txtImporto.ContentMargin = New System.Drawing.Rectangle(2, 2, 2, 2)
        Me.txtImporto.DefaultTextFont = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Italic)
        Me.txtImporto.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Bold)
        Me.txtImporto.HideSelection = False
        Me.txtImporto.Location = New System.Drawing.Point(89, 278)
        Me.txtImporto.Name = "txtImporto"
        Me.txtImporto.RealSelectionLength = 0
        Me.txtImporto.RealSelectionStart = 0
        Me.txtImporto.Size = New System.Drawing.Size(132, 30)
        Me.txtImporto.TabIndex = 5
        Me.txtImporto.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TouchTextBoxButton1
        '
        Me.TouchTextBoxButton1.Alignment = Renvaren.Controls.CommonControls.TouchTextBoxButtonAlignment.MiddleRight
        Me.TouchTextBoxButton1.Image = CType(resources.GetObject("TouchTextBoxButton1.Image"), System.Drawing.Image)
        Me.TouchTextBoxButton1.Name = "TouchTextBoxButton1"
        '
        'LblRiferimento
        '
        Me.LblRiferimento.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.LblRiferimento.ForeColor = System.Drawing.Color.OrangeRed
        Me.LblRiferimento.Location = New System.Drawing.Point(12, 252)
        Me.LblRiferimento.Name = "LblRiferimento"
        Me.LblRiferimento.Size = New System.Drawing.Size(55, 13)
        Me.LblRiferimento.Text = "Riferimento"
        '
        'DtpData
        '
        Me.DtpData.ActualItemForeColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.DtpData.BackColor = System.Drawing.Color.White
        Me.DtpData.BackColorOfCalendar = System.Drawing.Color.WhiteSmoke
        Me.DtpData.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.DtpData.CalendarColorWindowFrame = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(37, Byte), Integer), CType(CType(44, Byte), Integer))
        Me.DtpData.DatePickerSize = New System.Drawing.Size(214, 179)
        Me.DtpData.DefaultTextColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.DtpData.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.DtpData.Location = New System.Drawing.Point(6, 20)
        Me.DtpData.Name = "DtpData"
        Me.DtpData.Size = New System.Drawing.Size(204, 29)
        Me.DtpData.TabIndex = 0
        Me.DtpData.TimePickerSize = New System.Drawing.Size(114, 120)
        Me.DtpData.TodayText = "Oggi"
        '
        'LblImporto
        '
        Me.LblImporto.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.LblImporto.ForeColor = System.Drawing.Color.OrangeRed
        Me.LblImporto.Location = New System.Drawing.Point(14, 287)
        Me.LblImporto.Name = "LblImporto"
        Me.LblImporto.Size = New System.Drawing.Size(38, 13)
        Me.LblImporto.Text = "Importo"
        '
        'CmbCausale
        '
        Me.CmbCausale.BorderCornerSize = 2
        Me.CmbCausale.BorderShadow = True
        Me.CmbCausale.BorderStyle = Renvaren.Controls.RenvarenBorderStyle.Lowered
        Me.CmbCausale.CancelButtonFont = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.CmbCausale.Location = New System.Drawing.Point(6, 124)
        Me.CmbCausale.Name = "CmbCausale"
        Me.CmbCausale.Size = New System.Drawing.Size(208, 30)
        Me.CmbCausale.TabIndex = 2
        '
        'LblLocale
        '
        Me.LblLocale.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.LblLocale.ForeColor = System.Drawing.Color.OrangeRed
        Me.LblLocale.Location = New System.Drawing.Point(11, 56)
        Me.LblLocale.Name = "LblLocale"
        Me.LblLocale.Size = New System.Drawing.Size(30, 13)
        Me.LblLocale.Text = "Locale"
        '
        'LblCausale
        '
        Me.LblCausale.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.LblCausale.ForeColor = System.Drawing.Color.OrangeRed
        Me.LblCausale.Location = New System.Drawing.Point(11, 108)
        Me.LblCausale.Name = "LblCausale"
        Me.LblCausale.Size = New System.Drawing.Size(56, 13)
        Me.LblCausale.Text = "Tipo attività"
        '
        'txtDescrizione
        '
        Me.txtDescrizione.BorderCornerSize = 2
        Me.txtDescrizione.BorderStyle = Renvaren.Controls.RenvarenBorderStyle.Lowered
        Me.txtDescrizione.DefaultTextFont = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.txtDescrizione.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.txtDescrizione.Location = New System.Drawing.Point(6, 176)
        Me.txtDescrizione.Multiline = True
        Me.txtDescrizione.Name = "txtDescrizione"
        Me.txtDescrizione.RealSelectionLength = 0
        Me.txtDescrizione.RealSelectionStart = 0
        Me.txtDescrizione.Size = New System.Drawing.Size(215, 60)
        Me.txtDescrizione.TabIndex = 3
        '
        'LblDescrizione
        '
        Me.LblDescrizione.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.LblDescrizione.ForeColor = System.Drawing.Color.OrangeRed
        Me.LblDescrizione.Location = New System.Drawing.Point(11, 160)
        Me.LblDescrizione.Name = "LblDescrizione"
        Me.LblDescrizione.Size = New System.Drawing.Size(54, 13)
        Me.LblDescrizione.Text = "Descrizione"
        '
        'LblDataApertura
        '
        Me.LblDataApertura.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.LblDataApertura.ForeColor = System.Drawing.Color.OrangeRed
        Me.LblDataApertura.Location = New System.Drawing.Point(11, 4)
        Me.LblDataApertura.Name = "LblDataApertura"
        Me.LblDataApertura.Size = New System.Drawing.Size(22, 13)
        Me.LblDataApertura.Text = "Data"
        '
        'cmbLocale
        '
        Me.cmbLocale.BorderCornerSize = 2
        Me.cmbLocale.BorderShadow = True
        Me.cmbLocale.BorderStyle = Renvaren.Controls.RenvarenBorderStyle.Lowered
        Me.cmbLocale.CancelButtonFont = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.cmbLocale.Location = New System.Drawing.Point(6, 72)
        Me.cmbLocale.Name = "cmbLocale"
        Me.cmbLocale.Size = New System.Drawing.Size(208, 30)
        Me.cmbLocale.TabIndex = 1
        '
        'cmdSalva
        '
        Me.cmdSalva.BackColor = System.Drawing.Color.SeaGreen
        Me.cmdSalva.BorderColor = System.Drawing.Color.MidnightBlue
        Me.cmdSalva.ButtonStyle = Renvaren.Controls.OutlookControls.ImageButton.ButtonType.Caption
        Me.cmdSalva.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.cmdSalva.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.cmdSalva.Location = New System.Drawing.Point(127, 252)
        Me.cmdSalva.Name = "cmdSalva"
        Me.cmdSalva.Size = New System.Drawing.Size(94, 38)
        Me.cmdSalva.TabIndex = 91
        Me.cmdSalva.Text = "Salva"
        '
        'cmdAnnulla
        '
        Me.cmdAnnulla.BackColor = System.Drawing.Color.OrangeRed
        Me.cmdAnnulla.ButtonStyle = Renvaren.Controls.OutlookControls.ImageButton.ButtonType.Caption
        Me.cmdAnnulla.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.cmdAnnulla.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.cmdAnnulla.Location = New System.Drawing.Point(14, 252)
        Me.cmdAnnulla.Name = "cmdAnnulla"
        Me.cmdAnnulla.Size = New System.Drawing.Size(95, 38)
        Me.cmdAnnulla.TabIndex = 90
        Me.cmdAnnulla.Text = "Annulla"
        '
        'MnuLogout
        '
        Me.MnuLogout.Text = "Logout"
        '
        'MnuSetup
        '
        Me.MnuSetup.Text = "Setup"
        '
        'MnuSincronizzazione
        '
        Me.MnuSincronizzazione.Text = "Sincronizzazione"
        '
        'MnuRiepilogo
        '
        Me.MnuRiepilogo.Text = "Riepilogo Generale"
        '
        'MenuItem2
        '
        Me.MenuItem2.Text = "-"
        '
        'MnuUtilizzo
        '
        Me.MnuUtilizzo.Text = "Calcola Utilizzo"
        '
        'MnuVersamento
        '
        Me.MnuVersamento.Text = "Calcola Versamento"
        '
        'MenuItem3
        '
        Me.MenuItem3.Text = "-"
        '
        'MnuPrincipale
        '
        Me.MnuPrincipale.Text = "Menù Principale"
        '
        'MnuUscita
        '
        Me.MnuUscita.Text = "Uscita"
        '
        'MnuAzioni
        '
        Me.MnuAzioni.MenuItems.Add(Me.MnuLogout)
        Me.MnuAzioni.MenuItems.Add(Me.MnuSetup)
        Me.MnuAzioni.MenuItems.Add(Me.MnuSincronizzazione)
        Me.MnuAzioni.MenuItems.Add(Me.MnuRiepilogo)
        Me.MnuAzioni.MenuItems.Add(Me.MenuItem2)
        Me.MnuAzioni.MenuItems.Add(Me.MnuUtilizzo)
        Me.MnuAzioni.MenuItems.Add(Me.MnuVersamento)
        Me.MnuAzioni.MenuItems.Add(Me.MenuItem3)
        Me.MnuAzioni.MenuItems.Add(Me.MnuPrincipale)
        Me.MnuAzioni.MenuItems.Add(Me.MnuUscita)
        Me.MnuAzioni.Text = "Azioni"
        '
        'MnuBack
        '
        Me.MnuBack.Text = "Back"
        '
        'Mnu
        '
        Me.Mnu.MenuItems.Add(Me.MnuAzioni)
        Me.Mnu.MenuItems.Add(Me.MnuBack)
        '
        'fdtlMovimento
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(240, 294)
        Me.ControlBox = False
        Me.Controls.Add(Me.cmdSalva)
        Me.Controls.Add(Me.cmdAnnulla)
        Me.Controls.Add(Me.BasePanel)
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Menu = Me.Mnu
        Me.Name = "fdtlMovimento"
        Me.Text = "Movimento"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.BasePanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BasePanel As Renvaren.Controls.CommonControls.TouchPanel
    Friend WithEvents LblImporto As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents CmbCausale As Renvaren.Controls.AdvancedComboBox.AdvancedComboBox
    Friend WithEvents LblLocale As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents LblCausale As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents txtDescrizione As Renvaren.Controls.CommonControls.TouchTextBox
    Friend WithEvents LblDescrizione As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents LblDataApertura As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents cmbLocale As Renvaren.Controls.AdvancedComboBox.AdvancedComboBox
    Friend WithEvents DtpData As Renvaren.Controls.OutlookControls.TouchDateTimePicker
    Friend WithEvents TxtRiferimento As Renvaren.Controls.CommonControls.TouchTextBox
    Friend WithEvents LblRiferimento As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents cmdSalva As Renvaren.Controls.OutlookControls.ImageButton
    Friend WithEvents cmdAnnulla As Renvaren.Controls.OutlookControls.ImageButton
    Friend WithEvents MyNumKeyB As Renvaren.Controls.Keyboard.CustomKeyboard
    Friend WithEvents Key7 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents Key8 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents Key9 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents KeyDescriptor1 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents Key4 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents Key5 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents KeyDescriptor2 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents KeyDescriptor3 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents KeyDescriptor4 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents Key3 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents KeyDescriptor5 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents KeyCE As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents KeyDescriptor6 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents KeyOK As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents txtImporto As Renvaren.Controls.CommonControls.TouchTextBox
    Friend WithEvents TouchTextBoxButton1 As Renvaren.Controls.CommonControls.TouchTextBoxButton
    Friend WithEvents MyInput As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents MnuLogout As System.Windows.Forms.MenuItem
    Friend WithEvents MnuSetup As System.Windows.Forms.MenuItem
    Friend WithEvents MnuSincronizzazione As System.Windows.Forms.MenuItem
    Friend WithEvents MnuRiepilogo As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MnuUtilizzo As System.Windows.Forms.MenuItem
    Friend WithEvents MnuVersamento As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents MnuPrincipale As System.Windows.Forms.MenuItem
    Friend WithEvents MnuUscita As System.Windows.Forms.MenuItem
    Friend WithEvents MnuAzioni As System.Windows.Forms.MenuItem
    Friend WithEvents MnuBack As System.Windows.Forms.MenuItem
    Friend WithEvents Mnu As System.Windows.Forms.MainMenu
End Class
