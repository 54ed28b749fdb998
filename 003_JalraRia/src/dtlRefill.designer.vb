<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dtlRefill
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dtlRefill))
        Dim Numeri As Renvaren.Controls.Keyboard.Layout = New Renvaren.Controls.Keyboard.Layout
        Me.Key7 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.Key8 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.Key9 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.KeyClear = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.Key4 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.KeyDescriptor1 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.Key6 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.KeyDescriptor2 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.Key2 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.Key3 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.Key0 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.KeyDescriptor3 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.KeyDescriptor4 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.KeyOK = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.LblInfo = New System.Windows.Forms.Label
        Me.MyNumKeyB = New Renvaren.Controls.Keyboard.CustomKeyboard
        Me.cmdSalva = New Renvaren.Controls.OutlookControls.ImageButton
        Me.TouchTextBoxButton1 = New Renvaren.Controls.CommonControls.TouchTextBoxButton
        Me.cmdAnnulla = New Renvaren.Controls.OutlookControls.ImageButton
        Me.LblTipo = New Renvaren.Controls.CommonControls.TransparentLabel
        Me.txtImporto = New Renvaren.Controls.CommonControls.TouchTextBox
        Me.LblApparecchio = New System.Windows.Forms.Label
        Me.CmbTipoAcconto = New Renvaren.Controls.AdvancedComboBox.AdvancedComboBox
        Me.TransparentLabel1 = New Renvaren.Controls.CommonControls.TransparentLabel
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
        Me.Key7.TextAlignment = Renvaren.Controls.Keyboard.Alignment.Center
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
        Me.Key8.TextAlignment = Renvaren.Controls.Keyboard.Alignment.Center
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
        Me.Key9.TextAlignment = Renvaren.Controls.Keyboard.Alignment.Center
        '
        'KeyClear
        '
        Me.KeyClear.BorderColor = System.Drawing.Color.Brown
        Me.KeyClear.Bounds = New System.Drawing.Rectangle(117, 1, 39, 44)
        Me.KeyClear.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.KeyClear.ForeColor = System.Drawing.Color.White
        Me.KeyClear.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.LightCoral, System.Drawing.Color.Brown, Renvaren.Controls.Keyboard.FillDirection.LeftToRight)
        Me.KeyClear.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.Undefined
        Me.KeyClear.Name = Nothing
        Me.KeyClear.SelectedForeColor = System.Drawing.Color.White
        Me.KeyClear.Text = "C"
        Me.KeyClear.TextAlignment = Renvaren.Controls.Keyboard.Alignment.Center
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
        Me.Key4.TextAlignment = Renvaren.Controls.Keyboard.Alignment.Center
        '
        'KeyDescriptor1
        '
        Me.KeyDescriptor1.Bounds = New System.Drawing.Rectangle(40, 37, 36, 34)
        Me.KeyDescriptor1.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.KeyDescriptor1.ForeColor = System.Drawing.Color.White
        Me.KeyDescriptor1.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.LeftToRight)
        Me.KeyDescriptor1.Keys = System.Windows.Forms.Keys.D5
        Me.KeyDescriptor1.KeyText = "D5"
        Me.KeyDescriptor1.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.KeyText
        Me.KeyDescriptor1.Name = "Key5"
        Me.KeyDescriptor1.SelectedForeColor = System.Drawing.Color.White
        Me.KeyDescriptor1.Text = "5"
        Me.KeyDescriptor1.TextAlignment = Renvaren.Controls.Keyboard.Alignment.Center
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
        Me.Key6.TextAlignment = Renvaren.Controls.Keyboard.Alignment.Center
        '
        'KeyDescriptor2
        '
        Me.KeyDescriptor2.Bounds = New System.Drawing.Rectangle(2, 73, 36, 34)
        Me.KeyDescriptor2.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.KeyDescriptor2.ForeColor = System.Drawing.Color.White
        Me.KeyDescriptor2.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.LeftToRight)
        Me.KeyDescriptor2.Keys = System.Windows.Forms.Keys.D1
        Me.KeyDescriptor2.KeyText = "D1"
        Me.KeyDescriptor2.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.KeyText
        Me.KeyDescriptor2.Name = Nothing
        Me.KeyDescriptor2.SelectedForeColor = System.Drawing.Color.White
        Me.KeyDescriptor2.Text = "1"
        Me.KeyDescriptor2.TextAlignment = Renvaren.Controls.Keyboard.Alignment.Center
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
        Me.Key2.TextAlignment = Renvaren.Controls.Keyboard.Alignment.Center
        '
        'Key3
        '
        Me.Key3.Bounds = New System.Drawing.Rectangle(78, 73, 36, 34)
        Me.Key3.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.Key3.ForeColor = System.Drawing.Color.White
        Me.Key3.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.LeftToRight)
        Me.Key3.Keys = System.Windows.Forms.Keys.D3
        Me.Key3.KeyText = "D3"
        Me.Key3.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.KeyText
        Me.Key3.Name = Nothing
        Me.Key3.SelectedForeColor = System.Drawing.Color.White
        Me.Key3.Text = "3"
        Me.Key3.TextAlignment = Renvaren.Controls.Keyboard.Alignment.Center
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
        Me.Key0.TextAlignment = Renvaren.Controls.Keyboard.Alignment.Center
        '
        'KeyDescriptor3
        '
        Me.KeyDescriptor3.BorderColor = System.Drawing.Color.Coral
        Me.KeyDescriptor3.Bounds = New System.Drawing.Rectangle(117, 109, 39, 34)
        Me.KeyDescriptor3.Font = New System.Drawing.Font("Tahoma", 13.0!, System.Drawing.FontStyle.Bold)
        Me.KeyDescriptor3.ForeColor = System.Drawing.Color.White
        Me.KeyDescriptor3.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.MistyRose, System.Drawing.Color.Coral, Renvaren.Controls.Keyboard.FillDirection.LeftToRight)
        Me.KeyDescriptor3.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.Undefined
        Me.KeyDescriptor3.Name = "KeyCE"
        Me.KeyDescriptor3.SelectedForeColor = System.Drawing.Color.White
        Me.KeyDescriptor3.Text = "CE"
        Me.KeyDescriptor3.TextAlignment = Renvaren.Controls.Keyboard.Alignment.Center
        '
        'KeyDescriptor4
        '
        Me.KeyDescriptor4.BorderColor = System.Drawing.Color.DimGray
        Me.KeyDescriptor4.Bounds = New System.Drawing.Rectangle(78, 109, 36, 34)
        Me.KeyDescriptor4.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Bold)
        Me.KeyDescriptor4.ForeColor = System.Drawing.Color.White
        Me.KeyDescriptor4.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gainsboro, System.Drawing.Color.DimGray, Renvaren.Controls.Keyboard.FillDirection.LeftToRight)
        Me.KeyDescriptor4.KeyText = ","
        Me.KeyDescriptor4.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.Undefined
        Me.KeyDescriptor4.Name = "KeyPunto"
        Me.KeyDescriptor4.SelectedForeColor = System.Drawing.Color.White
        Me.KeyDescriptor4.Text = ","
        Me.KeyDescriptor4.TextAlignment = Renvaren.Controls.Keyboard.Alignment.Center
        '
        'KeyOK
        '
        Me.KeyOK.BorderColor = System.Drawing.Color.Green
        Me.KeyOK.Bounds = New System.Drawing.Rectangle(117, 47, 39, 60)
        Me.KeyOK.Font = New System.Drawing.Font("Tahoma", 13.0!, System.Drawing.FontStyle.Bold)
        Me.KeyOK.ForeColor = System.Drawing.Color.White
        Me.KeyOK.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.LightGreen, System.Drawing.Color.DarkGreen, Renvaren.Controls.Keyboard.FillDirection.LeftToRight)
        Me.KeyOK.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.Undefined
        Me.KeyOK.Name = Nothing
        Me.KeyOK.SelectedForeColor = System.Drawing.Color.White
        Me.KeyOK.Text = "OK"
        Me.KeyOK.TextAlignment = Renvaren.Controls.Keyboard.Alignment.Center
        '
        'LblInfo
        '
        Me.LblInfo.Location = New System.Drawing.Point(2, 32)
        Me.LblInfo.Name = "LblInfo"
        Me.LblInfo.Size = New System.Drawing.Size(236, 36)
        '
        'MyNumKeyB
        '
        Me.MyNumKeyB.AutoScroll = True
        Me.MyNumKeyB.BackColor = System.Drawing.Color.Silver
        Me.MyNumKeyB.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.MyNumKeyB.DebugMode = True
        Numeri.Height = 147
        Numeri.KeyDescriptors.Add(Me.Key7)
        Numeri.KeyDescriptors.Add(Me.Key8)
        Numeri.KeyDescriptors.Add(Me.Key9)
        Numeri.KeyDescriptors.Add(Me.KeyClear)
        Numeri.KeyDescriptors.Add(Me.Key4)
        Numeri.KeyDescriptors.Add(Me.KeyDescriptor1)
        Numeri.KeyDescriptors.Add(Me.Key6)
        Numeri.KeyDescriptors.Add(Me.KeyDescriptor2)
        Numeri.KeyDescriptors.Add(Me.Key2)
        Numeri.KeyDescriptors.Add(Me.Key3)
        Numeri.KeyDescriptors.Add(Me.Key0)
        Numeri.KeyDescriptors.Add(Me.KeyDescriptor3)
        Numeri.KeyDescriptors.Add(Me.KeyDescriptor4)
        Numeri.KeyDescriptors.Add(Me.KeyOK)
        Numeri.Name = "Numeri"
        Numeri.UseSkin = Renvaren.Controls.Keyboard.SkinType.Mobile
        Numeri.Width = 160
        Me.MyNumKeyB.KeyboardLayouts.Add(Numeri)
        Me.MyNumKeyB.Location = New System.Drawing.Point(66, 134)
        Me.MyNumKeyB.Name = "MyNumKeyB"
        Me.MyNumKeyB.Size = New System.Drawing.Size(160, 147)
        Me.MyNumKeyB.Visible = False
        '
        'cmdSalva
        '
        Me.cmdSalva.BackColor = System.Drawing.Color.SeaGreen
        Me.cmdSalva.BorderColor = System.Drawing.Color.DarkGreen
        Me.cmdSalva.ButtonStyle = Renvaren.Controls.OutlookControls.ImageButton.ButtonType.Framed
        Me.cmdSalva.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.cmdSalva.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.cmdSalva.Location = New System.Drawing.Point(132, 249)
        Me.cmdSalva.Name = "cmdSalva"
        Me.cmdSalva.Size = New System.Drawing.Size(94, 38)
        Me.cmdSalva.TabIndex = 103
        Me.cmdSalva.Text = "Salva"
        '
        'TouchTextBoxButton1
        '
        Me.TouchTextBoxButton1.Alignment = Renvaren.Controls.CommonControls.TouchTextBoxButtonAlignment.Right
        Me.TouchTextBoxButton1.Image = CType(resources.GetObject("TouchTextBoxButton1.Image"), System.Drawing.Image)
        Me.TouchTextBoxButton1.Name = "TouchTextBoxButton1"
        '
        'cmdAnnulla
        '
        Me.cmdAnnulla.BackColor = System.Drawing.Color.OrangeRed
        Me.cmdAnnulla.ButtonStyle = Renvaren.Controls.OutlookControls.ImageButton.ButtonType.Framed
        Me.cmdAnnulla.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.cmdAnnulla.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.cmdAnnulla.Location = New System.Drawing.Point(16, 249)
        Me.cmdAnnulla.Name = "cmdAnnulla"
        Me.cmdAnnulla.Size = New System.Drawing.Size(95, 38)
        Me.cmdAnnulla.TabIndex = 102
        Me.cmdAnnulla.Text = "Annulla"
        '
        'LblTipo
        '
        Me.LblTipo.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.LblTipo.ForeColor = System.Drawing.Color.OrangeRed
        Me.LblTipo.Location = New System.Drawing.Point(6, 86)
        Me.LblTipo.Name = "LblTipo"
        Me.LblTipo.Size = New System.Drawing.Size(38, 13)
        Me.LblTipo.Text = "Importo"
        '
        'txtImporto
        '
        Me.txtImporto.BorderColor = System.Drawing.Color.DimGray
        Me.txtImporto.Buttons.Add(Me.TouchTextBoxButton1)
        Me.txtImporto.ButtonSpace = 4
        Me.txtImporto.ButtonTextSpace = 4
        Me.txtImporto.ContentMargin = New System.Drawing.Rectangle(2, 2, 2, 2)
        Me.txtImporto.DefaultTextFont = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Italic)
        Me.txtImporto.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Bold)
        Me.txtImporto.HideSelection = False
        Me.txtImporto.Location = New System.Drawing.Point(54, 80)
        Me.txtImporto.Name = "txtImporto"
        Me.txtImporto.RealSelectionLength = 0
        Me.txtImporto.RealSelectionStart = 0
        Me.txtImporto.Size = New System.Drawing.Size(172, 26)
        Me.txtImporto.TabIndex = 101
        Me.txtImporto.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'LblApparecchio
        '
        Me.LblApparecchio.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.LblApparecchio.Location = New System.Drawing.Point(5, 7)
        Me.LblApparecchio.Name = "LblApparecchio"
        Me.LblApparecchio.Size = New System.Drawing.Size(232, 16)
        '
        'CmbTipoAcconto
        '
        Me.CmbTipoAcconto.BorderCornerSize = 4
        Me.CmbTipoAcconto.BorderShadow = True
        Me.CmbTipoAcconto.BorderStyle = Renvaren.Controls.RenvarenBorderStyle.Bumped
        Me.CmbTipoAcconto.CancelButtonFont = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.CmbTipoAcconto.Location = New System.Drawing.Point(54, 110)
        Me.CmbTipoAcconto.Name = "CmbTipoAcconto"
        Me.CmbTipoAcconto.Size = New System.Drawing.Size(172, 27)
        Me.CmbTipoAcconto.TabIndex = 107
        '
        'TransparentLabel1
        '
        Me.TransparentLabel1.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.TransparentLabel1.ForeColor = System.Drawing.Color.OrangeRed
        Me.TransparentLabel1.Location = New System.Drawing.Point(9, 117)
        Me.TransparentLabel1.Name = "TransparentLabel1"
        Me.TransparentLabel1.Size = New System.Drawing.Size(21, 13)
        Me.TransparentLabel1.Text = "Tipo"
        '
        'dtlRefill
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(240, 294)
        Me.ControlBox = False
        Me.Controls.Add(Me.MyNumKeyB)
        Me.Controls.Add(Me.CmbTipoAcconto)
        Me.Controls.Add(Me.TransparentLabel1)
        Me.Controls.Add(Me.LblInfo)
        Me.Controls.Add(Me.cmdSalva)
        Me.Controls.Add(Me.cmdAnnulla)
        Me.Controls.Add(Me.LblTipo)
        Me.Controls.Add(Me.txtImporto)
        Me.Controls.Add(Me.LblApparecchio)
        Me.Name = "dtlRefill"
        Me.Text = "Refill"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LblInfo As System.Windows.Forms.Label
    Friend WithEvents MyNumKeyB As Renvaren.Controls.Keyboard.CustomKeyboard
    Friend WithEvents cmdSalva As Renvaren.Controls.OutlookControls.ImageButton
    Friend WithEvents TouchTextBoxButton1 As Renvaren.Controls.CommonControls.TouchTextBoxButton
    Friend WithEvents cmdAnnulla As Renvaren.Controls.OutlookControls.ImageButton
    Friend WithEvents LblTipo As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents txtImporto As Renvaren.Controls.CommonControls.TouchTextBox
    Friend WithEvents LblApparecchio As System.Windows.Forms.Label
    Friend WithEvents CmbTipoAcconto As Renvaren.Controls.AdvancedComboBox.AdvancedComboBox
    Friend WithEvents TransparentLabel1 As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents Key7 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents Key8 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents Key9 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents KeyClear As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents Key4 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents KeyDescriptor1 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents Key6 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents KeyDescriptor2 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents Key2 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents Key3 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents Key0 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents KeyDescriptor3 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents KeyDescriptor4 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents KeyOK As Renvaren.Controls.Keyboard.KeyDescriptor
End Class
