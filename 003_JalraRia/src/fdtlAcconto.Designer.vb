<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fdtlAcconto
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fdtlAcconto))
        Me.KeyDescriptor1 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.KeyDescriptor2 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.KeyDescriptor3 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.KeyDescriptor4 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.KeyDescriptor5 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.KeyDescriptor6 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.KeyDescriptor7 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.KeyDescriptor8 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.KeyDescriptor9 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.KeyDescriptor10 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.KeyDescriptor11 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.KeyDescriptor12 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.KeyDescriptor13 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.KeyDescriptor14 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.cmdSalva = New Renvaren.Controls.OutlookControls.ImageButton
        Me.cmdAnnulla = New Renvaren.Controls.OutlookControls.ImageButton
        Me.LblLocaleNome = New System.Windows.Forms.Label
        Me.DataPanel = New Renvaren.Controls.CommonControls.TouchPanel
        Me.MyNumKeyB = New Renvaren.Controls.Keyboard.CustomKeyboard
        Me.LblAcconti = New Renvaren.Controls.CommonControls.TransparentLabel
        Me.TotUtilizzato = New Renvaren.Controls.CommonControls.TouchTextBox
        Me.TotPrelevato = New Renvaren.Controls.CommonControls.TouchTextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.LblTotI = New System.Windows.Forms.Label
        Me.CmbSocieta = New Renvaren.Controls.AdvancedComboBox.AdvancedComboBox
        Me.CmbTipoAcconto = New Renvaren.Controls.AdvancedComboBox.AdvancedComboBox
        Me.txtImporto = New Renvaren.Controls.CommonControls.TouchTextBox
        Me.Clear = New Renvaren.Controls.CommonControls.TouchTextBoxButton
        Me.LblImporto = New Renvaren.Controls.CommonControls.TransparentLabel
        Me.LblSocieta = New Renvaren.Controls.CommonControls.TransparentLabel
        Me.LblTipo = New Renvaren.Controls.CommonControls.TransparentLabel
        Me.DataPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'KeyDescriptor1
        '
        Me.KeyDescriptor1.Bounds = New System.Drawing.Rectangle(2, 1, 36, 34)
        Me.KeyDescriptor1.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.KeyDescriptor1.ForeColor = System.Drawing.Color.White
        Me.KeyDescriptor1.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.VerticalBottomUp)
        Me.KeyDescriptor1.Keys = System.Windows.Forms.Keys.D7
        Me.KeyDescriptor1.KeyText = "D7"
        Me.KeyDescriptor1.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.KeyText
        Me.KeyDescriptor1.Name = Nothing
        Me.KeyDescriptor1.SelectedForeColor = System.Drawing.Color.White
        Me.KeyDescriptor1.Text = "7"
        Me.KeyDescriptor1.TextAlignment = Renvaren.Controls.Keyboard.Alignment.MiddleCenter
        '
        'KeyDescriptor2
        '
        Me.KeyDescriptor2.Bounds = New System.Drawing.Rectangle(40, 1, 36, 34)
        Me.KeyDescriptor2.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.KeyDescriptor2.ForeColor = System.Drawing.Color.White
        Me.KeyDescriptor2.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.VerticalBottomUp)
        Me.KeyDescriptor2.Keys = System.Windows.Forms.Keys.D8
        Me.KeyDescriptor2.KeyText = "D8"
        Me.KeyDescriptor2.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.KeyText
        Me.KeyDescriptor2.SelectedForeColor = System.Drawing.Color.White
        Me.KeyDescriptor2.Text = "8"
        Me.KeyDescriptor2.TextAlignment = Renvaren.Controls.Keyboard.Alignment.MiddleCenter
        '
        'KeyDescriptor3
        '
        Me.KeyDescriptor3.Bounds = New System.Drawing.Rectangle(78, 1, 36, 34)
        Me.KeyDescriptor3.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.KeyDescriptor3.ForeColor = System.Drawing.Color.White
        Me.KeyDescriptor3.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.VerticalBottomUp)
        Me.KeyDescriptor3.Keys = System.Windows.Forms.Keys.D9
        Me.KeyDescriptor3.KeyText = "D9"
        Me.KeyDescriptor3.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.KeyText
        Me.KeyDescriptor3.SelectedForeColor = System.Drawing.Color.White
        Me.KeyDescriptor3.Text = "9"
        Me.KeyDescriptor3.TextAlignment = Renvaren.Controls.Keyboard.Alignment.MiddleCenter
        '
        'KeyDescriptor4
        '
        Me.KeyDescriptor4.BorderColor = System.Drawing.Color.Brown
        Me.KeyDescriptor4.Bounds = New System.Drawing.Rectangle(117, 1, 39, 44)
        Me.KeyDescriptor4.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.KeyDescriptor4.ForeColor = System.Drawing.Color.White
        Me.KeyDescriptor4.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.LightCoral, System.Drawing.Color.Brown, Renvaren.Controls.Keyboard.FillDirection.VerticalBottomUp)
        Me.KeyDescriptor4.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.Glyph
        Me.KeyDescriptor4.Name = Nothing
        Me.KeyDescriptor4.SelectedForeColor = System.Drawing.Color.White
        Me.KeyDescriptor4.Text = "C"
        Me.KeyDescriptor4.TextAlignment = Renvaren.Controls.Keyboard.Alignment.MiddleCenter
        '
        'KeyDescriptor5
        '
        Me.KeyDescriptor5.Bounds = New System.Drawing.Rectangle(2, 37, 36, 34)
        Me.KeyDescriptor5.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.KeyDescriptor5.ForeColor = System.Drawing.Color.White
        Me.KeyDescriptor5.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.VerticalBottomUp)
        Me.KeyDescriptor5.Keys = System.Windows.Forms.Keys.D4
        Me.KeyDescriptor5.KeyText = "D4"
        Me.KeyDescriptor5.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.KeyText
        Me.KeyDescriptor5.Name = Nothing
        Me.KeyDescriptor5.SelectedForeColor = System.Drawing.Color.White
        Me.KeyDescriptor5.Text = "4"
        Me.KeyDescriptor5.TextAlignment = Renvaren.Controls.Keyboard.Alignment.MiddleCenter
        '
        'KeyDescriptor6
        '
        Me.KeyDescriptor6.Bounds = New System.Drawing.Rectangle(40, 37, 36, 34)
        Me.KeyDescriptor6.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.KeyDescriptor6.ForeColor = System.Drawing.Color.White
        Me.KeyDescriptor6.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.VerticalBottomUp)
        Me.KeyDescriptor6.Keys = System.Windows.Forms.Keys.D5
        Me.KeyDescriptor6.KeyText = "D5"
        Me.KeyDescriptor6.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.KeyText
        Me.KeyDescriptor6.Name = Nothing
        Me.KeyDescriptor6.SelectedForeColor = System.Drawing.Color.White
        Me.KeyDescriptor6.Text = "5"
        Me.KeyDescriptor6.TextAlignment = Renvaren.Controls.Keyboard.Alignment.MiddleCenter
        '
        'KeyDescriptor7
        '
        Me.KeyDescriptor7.Bounds = New System.Drawing.Rectangle(78, 37, 36, 34)
        Me.KeyDescriptor7.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.KeyDescriptor7.ForeColor = System.Drawing.Color.White
        Me.KeyDescriptor7.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.VerticalBottomUp)
        Me.KeyDescriptor7.Keys = System.Windows.Forms.Keys.D6
        Me.KeyDescriptor7.KeyText = "D6"
        Me.KeyDescriptor7.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.KeyText
        Me.KeyDescriptor7.SelectedForeColor = System.Drawing.Color.White
        Me.KeyDescriptor7.Text = "6"
        Me.KeyDescriptor7.TextAlignment = Renvaren.Controls.Keyboard.Alignment.MiddleCenter
        '
        'KeyDescriptor8
        '
        Me.KeyDescriptor8.Bounds = New System.Drawing.Rectangle(2, 73, 36, 34)
        Me.KeyDescriptor8.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.KeyDescriptor8.ForeColor = System.Drawing.Color.White
        Me.KeyDescriptor8.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.VerticalBottomUp)
        Me.KeyDescriptor8.Keys = System.Windows.Forms.Keys.D1
        Me.KeyDescriptor8.KeyText = "D1"
        Me.KeyDescriptor8.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.KeyText
        Me.KeyDescriptor8.SelectedForeColor = System.Drawing.Color.White
        Me.KeyDescriptor8.Text = "1"
        Me.KeyDescriptor8.TextAlignment = Renvaren.Controls.Keyboard.Alignment.MiddleCenter
        '
        'KeyDescriptor9
        '
        Me.KeyDescriptor9.Bounds = New System.Drawing.Rectangle(40, 73, 36, 34)
        Me.KeyDescriptor9.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.KeyDescriptor9.ForeColor = System.Drawing.Color.White
        Me.KeyDescriptor9.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.VerticalBottomUp)
        Me.KeyDescriptor9.Keys = System.Windows.Forms.Keys.D2
        Me.KeyDescriptor9.KeyText = "D2"
        Me.KeyDescriptor9.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.KeyText
        Me.KeyDescriptor9.Name = Nothing
        Me.KeyDescriptor9.SelectedForeColor = System.Drawing.Color.White
        Me.KeyDescriptor9.Text = "2"
        Me.KeyDescriptor9.TextAlignment = Renvaren.Controls.Keyboard.Alignment.MiddleCenter
        '
        'KeyDescriptor10
        '
        Me.KeyDescriptor10.Bounds = New System.Drawing.Rectangle(78, 73, 36, 34)
        Me.KeyDescriptor10.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.KeyDescriptor10.ForeColor = System.Drawing.Color.White
        Me.KeyDescriptor10.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.VerticalBottomUp)
        Me.KeyDescriptor10.Keys = System.Windows.Forms.Keys.D3
        Me.KeyDescriptor10.KeyText = "D3"
        Me.KeyDescriptor10.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.KeyText
        Me.KeyDescriptor10.Name = Nothing
        Me.KeyDescriptor10.SelectedForeColor = System.Drawing.Color.White
        Me.KeyDescriptor10.Text = "3"
        Me.KeyDescriptor10.TextAlignment = Renvaren.Controls.Keyboard.Alignment.MiddleCenter
        '
        'KeyDescriptor11
        '
        Me.KeyDescriptor11.Bounds = New System.Drawing.Rectangle(2, 109, 74, 34)
        Me.KeyDescriptor11.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.KeyDescriptor11.ForeColor = System.Drawing.Color.White
        Me.KeyDescriptor11.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.VerticalBottomUp)
        Me.KeyDescriptor11.Keys = System.Windows.Forms.Keys.D0
        Me.KeyDescriptor11.KeyText = "D0"
        Me.KeyDescriptor11.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.KeyText
        Me.KeyDescriptor11.SelectedForeColor = System.Drawing.Color.White
        Me.KeyDescriptor11.Text = "0"
        Me.KeyDescriptor11.TextAlignment = Renvaren.Controls.Keyboard.Alignment.MiddleCenter
        '
        'KeyDescriptor12
        '
        Me.KeyDescriptor12.BorderColor = System.Drawing.Color.SteelBlue
        Me.KeyDescriptor12.Bounds = New System.Drawing.Rectangle(117, 109, 39, 34)
        Me.KeyDescriptor12.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.KeyDescriptor12.ForeColor = System.Drawing.Color.White
        Me.KeyDescriptor12.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.PeachPuff, System.Drawing.Color.DarkOrange, Renvaren.Controls.Keyboard.FillDirection.VerticalBottomUp)
        Me.KeyDescriptor12.KeyText = "CE"
        Me.KeyDescriptor12.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.Glyph
        Me.KeyDescriptor12.Name = Nothing
        Me.KeyDescriptor12.SelectedForeColor = System.Drawing.Color.White
        Me.KeyDescriptor12.Text = "Ce"
        Me.KeyDescriptor12.TextAlignment = Renvaren.Controls.Keyboard.Alignment.MiddleCenter
        '
        'KeyDescriptor13
        '
        Me.KeyDescriptor13.BorderColor = System.Drawing.Color.DimGray
        Me.KeyDescriptor13.Bounds = New System.Drawing.Rectangle(78, 109, 36, 34)
        Me.KeyDescriptor13.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Bold)
        Me.KeyDescriptor13.ForeColor = System.Drawing.Color.White
        Me.KeyDescriptor13.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gainsboro, System.Drawing.Color.DimGray, Renvaren.Controls.Keyboard.FillDirection.VerticalBottomUp)
        Me.KeyDescriptor13.KeyText = ","
        Me.KeyDescriptor13.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.Glyph
        Me.KeyDescriptor13.Name = Nothing
        Me.KeyDescriptor13.SelectedForeColor = System.Drawing.Color.White
        Me.KeyDescriptor13.Text = ","
        Me.KeyDescriptor13.TextAlignment = Renvaren.Controls.Keyboard.Alignment.MiddleCenter
        '
        'KeyDescriptor14
        '
        Me.KeyDescriptor14.BorderColor = System.Drawing.Color.Green
        Me.KeyDescriptor14.Bounds = New System.Drawing.Rectangle(117, 47, 39, 60)
        Me.KeyDescriptor14.Font = New System.Drawing.Font("Tahoma", 13.0!, System.Drawing.FontStyle.Bold)
        Me.KeyDescriptor14.ForeColor = System.Drawing.Color.White
        Me.KeyDescriptor14.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.LightGreen, System.Drawing.Color.DarkGreen, Renvaren.Controls.Keyboard.FillDirection.VerticalBottomUp)
        Me.KeyDescriptor14.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.Glyph
        Me.KeyDescriptor14.Name = Nothing
        Me.KeyDescriptor14.SelectedForeColor = System.Drawing.Color.White
        Me.KeyDescriptor14.Text = "OK"
        Me.KeyDescriptor14.TextAlignment = Renvaren.Controls.Keyboard.Alignment.MiddleCenter
        '
        'cmdSalva
        '
        Me.cmdSalva.BackColor = System.Drawing.Color.SeaGreen
        Me.cmdSalva.BorderColor = System.Drawing.Color.DarkGreen
        Me.cmdSalva.ButtonStyle = Renvaren.Controls.OutlookControls.ImageButton.ButtonType.RoundedRectangle
        Me.cmdSalva.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.cmdSalva.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.cmdSalva.Location = New System.Drawing.Point(130, 282)
        Me.cmdSalva.Name = "cmdSalva"
        Me.cmdSalva.Size = New System.Drawing.Size(94, 38)
        Me.cmdSalva.TabIndex = 89
        Me.cmdSalva.Text = "Salva"
        '
        'cmdAnnulla
        '
        Me.cmdAnnulla.BackColor = System.Drawing.Color.OrangeRed
        Me.cmdAnnulla.ButtonStyle = Renvaren.Controls.OutlookControls.ImageButton.ButtonType.RoundedRectangle
        Me.cmdAnnulla.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.cmdAnnulla.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.cmdAnnulla.Location = New System.Drawing.Point(14, 282)
        Me.cmdAnnulla.Name = "cmdAnnulla"
        Me.cmdAnnulla.Size = New System.Drawing.Size(95, 38)
        Me.cmdAnnulla.TabIndex = 88
        Me.cmdAnnulla.Text = "Annulla"
        '
        'LblLocaleNome
        '
        Me.LblLocaleNome.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.LblLocaleNome.Location = New System.Drawing.Point(4, 4)
        Me.LblLocaleNome.Name = "LblLocaleNome"
        Me.LblLocaleNome.Size = New System.Drawing.Size(232, 16)
        '
        'DataPanel
        '
        Me.DataPanel.Controls.Add(Me.MyNumKeyB)
        Me.DataPanel.Controls.Add(Me.LblAcconti)
        Me.DataPanel.Controls.Add(Me.TotUtilizzato)
        Me.DataPanel.Controls.Add(Me.TotPrelevato)
        Me.DataPanel.Controls.Add(Me.Label1)
        Me.DataPanel.Controls.Add(Me.LblTotI)
        Me.DataPanel.Controls.Add(Me.CmbSocieta)
        Me.DataPanel.Controls.Add(Me.CmbTipoAcconto)
        Me.DataPanel.Controls.Add(Me.txtImporto)
        Me.DataPanel.Controls.Add(Me.LblImporto)
        Me.DataPanel.Controls.Add(Me.LblSocieta)
        Me.DataPanel.Controls.Add(Me.LblTipo)
        Me.DataPanel.Location = New System.Drawing.Point(0, 24)
        Me.DataPanel.Name = "DataPanel"
        Me.DataPanel.Size = New System.Drawing.Size(240, 246)
        '
        'MyNumKeyB
        '
        Me.MyNumKeyB.AutoScroll = True
        Me.MyNumKeyB.BackColor = System.Drawing.Color.Silver
        Me.MyNumKeyB.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.MyNumKeyB.DebugMode = True
        Layout1.Height = 147
        Layout1.KeyDescriptors.Add(Me.KeyDescriptor1)
        Layout1.KeyDescriptors.Add(Me.KeyDescriptor2)
        Layout1.KeyDescriptors.Add(Me.KeyDescriptor3)
        Layout1.KeyDescriptors.Add(Me.KeyDescriptor4)
        Layout1.KeyDescriptors.Add(Me.KeyDescriptor5)
        Layout1.KeyDescriptors.Add(Me.KeyDescriptor6)
        Layout1.KeyDescriptors.Add(Me.KeyDescriptor7)
        Layout1.KeyDescriptors.Add(Me.KeyDescriptor8)
        Layout1.KeyDescriptors.Add(Me.KeyDescriptor9)
        Layout1.KeyDescriptors.Add(Me.KeyDescriptor10)
        Layout1.KeyDescriptors.Add(Me.KeyDescriptor11)
        Layout1.KeyDescriptors.Add(Me.KeyDescriptor12)
        Layout1.KeyDescriptors.Add(Me.KeyDescriptor13)
        Layout1.KeyDescriptors.Add(Me.KeyDescriptor14)
        Layout1.Name = "Numeri"
        Layout1.UseSkin = Renvaren.Controls.Keyboard.SkinType.System
        Layout1.Width = 160
        Me.MyNumKeyB.KeyboardLayouts.Add(Layout1)
        Me.MyNumKeyB.Location = New System.Drawing.Point(55, 218)
        Me.MyNumKeyB.Name = "MyNumKeyB"
        Me.MyNumKeyB.Size = New System.Drawing.Size(160, 147)
        Me.MyNumKeyB.Visible = False
        '
        'LblAcconti
        '
        Me.LblAcconti.AutoSize = False
        Me.LblAcconti.BackColor = System.Drawing.Color.LightGray
        Me.LblAcconti.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.LblAcconti.ForeColor = System.Drawing.Color.OrangeRed
        Me.LblAcconti.Location = New System.Drawing.Point(8, 158)
        Me.LblAcconti.Name = "LblAcconti"
        Me.LblAcconti.Size = New System.Drawing.Size(209, 13)
        Me.LblAcconti.Text = "  SALDO ACCONTI"
        '
        'TotUtilizzato
        '
        Me.TotUtilizzato.BackColor = System.Drawing.Color.WhiteSmoke
        Me.TotUtilizzato.BorderColor = System.Drawing.Color.DimGray
        Me.TotUtilizzato.ButtonSpace = 4
        Me.TotUtilizzato.ButtonTextSpace = 4
        Me.TotUtilizzato.CaretWidth = 1
        Me.TotUtilizzato.ContentMargin = New System.Drawing.Rectangle(1, 1, 1, 1)
        Me.TotUtilizzato.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.TotUtilizzato.HideSelection = False
        Me.TotUtilizzato.Location = New System.Drawing.Point(113, 195)
        Me.TotUtilizzato.Name = "TotUtilizzato"
        Me.TotUtilizzato.ReadOnly = True
        Me.TotUtilizzato.RealSelectionLength = 0
        Me.TotUtilizzato.RealSelectionStart = 0
        Me.TotUtilizzato.Size = New System.Drawing.Size(104, 20)
        Me.TotUtilizzato.TabIndex = 130
        Me.TotUtilizzato.Text = "0"
        Me.TotUtilizzato.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TotPrelevato
        '
        Me.TotPrelevato.BackColor = System.Drawing.Color.WhiteSmoke
        Me.TotPrelevato.BorderColor = System.Drawing.Color.DimGray
        Me.TotPrelevato.ButtonSpace = 4
        Me.TotPrelevato.ButtonTextSpace = 4
        Me.TotPrelevato.CaretWidth = 1
        Me.TotPrelevato.ContentMargin = New System.Drawing.Rectangle(1, 1, 1, 1)
        Me.TotPrelevato.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.TotPrelevato.HideSelection = False
        Me.TotPrelevato.Location = New System.Drawing.Point(113, 174)
        Me.TotPrelevato.Name = "TotPrelevato"
        Me.TotPrelevato.ReadOnly = True
        Me.TotPrelevato.RealSelectionLength = 0
        Me.TotPrelevato.RealSelectionStart = 0
        Me.TotPrelevato.Size = New System.Drawing.Size(104, 20)
        Me.TotPrelevato.TabIndex = 129
        Me.TotPrelevato.Text = "0"
        Me.TotPrelevato.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label1.Location = New System.Drawing.Point(6, 199)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(66, 17)
        Me.Label1.Text = "Utilizzati"
        '
        'LblTotI
        '
        Me.LblTotI.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.LblTotI.Location = New System.Drawing.Point(5, 180)
        Me.LblTotI.Name = "LblTotI"
        Me.LblTotI.Size = New System.Drawing.Size(66, 17)
        Me.LblTotI.Text = "Prelevati"
        '
        'CmbSocieta
        '
        Me.CmbSocieta.BorderCornerSize = 4
        Me.CmbSocieta.BorderShadow = True
        Me.CmbSocieta.BorderStyle = Renvaren.Controls.RenvarenBorderStyle.RoundedRect
        Me.CmbSocieta.CancelButtonFont = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.CmbSocieta.Location = New System.Drawing.Point(7, 85)
        Me.CmbSocieta.Name = "CmbSocieta"
        Me.CmbSocieta.Size = New System.Drawing.Size(211, 29)
        Me.CmbSocieta.TabIndex = 1
        '
        'CmbTipoAcconto
        '
        Me.CmbTipoAcconto.BorderCornerSize = 4
        Me.CmbTipoAcconto.BorderShadow = True
        Me.CmbTipoAcconto.BorderStyle = Renvaren.Controls.RenvarenBorderStyle.RoundedRect
        Me.CmbTipoAcconto.CancelButtonFont = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.CmbTipoAcconto.Location = New System.Drawing.Point(10, 26)
        Me.CmbTipoAcconto.Name = "CmbTipoAcconto"
        Me.CmbTipoAcconto.Size = New System.Drawing.Size(205, 29)
        Me.CmbTipoAcconto.TabIndex = 0
        '
        'txtImporto
        '
        Me.txtImporto.Buttons.Add(Me.Clear)
        Me.txtImporto.DefaultTextFont = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Bold)
        Me.txtImporto.HideSelection = False
        Me.txtImporto.Location = New System.Drawing.Point(65, 124)
        Me.txtImporto.Name = "txtImporto"
        Me.txtImporto.RealSelectionLength = 0
        Me.txtImporto.RealSelectionStart = 0
        Me.txtImporto.Size = New System.Drawing.Size(150, 28)
        Me.txtImporto.TabIndex = 2
        Me.txtImporto.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Clear
        '
        Me.Clear.Alignment = Renvaren.Controls.CommonControls.TouchTextBoxButtonAlignment.Far
        Me.Clear.Image = CType(resources.GetObject("Clear.Image"), System.Drawing.Image)
        Me.Clear.Name = "Clear"
        '
        'LblImporto
        '
        Me.LblImporto.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.LblImporto.ForeColor = System.Drawing.Color.OrangeRed
        Me.LblImporto.Location = New System.Drawing.Point(10, 133)
        Me.LblImporto.Name = "LblImporto"
        Me.LblImporto.Size = New System.Drawing.Size(38, 13)
        Me.LblImporto.Text = "Importo"
        '
        'LblSocieta
        '
        Me.LblSocieta.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.LblSocieta.ForeColor = System.Drawing.Color.OrangeRed
        Me.LblSocieta.Location = New System.Drawing.Point(10, 66)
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
        Me.LblTipo.Size = New System.Drawing.Size(62, 13)
        Me.LblTipo.Text = "Tipo Acconto"
        '
        'fdtlAcconto
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(240, 320)
        Me.ControlBox = False
        Me.Controls.Add(Me.DataPanel)
        Me.Controls.Add(Me.LblLocaleNome)
        Me.Controls.Add(Me.cmdSalva)
        Me.Controls.Add(Me.cmdAnnulla)
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Name = "fdtlAcconto"
        Me.Text = "Acconto"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.DataPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmdSalva As Renvaren.Controls.OutlookControls.ImageButton
    Friend WithEvents cmdAnnulla As Renvaren.Controls.OutlookControls.ImageButton
    Friend WithEvents LblLocaleNome As System.Windows.Forms.Label
    Friend WithEvents DataPanel As Renvaren.Controls.CommonControls.TouchPanel
    Friend WithEvents txtImporto As Renvaren.Controls.CommonControls.TouchTextBox
    Friend WithEvents Clear As Renvaren.Controls.CommonControls.TouchTextBoxButton
    Friend WithEvents LblImporto As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents LblSocieta As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents LblTipo As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents MyNumKeyB As Renvaren.Controls.Keyboard.CustomKeyboard
    Friend WithEvents CmbTipoAcconto As Renvaren.Controls.AdvancedComboBox.AdvancedComboBox
    Friend WithEvents CmbSocieta As Renvaren.Controls.AdvancedComboBox.AdvancedComboBox
    Friend WithEvents KeyDescriptor1 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents KeyDescriptor2 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents KeyDescriptor3 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents KeyDescriptor4 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents KeyDescriptor5 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents KeyDescriptor6 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents KeyDescriptor7 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents KeyDescriptor8 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents KeyDescriptor9 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents KeyDescriptor10 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents KeyDescriptor11 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents KeyDescriptor12 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents KeyDescriptor13 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents KeyDescriptor14 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents LblAcconti As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents TotUtilizzato As Renvaren.Controls.CommonControls.TouchTextBox
    Friend WithEvents TotPrelevato As Renvaren.Controls.CommonControls.TouchTextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents LblTotI As System.Windows.Forms.Label
End Class
