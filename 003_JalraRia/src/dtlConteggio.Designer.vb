<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dtlConteggio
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
        Dim Numeri As Renvaren.Controls.Keyboard.Layout = New Renvaren.Controls.Keyboard.Layout()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dtlConteggio))
        Me.KeyDescriptor1 = New Renvaren.Controls.Keyboard.KeyDescriptor()
        Me.KeyDescriptor2 = New Renvaren.Controls.Keyboard.KeyDescriptor()
        Me.Key9 = New Renvaren.Controls.Keyboard.KeyDescriptor()
        Me.Key4 = New Renvaren.Controls.Keyboard.KeyDescriptor()
        Me.KeyDescriptor3 = New Renvaren.Controls.Keyboard.KeyDescriptor()
        Me.Key6 = New Renvaren.Controls.Keyboard.KeyDescriptor()
        Me.Key1 = New Renvaren.Controls.Keyboard.KeyDescriptor()
        Me.Key2 = New Renvaren.Controls.Keyboard.KeyDescriptor()
        Me.Key3 = New Renvaren.Controls.Keyboard.KeyDescriptor()
        Me.Key0 = New Renvaren.Controls.Keyboard.KeyDescriptor()
        Me.KeyClear = New Renvaren.Controls.Keyboard.KeyDescriptor()
        Me.KeyOK = New Renvaren.Controls.Keyboard.KeyDescriptor()
        Me.cmdStart = New Renvaren.Controls.OutlookControls.ImageButton()
        Me.cmdSalva = New Renvaren.Controls.OutlookControls.ImageButton()
        Me.cmdAnnulla = New Renvaren.Controls.OutlookControls.ImageButton()
        Me.BasePanel = New Renvaren.Controls.CommonControls.TouchPanel()
        Me.MyNumKeyB = New Renvaren.Controls.Keyboard.CustomKeyboard()
        Me.CmbTipoAcconto = New Renvaren.Controls.AdvancedComboBox.AdvancedComboBox()
        Me.TransparentLabel3 = New Renvaren.Controls.CommonControls.TransparentLabel()
        Me.cmdIncasso = New Renvaren.Controls.OutlookControls.ImageButton()
        Me.Lstlog = New System.Windows.Forms.ListBox()
        Me.txtPz50x = New Renvaren.Controls.CommonControls.TouchTextBox()
        Me.txtPz1e = New Renvaren.Controls.CommonControls.TouchTextBox()
        Me.txtPz2e = New Renvaren.Controls.CommonControls.TouchTextBox()
        Me.lblBorse = New Renvaren.Controls.CommonControls.TransparentLabel()
        Me.tot_50 = New Renvaren.Controls.CommonControls.TouchTextBox()
        Me.TransparentLabel2 = New Renvaren.Controls.CommonControls.TransparentLabel()
        Me.tot_1 = New Renvaren.Controls.CommonControls.TouchTextBox()
        Me.TransparentLabel1 = New Renvaren.Controls.CommonControls.TransparentLabel()
        Me.LblAcconti = New Renvaren.Controls.CommonControls.TransparentLabel()
        Me.tot_2 = New Renvaren.Controls.CommonControls.TouchTextBox()
        Me.lblPezzo2 = New Renvaren.Controls.CommonControls.TransparentLabel()
        Me.LblLocale = New Renvaren.Controls.CommonControls.TransparentLabel()
        Me.txtLocale = New Renvaren.Controls.CommonControls.TouchTextBox()
        Me.txtTot = New Renvaren.Controls.CommonControls.TouchTextBox()
        Me.LblRif = New Renvaren.Controls.CommonControls.TransparentLabel()
        Me.LblApparecchio = New Renvaren.Controls.CommonControls.TransparentLabel()
        Me.cmbApparecchio = New Renvaren.Controls.AdvancedComboBox.AdvancedComboBox()
        Me.chkBorse = New System.Windows.Forms.CheckBox()
        Me.cmdStop = New Renvaren.Controls.OutlookControls.ImageButton()
        Me.cmdLeggi = New Renvaren.Controls.OutlookControls.ImageButton()
        Me.cmdPrint = New Renvaren.Controls.OutlookControls.ImageButton()
        Me.cmdON = New Renvaren.Controls.OutlookControls.ImageButton()
        Me.ImgApparecchi = New System.Windows.Forms.ImageList()
        Me.BasePanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'KeyDescriptor1
        '
        Me.KeyDescriptor1.Bounds = New System.Drawing.Rectangle(2, 1, 36, 34)
        Me.KeyDescriptor1.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.KeyDescriptor1.ForeColor = System.Drawing.Color.White
        Me.KeyDescriptor1.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.Vertical)
        Me.KeyDescriptor1.Keys = CType(System.Windows.Forms.Keys.D7, System.Windows.Forms.Keys)
        Me.KeyDescriptor1.KeyText = "D7"
        Me.KeyDescriptor1.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.KeyValue
        Me.KeyDescriptor1.Name = "Key7"
        Me.KeyDescriptor1.SelectedForeColor = System.Drawing.Color.White
        Me.KeyDescriptor1.Text = "7"
        Me.KeyDescriptor1.TextAlignment = Renvaren.Controls.Keyboard.Alignment.MiddleCenter
        '
        'KeyDescriptor2
        '
        Me.KeyDescriptor2.Bounds = New System.Drawing.Rectangle(40, 1, 36, 34)
        Me.KeyDescriptor2.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.KeyDescriptor2.ForeColor = System.Drawing.Color.White
        Me.KeyDescriptor2.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.Vertical)
        Me.KeyDescriptor2.Keys = CType(System.Windows.Forms.Keys.D8, System.Windows.Forms.Keys)
        Me.KeyDescriptor2.KeyText = "D8"
        Me.KeyDescriptor2.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.KeyValue
        Me.KeyDescriptor2.Name = "Key8"
        Me.KeyDescriptor2.SelectedForeColor = System.Drawing.Color.White
        Me.KeyDescriptor2.Text = "8"
        Me.KeyDescriptor2.TextAlignment = Renvaren.Controls.Keyboard.Alignment.MiddleCenter
        '
        'Key9
        '
        Me.Key9.Bounds = New System.Drawing.Rectangle(78, 1, 36, 34)
        Me.Key9.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.Key9.ForeColor = System.Drawing.Color.White
        Me.Key9.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.Vertical)
        Me.Key9.Keys = CType(System.Windows.Forms.Keys.D9, System.Windows.Forms.Keys)
        Me.Key9.KeyText = "D9"
        Me.Key9.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.KeyValue
        Me.Key9.Name = Nothing
        Me.Key9.SelectedForeColor = System.Drawing.Color.White
        Me.Key9.Text = "9"
        Me.Key9.TextAlignment = Renvaren.Controls.Keyboard.Alignment.MiddleCenter
        '
        'Key4
        '
        Me.Key4.Bounds = New System.Drawing.Rectangle(2, 37, 36, 34)
        Me.Key4.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.Key4.ForeColor = System.Drawing.Color.White
        Me.Key4.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.Vertical)
        Me.Key4.Keys = CType(System.Windows.Forms.Keys.D4, System.Windows.Forms.Keys)
        Me.Key4.KeyText = "D4"
        Me.Key4.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.KeyValue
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
        Me.KeyDescriptor3.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.Vertical)
        Me.KeyDescriptor3.Keys = CType(System.Windows.Forms.Keys.D5, System.Windows.Forms.Keys)
        Me.KeyDescriptor3.KeyText = "D5"
        Me.KeyDescriptor3.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.KeyValue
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
        Me.Key6.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.Vertical)
        Me.Key6.Keys = CType(System.Windows.Forms.Keys.D6, System.Windows.Forms.Keys)
        Me.Key6.KeyText = "D6"
        Me.Key6.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.KeyValue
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
        Me.Key1.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.Vertical)
        Me.Key1.Keys = CType(System.Windows.Forms.Keys.D1, System.Windows.Forms.Keys)
        Me.Key1.KeyText = "D1"
        Me.Key1.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.KeyValue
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
        Me.Key2.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.Vertical)
        Me.Key2.Keys = CType(System.Windows.Forms.Keys.D2, System.Windows.Forms.Keys)
        Me.Key2.KeyText = "D2"
        Me.Key2.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.KeyValue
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
        Me.Key3.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.Vertical)
        Me.Key3.Keys = CType(System.Windows.Forms.Keys.D3, System.Windows.Forms.Keys)
        Me.Key3.KeyText = "D3"
        Me.Key3.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.KeyValue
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
        Me.Key0.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.Vertical)
        Me.Key0.Keys = CType(System.Windows.Forms.Keys.D0, System.Windows.Forms.Keys)
        Me.Key0.KeyText = "D0"
        Me.Key0.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.KeyValue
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
        Me.KeyClear.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.LightCoral, System.Drawing.Color.Brown, Renvaren.Controls.Keyboard.FillDirection.Vertical)
        Me.KeyClear.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.Static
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
        Me.KeyOK.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.LightGreen, System.Drawing.Color.DarkGreen, Renvaren.Controls.Keyboard.FillDirection.Vertical)
        Me.KeyOK.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.Static
        Me.KeyOK.Name = Nothing
        Me.KeyOK.SelectedForeColor = System.Drawing.Color.White
        Me.KeyOK.Text = "OK"
        Me.KeyOK.TextAlignment = Renvaren.Controls.Keyboard.Alignment.MiddleCenter
        '
        'cmdStart
        '
        Me.cmdStart.BackColor = System.Drawing.Color.MediumPurple
        Me.cmdStart.BorderColor = System.Drawing.Color.Indigo
        Me.cmdStart.ButtonStyle = Renvaren.Controls.OutlookControls.ImageButton.ButtonType.RoundCorners
        Me.cmdStart.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.cmdStart.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.cmdStart.Location = New System.Drawing.Point(-2, 246)
        Me.cmdStart.Name = "cmdStart"
        Me.cmdStart.Size = New System.Drawing.Size(57, 36)
        Me.cmdStart.TabIndex = 18
        Me.cmdStart.Text = "Avvia"
        '
        'cmdSalva
        '
        Me.cmdSalva.BackColor = System.Drawing.Color.SeaGreen
        Me.cmdSalva.BorderColor = System.Drawing.Color.DarkGreen
        Me.cmdSalva.ButtonStyle = Renvaren.Controls.OutlookControls.ImageButton.ButtonType.RoundCorners
        Me.cmdSalva.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.cmdSalva.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.cmdSalva.Location = New System.Drawing.Point(147, 282)
        Me.cmdSalva.Name = "cmdSalva"
        Me.cmdSalva.Size = New System.Drawing.Size(90, 38)
        Me.cmdSalva.TabIndex = 17
        Me.cmdSalva.Text = "Salva"
        '
        'cmdAnnulla
        '
        Me.cmdAnnulla.BackColor = System.Drawing.Color.OrangeRed
        Me.cmdAnnulla.ButtonStyle = Renvaren.Controls.OutlookControls.ImageButton.ButtonType.RoundCorners
        Me.cmdAnnulla.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.cmdAnnulla.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.cmdAnnulla.Location = New System.Drawing.Point(55, 282)
        Me.cmdAnnulla.Name = "cmdAnnulla"
        Me.cmdAnnulla.Size = New System.Drawing.Size(92, 38)
        Me.cmdAnnulla.TabIndex = 16
        Me.cmdAnnulla.Text = "Annulla"
        '
        'BasePanel
        '
        Me.BasePanel.Controls.Add(Me.MyNumKeyB)
        Me.BasePanel.Controls.Add(Me.CmbTipoAcconto)
        Me.BasePanel.Controls.Add(Me.TransparentLabel3)
        Me.BasePanel.Controls.Add(Me.cmdIncasso)
        Me.BasePanel.Controls.Add(Me.Lstlog)
        Me.BasePanel.Controls.Add(Me.txtPz50x)
        Me.BasePanel.Controls.Add(Me.txtPz1e)
        Me.BasePanel.Controls.Add(Me.txtPz2e)
        Me.BasePanel.Controls.Add(Me.lblBorse)
        Me.BasePanel.Controls.Add(Me.tot_50)
        Me.BasePanel.Controls.Add(Me.TransparentLabel2)
        Me.BasePanel.Controls.Add(Me.tot_1)
        Me.BasePanel.Controls.Add(Me.TransparentLabel1)
        Me.BasePanel.Controls.Add(Me.LblAcconti)
        Me.BasePanel.Controls.Add(Me.tot_2)
        Me.BasePanel.Controls.Add(Me.lblPezzo2)
        Me.BasePanel.Controls.Add(Me.LblLocale)
        Me.BasePanel.Controls.Add(Me.txtLocale)
        Me.BasePanel.Controls.Add(Me.txtTot)
        Me.BasePanel.Controls.Add(Me.LblRif)
        Me.BasePanel.Controls.Add(Me.LblApparecchio)
        Me.BasePanel.Controls.Add(Me.cmbApparecchio)
        Me.BasePanel.Controls.Add(Me.chkBorse)
        Me.BasePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BasePanel.HScrollBarProperties.Enabled = False
        Me.BasePanel.HScrollBarProperties.Show = False
        Me.BasePanel.Location = New System.Drawing.Point(0, 0)
        Me.BasePanel.Name = "BasePanel"
        Me.BasePanel.Size = New System.Drawing.Size(240, 240)
        Me.BasePanel.TouchScrollBounceMode = Renvaren.Controls.CommonControls.TouchScrollBounceMode.Enabled
        Me.BasePanel.TouchScrollMode = Renvaren.Controls.CommonControls.TouchScrollMode.Enabled
        '
        'MyNumKeyB
        '
        Me.MyNumKeyB.AutoScroll = True
        Me.MyNumKeyB.BackColor = System.Drawing.Color.Silver
        Me.MyNumKeyB.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.MyNumKeyB.DebugMode = True
        Numeri.Height = 110
        Numeri.KeyDescriptors.Add(Me.KeyDescriptor1)
        Numeri.KeyDescriptors.Add(Me.KeyDescriptor2)
        Numeri.KeyDescriptors.Add(Me.Key9)
        Numeri.KeyDescriptors.Add(Me.Key4)
        Numeri.KeyDescriptors.Add(Me.KeyDescriptor3)
        Numeri.KeyDescriptors.Add(Me.Key6)
        Numeri.KeyDescriptors.Add(Me.Key1)
        Numeri.KeyDescriptors.Add(Me.Key2)
        Numeri.KeyDescriptors.Add(Me.Key3)
        Numeri.KeyDescriptors.Add(Me.Key0)
        Numeri.KeyDescriptors.Add(Me.KeyClear)
        Numeri.KeyDescriptors.Add(Me.KeyOK)
        Numeri.Name = "Numeri"
        Numeri.UseSkin = Renvaren.Controls.Keyboard.SkinType.WindowsMobile
        Numeri.Width = 160
        Me.MyNumKeyB.KeyboardLayouts.Add(Numeri)
        Me.MyNumKeyB.Location = New System.Drawing.Point(62, 182)
        Me.MyNumKeyB.Name = "MyNumKeyB"
        Me.MyNumKeyB.Size = New System.Drawing.Size(160, 110)
        Me.MyNumKeyB.Visible = False
        '
        'CmbTipoAcconto
        '
        Me.CmbTipoAcconto.BorderCornerSize = 4
        Me.CmbTipoAcconto.BorderShadow = True
        Me.CmbTipoAcconto.BorderStyle = Renvaren.Controls.RenvarenBorderStyle.Round
        Me.CmbTipoAcconto.CancelButtonFont = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.CmbTipoAcconto.Location = New System.Drawing.Point(44, 76)
        Me.CmbTipoAcconto.Name = "CmbTipoAcconto"
        Me.CmbTipoAcconto.Size = New System.Drawing.Size(177, 27)
        Me.CmbTipoAcconto.TabIndex = 166
        '
        'TransparentLabel3
        '
        Me.TransparentLabel3.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.TransparentLabel3.ForeColor = System.Drawing.Color.OrangeRed
        Me.TransparentLabel3.Location = New System.Drawing.Point(9, 84)
        Me.TransparentLabel3.Name = "TransparentLabel3"
        Me.TransparentLabel3.Size = New System.Drawing.Size(30, 13)
        Me.TransparentLabel3.Text = "Valore"
        '
        'cmdIncasso
        '
        Me.cmdIncasso.BackColor = System.Drawing.Color.Goldenrod
        Me.cmdIncasso.BorderColor = System.Drawing.Color.DarkGoldenrod
        Me.cmdIncasso.ButtonStyle = Renvaren.Controls.OutlookControls.ImageButton.ButtonType.RoundCorners
        Me.cmdIncasso.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.cmdIncasso.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.cmdIncasso.Location = New System.Drawing.Point(159, 103)
        Me.cmdIncasso.Name = "cmdIncasso"
        Me.cmdIncasso.PressedBorderColor = System.Drawing.Color.SlateGray
        Me.cmdIncasso.Size = New System.Drawing.Size(63, 36)
        Me.cmdIncasso.TabIndex = 156
        Me.cmdIncasso.Text = "Usa"
        '
        'Lstlog
        '
        Me.Lstlog.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Lstlog.Location = New System.Drawing.Point(6, 260)
        Me.Lstlog.Name = "Lstlog"
        Me.Lstlog.Size = New System.Drawing.Size(216, 80)
        Me.Lstlog.TabIndex = 147
        '
        'txtPz50x
        '
        Me.txtPz50x.BorderCornerSize = 2
        Me.txtPz50x.BorderStyle = Renvaren.Controls.RenvarenBorderStyle.Round
        Me.txtPz50x.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.txtPz50x.Location = New System.Drawing.Point(160, 208)
        Me.txtPz50x.Name = "txtPz50x"
        Me.txtPz50x.RealSelectionLength = 0
        Me.txtPz50x.RealSelectionStart = 0
        Me.txtPz50x.Size = New System.Drawing.Size(62, 21)
        Me.txtPz50x.TabIndex = 146
        '
        'txtPz1e
        '
        Me.txtPz1e.BorderCornerSize = 2
        Me.txtPz1e.BorderStyle = Renvaren.Controls.RenvarenBorderStyle.Round
        Me.txtPz1e.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.txtPz1e.Location = New System.Drawing.Point(160, 182)
        Me.txtPz1e.Name = "txtPz1e"
        Me.txtPz1e.RealSelectionLength = 0
        Me.txtPz1e.RealSelectionStart = 0
        Me.txtPz1e.Size = New System.Drawing.Size(62, 21)
        Me.txtPz1e.TabIndex = 145
        '
        'txtPz2e
        '
        Me.txtPz2e.BorderCornerSize = 2
        Me.txtPz2e.BorderStyle = Renvaren.Controls.RenvarenBorderStyle.Round
        Me.txtPz2e.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.txtPz2e.Location = New System.Drawing.Point(160, 157)
        Me.txtPz2e.Name = "txtPz2e"
        Me.txtPz2e.RealSelectionLength = 0
        Me.txtPz2e.RealSelectionStart = 0
        Me.txtPz2e.Size = New System.Drawing.Size(62, 21)
        Me.txtPz2e.TabIndex = 144
        '
        'lblBorse
        '
        Me.lblBorse.AutoSize = False
        Me.lblBorse.BackColor = System.Drawing.Color.LightGray
        Me.lblBorse.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.lblBorse.ForeColor = System.Drawing.Color.OrangeRed
        Me.lblBorse.Location = New System.Drawing.Point(143, 141)
        Me.lblBorse.Name = "lblBorse"
        Me.lblBorse.Size = New System.Drawing.Size(79, 14)
        Me.lblBorse.Text = "SACCHETTI DA"
        '
        'tot_50
        '
        Me.tot_50.BackColor = System.Drawing.Color.WhiteSmoke
        Me.tot_50.BorderColor = System.Drawing.Color.DimGray
        Me.tot_50.BorderCornerSize = 5
        Me.tot_50.ButtonSpace = 4
        Me.tot_50.ButtonTextSpace = 4
        Me.tot_50.CaretWidth = 1
        Me.tot_50.ContentMargin = New System.Drawing.Rectangle(1, 1, 1, 1)
        Me.tot_50.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.tot_50.HideSelection = False
        Me.tot_50.Location = New System.Drawing.Point(77, 208)
        Me.tot_50.Name = "tot_50"
        Me.tot_50.ReadOnly = True
        Me.tot_50.RealSelectionLength = 0
        Me.tot_50.RealSelectionStart = 0
        Me.tot_50.Size = New System.Drawing.Size(60, 20)
        Me.tot_50.TabIndex = 135
        Me.tot_50.Text = "0"
        Me.tot_50.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TransparentLabel2
        '
        Me.TransparentLabel2.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.TransparentLabel2.ForeColor = System.Drawing.Color.OrangeRed
        Me.TransparentLabel2.Location = New System.Drawing.Point(14, 210)
        Me.TransparentLabel2.Name = "TransparentLabel2"
        Me.TransparentLabel2.Size = New System.Drawing.Size(36, 13)
        Me.TransparentLabel2.Text = "50 cent"
        '
        'tot_1
        '
        Me.tot_1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.tot_1.BorderColor = System.Drawing.Color.DimGray
        Me.tot_1.BorderCornerSize = 5
        Me.tot_1.ButtonSpace = 4
        Me.tot_1.ButtonTextSpace = 4
        Me.tot_1.CaretWidth = 1
        Me.tot_1.ContentMargin = New System.Drawing.Rectangle(1, 1, 1, 1)
        Me.tot_1.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.tot_1.HideSelection = False
        Me.tot_1.Location = New System.Drawing.Point(77, 183)
        Me.tot_1.Name = "tot_1"
        Me.tot_1.ReadOnly = True
        Me.tot_1.RealSelectionLength = 0
        Me.tot_1.RealSelectionStart = 0
        Me.tot_1.Size = New System.Drawing.Size(60, 20)
        Me.tot_1.TabIndex = 133
        Me.tot_1.Text = "0"
        Me.tot_1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TransparentLabel1
        '
        Me.TransparentLabel1.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.TransparentLabel1.ForeColor = System.Drawing.Color.OrangeRed
        Me.TransparentLabel1.Location = New System.Drawing.Point(14, 184)
        Me.TransparentLabel1.Name = "TransparentLabel1"
        Me.TransparentLabel1.Size = New System.Drawing.Size(31, 13)
        Me.TransparentLabel1.Text = "1 Euro"
        '
        'LblAcconti
        '
        Me.LblAcconti.AutoSize = False
        Me.LblAcconti.BackColor = System.Drawing.Color.LightGray
        Me.LblAcconti.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.LblAcconti.ForeColor = System.Drawing.Color.OrangeRed
        Me.LblAcconti.Location = New System.Drawing.Point(10, 141)
        Me.LblAcconti.Name = "LblAcconti"
        Me.LblAcconti.Size = New System.Drawing.Size(127, 14)
        Me.LblAcconti.Text = "  DETTAGLIO"
        '
        'tot_2
        '
        Me.tot_2.BackColor = System.Drawing.Color.WhiteSmoke
        Me.tot_2.BorderColor = System.Drawing.Color.DimGray
        Me.tot_2.BorderCornerSize = 5
        Me.tot_2.ButtonSpace = 4
        Me.tot_2.ButtonTextSpace = 4
        Me.tot_2.CaretWidth = 1
        Me.tot_2.ContentMargin = New System.Drawing.Rectangle(1, 1, 1, 1)
        Me.tot_2.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.tot_2.HideSelection = False
        Me.tot_2.Location = New System.Drawing.Point(77, 158)
        Me.tot_2.Name = "tot_2"
        Me.tot_2.ReadOnly = True
        Me.tot_2.RealSelectionLength = 0
        Me.tot_2.RealSelectionStart = 0
        Me.tot_2.Size = New System.Drawing.Size(60, 20)
        Me.tot_2.TabIndex = 131
        Me.tot_2.Text = "0"
        Me.tot_2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblPezzo2
        '
        Me.lblPezzo2.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.lblPezzo2.ForeColor = System.Drawing.Color.OrangeRed
        Me.lblPezzo2.Location = New System.Drawing.Point(14, 161)
        Me.lblPezzo2.Name = "lblPezzo2"
        Me.lblPezzo2.Size = New System.Drawing.Size(31, 13)
        Me.lblPezzo2.Text = "2 Euro"
        '
        'LblLocale
        '
        Me.LblLocale.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.LblLocale.ForeColor = System.Drawing.Color.OrangeRed
        Me.LblLocale.Location = New System.Drawing.Point(7, 15)
        Me.LblLocale.Name = "LblLocale"
        Me.LblLocale.Size = New System.Drawing.Size(30, 13)
        Me.LblLocale.Text = "Locale"
        '
        'txtLocale
        '
        Me.txtLocale.BorderCornerSize = 2
        Me.txtLocale.BorderStyle = Renvaren.Controls.RenvarenBorderStyle.Round
        Me.txtLocale.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.txtLocale.Location = New System.Drawing.Point(44, 6)
        Me.txtLocale.Name = "txtLocale"
        Me.txtLocale.ReadOnly = True
        Me.txtLocale.RealSelectionLength = 0
        Me.txtLocale.RealSelectionStart = 0
        Me.txtLocale.Size = New System.Drawing.Size(177, 30)
        Me.txtLocale.TabIndex = 6
        '
        'txtTot
        '
        Me.txtTot.BorderCornerSize = 2
        Me.txtTot.BorderStyle = Renvaren.Controls.RenvarenBorderStyle.Round
        Me.txtTot.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.txtTot.Location = New System.Drawing.Point(77, 105)
        Me.txtTot.Name = "txtTot"
        Me.txtTot.RealSelectionLength = 0
        Me.txtTot.RealSelectionStart = 0
        Me.txtTot.Size = New System.Drawing.Size(60, 31)
        Me.txtTot.TabIndex = 1
        '
        'LblRif
        '
        Me.LblRif.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.LblRif.ForeColor = System.Drawing.Color.OrangeRed
        Me.LblRif.Location = New System.Drawing.Point(11, 116)
        Me.LblRif.Name = "LblRif"
        Me.LblRif.Size = New System.Drawing.Size(42, 13)
        Me.LblRif.Text = "TOTALE"
        '
        'LblApparecchio
        '
        Me.LblApparecchio.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.LblApparecchio.ForeColor = System.Drawing.Color.OrangeRed
        Me.LblApparecchio.Location = New System.Drawing.Point(7, 50)
        Me.LblApparecchio.Name = "LblApparecchio"
        Me.LblApparecchio.Size = New System.Drawing.Size(31, 13)
        Me.LblApparecchio.Text = "Appar."
        '
        'cmbApparecchio
        '
        Me.cmbApparecchio.BorderCornerSize = 2
        Me.cmbApparecchio.BorderShadow = True
        Me.cmbApparecchio.BorderStyle = Renvaren.Controls.RenvarenBorderStyle.Round
        Me.cmbApparecchio.CancelButtonFont = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.cmbApparecchio.Location = New System.Drawing.Point(44, 40)
        Me.cmbApparecchio.Name = "cmbApparecchio"
        Me.cmbApparecchio.Size = New System.Drawing.Size(177, 30)
        Me.cmbApparecchio.TabIndex = 7
        '
        'chkBorse
        '
        Me.chkBorse.Location = New System.Drawing.Point(10, 234)
        Me.chkBorse.Name = "chkBorse"
        Me.chkBorse.Size = New System.Drawing.Size(212, 20)
        Me.chkBorse.TabIndex = 4
        Me.chkBorse.Text = "Crea sacchetti "
        '
        'cmdStop
        '
        Me.cmdStop.BackColor = System.Drawing.Color.MediumPurple
        Me.cmdStop.BorderColor = System.Drawing.Color.Indigo
        Me.cmdStop.ButtonStyle = Renvaren.Controls.OutlookControls.ImageButton.ButtonType.RoundCorners
        Me.cmdStop.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.cmdStop.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.cmdStop.Location = New System.Drawing.Point(56, 246)
        Me.cmdStop.Name = "cmdStop"
        Me.cmdStop.Size = New System.Drawing.Size(56, 36)
        Me.cmdStop.TabIndex = 19
        Me.cmdStop.Text = "Stop"
        '
        'cmdLeggi
        '
        Me.cmdLeggi.BackColor = System.Drawing.Color.MediumPurple
        Me.cmdLeggi.BorderColor = System.Drawing.Color.Indigo
        Me.cmdLeggi.ButtonStyle = Renvaren.Controls.OutlookControls.ImageButton.ButtonType.RoundCorners
        Me.cmdLeggi.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.cmdLeggi.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.cmdLeggi.Location = New System.Drawing.Point(114, 246)
        Me.cmdLeggi.Name = "cmdLeggi"
        Me.cmdLeggi.Size = New System.Drawing.Size(59, 36)
        Me.cmdLeggi.TabIndex = 20
        Me.cmdLeggi.Text = "Leggi"
        '
        'cmdPrint
        '
        Me.cmdPrint.BackColor = System.Drawing.Color.MediumPurple
        Me.cmdPrint.BorderColor = System.Drawing.Color.Indigo
        Me.cmdPrint.ButtonStyle = Renvaren.Controls.OutlookControls.ImageButton.ButtonType.RoundCorners
        Me.cmdPrint.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.cmdPrint.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.cmdPrint.Location = New System.Drawing.Point(173, 246)
        Me.cmdPrint.Name = "cmdPrint"
        Me.cmdPrint.Size = New System.Drawing.Size(64, 36)
        Me.cmdPrint.TabIndex = 21
        Me.cmdPrint.Text = "Stampa"
        '
        'cmdON
        '
        Me.cmdON.BackColor = System.Drawing.Color.CornflowerBlue
        Me.cmdON.BorderColor = System.Drawing.Color.MidnightBlue
        Me.cmdON.ButtonStyle = Renvaren.Controls.OutlookControls.ImageButton.ButtonType.RoundCorners
        Me.cmdON.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.cmdON.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.cmdON.Location = New System.Drawing.Point(-1, 282)
        Me.cmdON.Name = "cmdON"
        Me.cmdON.Size = New System.Drawing.Size(56, 38)
        Me.cmdON.TabIndex = 22
        Me.cmdON.Text = "ON"
        '
        'ImgApparecchi
        '
        Me.ImgApparecchi.ImageSize = New System.Drawing.Size(20, 20)
        Me.ImgApparecchi.Images.Clear()
        Me.ImgApparecchi.Images.Add(CType(resources.GetObject("resource"), System.Drawing.Image))
        Me.ImgApparecchi.Images.Add(CType(resources.GetObject("resource1"), System.Drawing.Image))
        Me.ImgApparecchi.Images.Add(CType(resources.GetObject("resource2"), System.Drawing.Image))
        Me.ImgApparecchi.Images.Add(CType(resources.GetObject("resource3"), System.Drawing.Image))
        Me.ImgApparecchi.Images.Add(CType(resources.GetObject("resource4"), System.Drawing.Image))
        Me.ImgApparecchi.Images.Add(CType(resources.GetObject("resource5"), System.Drawing.Image))
        Me.ImgApparecchi.Images.Add(CType(resources.GetObject("resource6"), System.Drawing.Image))
        Me.ImgApparecchi.Images.Add(CType(resources.GetObject("resource7"), System.Drawing.Image))
        '
        'dtlConteggio
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(240, 320)
        Me.Controls.Add(Me.cmdON)
        Me.Controls.Add(Me.cmdPrint)
        Me.Controls.Add(Me.cmdLeggi)
        Me.Controls.Add(Me.BasePanel)
        Me.Controls.Add(Me.cmdStart)
        Me.Controls.Add(Me.cmdSalva)
        Me.Controls.Add(Me.cmdAnnulla)
        Me.Controls.Add(Me.cmdStop)
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Name = "dtlConteggio"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.BasePanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmdStart As Renvaren.Controls.OutlookControls.ImageButton
    Friend WithEvents cmdSalva As Renvaren.Controls.OutlookControls.ImageButton
    Friend WithEvents cmdAnnulla As Renvaren.Controls.OutlookControls.ImageButton
    Friend WithEvents BasePanel As Renvaren.Controls.CommonControls.TouchPanel
    Friend WithEvents LblLocale As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents txtLocale As Renvaren.Controls.CommonControls.TouchTextBox
    Friend WithEvents txtTot As Renvaren.Controls.CommonControls.TouchTextBox
    Friend WithEvents LblRif As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents LblApparecchio As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents cmbApparecchio As Renvaren.Controls.AdvancedComboBox.AdvancedComboBox
    Friend WithEvents lblPezzo2 As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents tot_50 As Renvaren.Controls.CommonControls.TouchTextBox
    Friend WithEvents TransparentLabel2 As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents tot_1 As Renvaren.Controls.CommonControls.TouchTextBox
    Friend WithEvents TransparentLabel1 As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents LblAcconti As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents tot_2 As Renvaren.Controls.CommonControls.TouchTextBox
    Friend WithEvents cmdStop As Renvaren.Controls.OutlookControls.ImageButton
    Friend WithEvents txtPz2e As Renvaren.Controls.CommonControls.TouchTextBox
    Friend WithEvents lblBorse As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents txtPz1e As Renvaren.Controls.CommonControls.TouchTextBox
    Friend WithEvents txtPz50x As Renvaren.Controls.CommonControls.TouchTextBox
    Friend WithEvents chkBorse As System.Windows.Forms.CheckBox
    Friend WithEvents Lstlog As System.Windows.Forms.ListBox
    Friend WithEvents cmdLeggi As Renvaren.Controls.OutlookControls.ImageButton
    Friend WithEvents cmdPrint As Renvaren.Controls.OutlookControls.ImageButton
    Friend WithEvents cmdON As Renvaren.Controls.OutlookControls.ImageButton
    Friend WithEvents ImgApparecchi As System.Windows.Forms.ImageList
    Friend WithEvents cmdIncasso As Renvaren.Controls.OutlookControls.ImageButton
    Friend WithEvents CmbTipoAcconto As Renvaren.Controls.AdvancedComboBox.AdvancedComboBox
    Friend WithEvents TransparentLabel3 As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents MyNumKeyB As Renvaren.Controls.Keyboard.CustomKeyboard
    Friend WithEvents KeyDescriptor1 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents KeyDescriptor2 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents Key9 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents Key4 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents KeyDescriptor3 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents Key6 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents Key1 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents Key2 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents Key3 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents Key0 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents KeyClear As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents KeyOK As Renvaren.Controls.Keyboard.KeyDescriptor

End Class
