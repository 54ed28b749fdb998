<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dtlImporto
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Dim Layout1 As Renvaren.Controls.Keyboard.Layout = New Renvaren.Controls.Keyboard.Layout
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dtlImporto))
        Me.KeyDescriptor1 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.KeyDescriptor2 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.Key9 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.KeyClear = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.Key4 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.Key5 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.Key6 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.Key7 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.KeyDescriptor3 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.KeyDescriptor4 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.Key0 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.KeyCE = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.KeyPunto = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.KeyDescriptor5 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.MyNumKeyB = New Renvaren.Controls.Keyboard.CustomKeyboard
        Me.cmdSalva = New Renvaren.Controls.OutlookControls.ImageButton
        Me.cmdAnnulla = New Renvaren.Controls.OutlookControls.ImageButton
        Me.txtImporto = New Renvaren.Controls.CommonControls.TouchTextBox
        Me.TouchTextBoxButton1 = New Renvaren.Controls.CommonControls.TouchTextBoxButton
        Me.LblTipo = New Renvaren.Controls.CommonControls.TransparentLabel
        Me.LblInfo = New System.Windows.Forms.Label
        Me.LblApparecchio = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'KeyDescriptor1
        '
        Me.KeyDescriptor1.Bounds = New System.Drawing.Rectangle(2, 1, 36, 34)
        Me.KeyDescriptor1.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.KeyDescriptor1.ForeColor = System.Drawing.Color.White
        Me.KeyDescriptor1.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, CType(1, Renvaren.Controls.Keyboard.FillDirection))
        Me.KeyDescriptor1.Keys = System.Windows.Forms.Keys.D7
        Me.KeyDescriptor1.KeyText = "D7"
        Me.KeyDescriptor1.KeyValueSource = CType(1, Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource)
        Me.KeyDescriptor1.Name = "Key7"
        Me.KeyDescriptor1.SelectedForeColor = System.Drawing.Color.White
        Me.KeyDescriptor1.Text = "7"
        Me.KeyDescriptor1.TextAlignment = CType(4, Renvaren.Controls.Keyboard.Alignment)
        '
        'KeyDescriptor2
        '
        Me.KeyDescriptor2.Bounds = New System.Drawing.Rectangle(40, 1, 36, 34)
        Me.KeyDescriptor2.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.KeyDescriptor2.ForeColor = System.Drawing.Color.White
        Me.KeyDescriptor2.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, CType(1, Renvaren.Controls.Keyboard.FillDirection))
        Me.KeyDescriptor2.Keys = System.Windows.Forms.Keys.D8
        Me.KeyDescriptor2.KeyText = "D8"
        Me.KeyDescriptor2.KeyValueSource = CType(1, Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource)
        Me.KeyDescriptor2.Name = "Key8"
        Me.KeyDescriptor2.SelectedForeColor = System.Drawing.Color.White
        Me.KeyDescriptor2.Text = "8"
        Me.KeyDescriptor2.TextAlignment = CType(4, Renvaren.Controls.Keyboard.Alignment)
        '
        'Key9
        '
        Me.Key9.Bounds = New System.Drawing.Rectangle(78, 1, 36, 34)
        Me.Key9.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.Key9.ForeColor = System.Drawing.Color.White
        Me.Key9.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, CType(1, Renvaren.Controls.Keyboard.FillDirection))
        Me.Key9.Keys = System.Windows.Forms.Keys.D9
        Me.Key9.KeyText = "D9"
        Me.Key9.KeyValueSource = CType(1, Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource)
        Me.Key9.Name = Nothing
        Me.Key9.SelectedForeColor = System.Drawing.Color.White
        Me.Key9.Text = "9"
        Me.Key9.TextAlignment = CType(4, Renvaren.Controls.Keyboard.Alignment)
        '
        'KeyClear
        '
        Me.KeyClear.BorderColor = System.Drawing.Color.Brown
        Me.KeyClear.Bounds = New System.Drawing.Rectangle(117, 1, 39, 44)
        Me.KeyClear.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.KeyClear.ForeColor = System.Drawing.Color.White
        Me.KeyClear.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.LightCoral, System.Drawing.Color.Brown, CType(1, Renvaren.Controls.Keyboard.FillDirection))
        Me.KeyClear.KeyValueSource = CType(0, Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource)
        Me.KeyClear.Name = Nothing
        Me.KeyClear.SelectedForeColor = System.Drawing.Color.White
        Me.KeyClear.Text = "C"
        Me.KeyClear.TextAlignment = CType(4, Renvaren.Controls.Keyboard.Alignment)
        '
        'Key4
        '
        Me.Key4.Bounds = New System.Drawing.Rectangle(2, 37, 36, 34)
        Me.Key4.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.Key4.ForeColor = System.Drawing.Color.White
        Me.Key4.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, CType(1, Renvaren.Controls.Keyboard.FillDirection))
        Me.Key4.Keys = System.Windows.Forms.Keys.D4
        Me.Key4.KeyText = "D4"
        Me.Key4.KeyValueSource = CType(1, Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource)
        Me.Key4.Name = Nothing
        Me.Key4.SelectedForeColor = System.Drawing.Color.White
        Me.Key4.Text = "4"
        Me.Key4.TextAlignment = CType(4, Renvaren.Controls.Keyboard.Alignment)
        '
        'Key5
        '
        Me.Key5.Bounds = New System.Drawing.Rectangle(40, 37, 36, 34)
        Me.Key5.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.Key5.ForeColor = System.Drawing.Color.White
        Me.Key5.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, CType(1, Renvaren.Controls.Keyboard.FillDirection))
        Me.Key5.Keys = System.Windows.Forms.Keys.D5
        Me.Key5.KeyText = "D5"
        Me.Key5.KeyValueSource = CType(1, Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource)
        Me.Key5.Name = Nothing
        Me.Key5.SelectedForeColor = System.Drawing.Color.White
        Me.Key5.Text = "5"
        Me.Key5.TextAlignment = CType(4, Renvaren.Controls.Keyboard.Alignment)
        '
        'Key6
        '
        Me.Key6.Bounds = New System.Drawing.Rectangle(78, 37, 36, 34)
        Me.Key6.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.Key6.ForeColor = System.Drawing.Color.White
        Me.Key6.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, CType(1, Renvaren.Controls.Keyboard.FillDirection))
        Me.Key6.Keys = System.Windows.Forms.Keys.D6
        Me.Key6.KeyText = "D6"
        Me.Key6.KeyValueSource = CType(1, Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource)
        Me.Key6.Name = Nothing
        Me.Key6.SelectedForeColor = System.Drawing.Color.White
        Me.Key6.Text = "6"
        Me.Key6.TextAlignment = CType(4, Renvaren.Controls.Keyboard.Alignment)
        '
        'Key7
        '
        Me.Key7.Bounds = New System.Drawing.Rectangle(2, 73, 36, 34)
        Me.Key7.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.Key7.ForeColor = System.Drawing.Color.White
        Me.Key7.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, CType(1, Renvaren.Controls.Keyboard.FillDirection))
        Me.Key7.Keys = System.Windows.Forms.Keys.D1
        Me.Key7.KeyText = "D1"
        Me.Key7.KeyValueSource = CType(1, Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource)
        Me.Key7.Name = Nothing
        Me.Key7.SelectedForeColor = System.Drawing.Color.White
        Me.Key7.Text = "1"
        Me.Key7.TextAlignment = CType(4, Renvaren.Controls.Keyboard.Alignment)
        '
        'KeyDescriptor3
        '
        Me.KeyDescriptor3.Bounds = New System.Drawing.Rectangle(40, 73, 36, 34)
        Me.KeyDescriptor3.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.KeyDescriptor3.ForeColor = System.Drawing.Color.White
        Me.KeyDescriptor3.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, CType(1, Renvaren.Controls.Keyboard.FillDirection))
        Me.KeyDescriptor3.Keys = System.Windows.Forms.Keys.D2
        Me.KeyDescriptor3.KeyText = "D2"
        Me.KeyDescriptor3.KeyValueSource = CType(1, Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource)
        Me.KeyDescriptor3.Name = "Key2"
        Me.KeyDescriptor3.SelectedForeColor = System.Drawing.Color.White
        Me.KeyDescriptor3.Text = "2"
        Me.KeyDescriptor3.TextAlignment = CType(4, Renvaren.Controls.Keyboard.Alignment)
        '
        'KeyDescriptor4
        '
        Me.KeyDescriptor4.Bounds = New System.Drawing.Rectangle(78, 73, 36, 34)
        Me.KeyDescriptor4.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.KeyDescriptor4.ForeColor = System.Drawing.Color.White
        Me.KeyDescriptor4.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, CType(1, Renvaren.Controls.Keyboard.FillDirection))
        Me.KeyDescriptor4.Keys = System.Windows.Forms.Keys.D3
        Me.KeyDescriptor4.KeyText = "D3"
        Me.KeyDescriptor4.KeyValueSource = CType(1, Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource)
        Me.KeyDescriptor4.Name = "Key3"
        Me.KeyDescriptor4.SelectedForeColor = System.Drawing.Color.White
        Me.KeyDescriptor4.Text = "3"
        Me.KeyDescriptor4.TextAlignment = CType(4, Renvaren.Controls.Keyboard.Alignment)
        '
        'Key0
        '
        Me.Key0.Bounds = New System.Drawing.Rectangle(2, 109, 74, 34)
        Me.Key0.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.Key0.ForeColor = System.Drawing.Color.White
        Me.Key0.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, CType(1, Renvaren.Controls.Keyboard.FillDirection))
        Me.Key0.Keys = System.Windows.Forms.Keys.D0
        Me.Key0.KeyText = "D0"
        Me.Key0.KeyValueSource = CType(1, Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource)
        Me.Key0.Name = Nothing
        Me.Key0.SelectedForeColor = System.Drawing.Color.White
        Me.Key0.Text = "0"
        Me.Key0.TextAlignment = CType(4, Renvaren.Controls.Keyboard.Alignment)
        '
        'KeyCE
        '
        Me.KeyCE.BorderColor = System.Drawing.Color.Coral
        Me.KeyCE.Bounds = New System.Drawing.Rectangle(117, 109, 39, 34)
        Me.KeyCE.Font = New System.Drawing.Font("Tahoma", 13.0!, System.Drawing.FontStyle.Bold)
        Me.KeyCE.ForeColor = System.Drawing.Color.White
        Me.KeyCE.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.MistyRose, System.Drawing.Color.Coral, CType(1, Renvaren.Controls.Keyboard.FillDirection))
        Me.KeyCE.KeyValueSource = CType(0, Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource)
        Me.KeyCE.Name = Nothing
        Me.KeyCE.SelectedForeColor = System.Drawing.Color.White
        Me.KeyCE.Text = "CE"
        Me.KeyCE.TextAlignment = CType(4, Renvaren.Controls.Keyboard.Alignment)
        '
        'KeyPunto
        '
        Me.KeyPunto.BorderColor = System.Drawing.Color.DimGray
        Me.KeyPunto.Bounds = New System.Drawing.Rectangle(78, 109, 36, 34)
        Me.KeyPunto.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Bold)
        Me.KeyPunto.ForeColor = System.Drawing.Color.White
        Me.KeyPunto.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gainsboro, System.Drawing.Color.DimGray, CType(1, Renvaren.Controls.Keyboard.FillDirection))
        Me.KeyPunto.KeyText = ","
        Me.KeyPunto.KeyValueSource = CType(0, Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource)
        Me.KeyPunto.Name = Nothing
        Me.KeyPunto.SelectedForeColor = System.Drawing.Color.White
        Me.KeyPunto.Text = ","
        Me.KeyPunto.TextAlignment = CType(4, Renvaren.Controls.Keyboard.Alignment)
        '
        'KeyDescriptor5
        '
        Me.KeyDescriptor5.BorderColor = System.Drawing.Color.Green
        Me.KeyDescriptor5.Bounds = New System.Drawing.Rectangle(117, 47, 39, 60)
        Me.KeyDescriptor5.Font = New System.Drawing.Font("Tahoma", 13.0!, System.Drawing.FontStyle.Bold)
        Me.KeyDescriptor5.ForeColor = System.Drawing.Color.White
        Me.KeyDescriptor5.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.LightGreen, System.Drawing.Color.DarkGreen, CType(1, Renvaren.Controls.Keyboard.FillDirection))
        Me.KeyDescriptor5.KeyValueSource = CType(0, Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource)
        Me.KeyDescriptor5.Name = "KeyOK"
        Me.KeyDescriptor5.SelectedForeColor = System.Drawing.Color.White
        Me.KeyDescriptor5.Text = "OK"
        Me.KeyDescriptor5.TextAlignment = CType(4, Renvaren.Controls.Keyboard.Alignment)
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
        Layout1.KeyDescriptors.Add(Me.Key9)
        Layout1.KeyDescriptors.Add(Me.KeyClear)
        Layout1.KeyDescriptors.Add(Me.Key4)
        Layout1.KeyDescriptors.Add(Me.Key5)
        Layout1.KeyDescriptors.Add(Me.Key6)
        Layout1.KeyDescriptors.Add(Me.Key7)
        Layout1.KeyDescriptors.Add(Me.KeyDescriptor3)
        Layout1.KeyDescriptors.Add(Me.KeyDescriptor4)
        Layout1.KeyDescriptors.Add(Me.Key0)
        Layout1.KeyDescriptors.Add(Me.KeyCE)
        Layout1.KeyDescriptors.Add(Me.KeyPunto)
        Layout1.KeyDescriptors.Add(Me.KeyDescriptor5)
        Layout1.Name = "Numeri"
        Layout1.UseSkin = CType(3, Renvaren.Controls.Keyboard.SkinType)
        Layout1.Width = 160
        Me.MyNumKeyB.KeyboardLayouts.Add(Layout1)
        Me.MyNumKeyB.Location = New System.Drawing.Point(67, 114)
        Me.MyNumKeyB.Name = "MyNumKeyB"
        Me.MyNumKeyB.Size = New System.Drawing.Size(160, 147)
        Me.MyNumKeyB.Visible = False
        '
        'cmdSalva
        '
        Me.cmdSalva.BackColor = System.Drawing.Color.SeaGreen
        Me.cmdSalva.BorderColor = System.Drawing.Color.DarkGreen
        Me.cmdSalva.ButtonStyle = CType(2, Renvaren.Controls.OutlookControls.ImageButton.ButtonType)
        Me.cmdSalva.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.cmdSalva.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.cmdSalva.Location = New System.Drawing.Point(133, 267)
        Me.cmdSalva.Name = "cmdSalva"
        Me.cmdSalva.Size = New System.Drawing.Size(94, 38)
        Me.cmdSalva.TabIndex = 96
        Me.cmdSalva.Text = "Salva"
        '
        'cmdAnnulla
        '
        Me.cmdAnnulla.BackColor = System.Drawing.Color.OrangeRed
        Me.cmdAnnulla.ButtonStyle = CType(2, Renvaren.Controls.OutlookControls.ImageButton.ButtonType)
        Me.cmdAnnulla.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.cmdAnnulla.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.cmdAnnulla.Location = New System.Drawing.Point(17, 267)
        Me.cmdAnnulla.Name = "cmdAnnulla"
        Me.cmdAnnulla.Size = New System.Drawing.Size(95, 38)
        Me.cmdAnnulla.TabIndex = 95
        Me.cmdAnnulla.Text = "Annulla"
        '
        'txtImporto
        '
        Me.txtImporto.BorderColor = System.Drawing.Color.DimGray
        Me.txtImporto.Buttons.Add(Me.TouchTextBoxButton1)
        Me.txtImporto.ButtonSpace = 4
        Me.txtImporto.ButtonTextSpace = 4
        Me.txtImporto.ContentMargin = New System.Drawing.Rectangle(2, 2, 2, 2)
        Me.txtImporto.DefaultTextFont = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Italic)
        Me.txtImporto.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Bold)
        Me.txtImporto.HideSelection = False
        Me.txtImporto.Location = New System.Drawing.Point(55, 89)
        Me.txtImporto.Name = "txtImporto"
        Me.txtImporto.RealSelectionLength = 0
        Me.txtImporto.RealSelectionStart = 0
        Me.txtImporto.Size = New System.Drawing.Size(172, 26)
        Me.txtImporto.TabIndex = 94
        Me.txtImporto.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TouchTextBoxButton1
        '
        Me.TouchTextBoxButton1.Alignment = CType(1, Renvaren.Controls.CommonControls.TouchTextBoxButtonAlignment)
        Me.TouchTextBoxButton1.Image = CType(resources.GetObject("TouchTextBoxButton1.Image"), System.Drawing.Image)
        Me.TouchTextBoxButton1.Name = "TouchTextBoxButton1"
        '
        'LblTipo
        '
        Me.LblTipo.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.LblTipo.ForeColor = System.Drawing.Color.OrangeRed
        Me.LblTipo.Location = New System.Drawing.Point(7, 95)
        Me.LblTipo.Name = "LblTipo"
        Me.LblTipo.Size = New System.Drawing.Size(38, 13)
        Me.LblTipo.Text = "Importo"
        '
        'LblInfo
        '
        Me.LblInfo.Location = New System.Drawing.Point(3, 28)
        Me.LblInfo.Name = "LblInfo"
        Me.LblInfo.Size = New System.Drawing.Size(236, 57)
        '
        'LblApparecchio
        '
        Me.LblApparecchio.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.LblApparecchio.Location = New System.Drawing.Point(6, 2)
        Me.LblApparecchio.Name = "LblApparecchio"
        Me.LblApparecchio.Size = New System.Drawing.Size(232, 16)
        '
        'dtlImporto
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(240, 320)
        Me.ControlBox = False
        Me.Controls.Add(Me.LblApparecchio)
        Me.Controls.Add(Me.LblInfo)
        Me.Controls.Add(Me.MyNumKeyB)
        Me.Controls.Add(Me.cmdSalva)
        Me.Controls.Add(Me.cmdAnnulla)
        Me.Controls.Add(Me.txtImporto)
        Me.Controls.Add(Me.LblTipo)
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Name = "dtlImporto"
        Me.Text = "Importo"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MyNumKeyB As Renvaren.Controls.Keyboard.CustomKeyboard
    Friend WithEvents cmdSalva As Renvaren.Controls.OutlookControls.ImageButton
    Friend WithEvents cmdAnnulla As Renvaren.Controls.OutlookControls.ImageButton
    Friend WithEvents txtImporto As Renvaren.Controls.CommonControls.TouchTextBox
    Friend WithEvents TouchTextBoxButton1 As Renvaren.Controls.CommonControls.TouchTextBoxButton
    Friend WithEvents LblTipo As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents LblInfo As System.Windows.Forms.Label
    Friend WithEvents LblApparecchio As System.Windows.Forms.Label
    Friend WithEvents KeyDescriptor1 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents KeyDescriptor2 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents Key9 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents KeyClear As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents Key4 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents Key5 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents Key6 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents Key7 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents KeyDescriptor3 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents KeyDescriptor4 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents Key0 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents KeyCE As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents KeyPunto As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents KeyDescriptor5 As Renvaren.Controls.Keyboard.KeyDescriptor
End Class
