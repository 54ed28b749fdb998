<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class dtlContatore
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
        Dim Numeri1 As Renvaren.Controls.Keyboard.Layout = New Renvaren.Controls.Keyboard.Layout
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dtlContatore))
        Me.Key7 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.Key8 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.KeyDescriptor1 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.KeyClear = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.Key4 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.Key5 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.Key6 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.KeyDescriptor2 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.Key2 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.Key3 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.Key0 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.KeyCE = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.KeyPunto = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.KeyOK = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.MyNumKeyB = New Renvaren.Controls.Keyboard.CustomKeyboard
        Me.TxtPrecedente = New Renvaren.Controls.CommonControls.TouchTextBox
        Me.LblInfo = New System.Windows.Forms.Label
        Me.LblTipo = New Renvaren.Controls.CommonControls.TransparentLabel
        Me.TransparentLabel1 = New Renvaren.Controls.CommonControls.TransparentLabel
        Me.TransparentLabel2 = New Renvaren.Controls.CommonControls.TransparentLabel
        Me.txtAttuale = New Renvaren.Controls.CommonControls.TouchTextBox
        Me.TouchTextBoxButton1 = New Renvaren.Controls.CommonControls.TouchTextBoxButton
        Me.TxtParziale = New Renvaren.Controls.CommonControls.TouchTextBox
        Me.TouchTextBoxButton2 = New Renvaren.Controls.CommonControls.TouchTextBoxButton
        Me.TransparentLabel3 = New Renvaren.Controls.CommonControls.TransparentLabel
        Me.TxtPrezzo = New Renvaren.Controls.CommonControls.TouchTextBox
        Me.cmdSalva = New Renvaren.Controls.OutlookControls.ImageButton
        Me.cmdAnnulla = New Renvaren.Controls.OutlookControls.ImageButton
        Me.CmdCopia = New Renvaren.Controls.OutlookControls.ImageButton
        Me.btnB = New Renvaren.Controls.OutlookControls.ImageButton
        Me.btnF = New Renvaren.Controls.OutlookControls.ImageButton
        Me.LblSaved = New Renvaren.Controls.CommonControls.TransparentLabel
        Me.tmrSave = New System.Windows.Forms.Timer
        Me.btnUtilizza = New Renvaren.Controls.OutlookControls.ImageButton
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
        Me.Key8.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.TopToBottom)
        Me.Key8.Keys = System.Windows.Forms.Keys.D8
        Me.Key8.KeyText = "D8"
        Me.Key8.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.KeyText
        Me.Key8.Name = Nothing
        Me.Key8.SelectedForeColor = System.Drawing.Color.White
        Me.Key8.Text = "8"
        Me.Key8.TextAlignment = Renvaren.Controls.Keyboard.Alignment.MiddleCenter
        '
        'KeyDescriptor1
        '
        Me.KeyDescriptor1.Bounds = New System.Drawing.Rectangle(78, 1, 36, 34)
        Me.KeyDescriptor1.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.KeyDescriptor1.ForeColor = System.Drawing.Color.White
        Me.KeyDescriptor1.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.TopToBottom)
        Me.KeyDescriptor1.Keys = System.Windows.Forms.Keys.D9
        Me.KeyDescriptor1.KeyText = "D9"
        Me.KeyDescriptor1.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.KeyText
        Me.KeyDescriptor1.Name = "Key9"
        Me.KeyDescriptor1.SelectedForeColor = System.Drawing.Color.White
        Me.KeyDescriptor1.Text = "9"
        Me.KeyDescriptor1.TextAlignment = Renvaren.Controls.Keyboard.Alignment.MiddleCenter
        '
        'KeyClear
        '
        Me.KeyClear.BorderColor = System.Drawing.Color.Brown
        Me.KeyClear.Bounds = New System.Drawing.Rectangle(117, 1, 39, 44)
        Me.KeyClear.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.KeyClear.ForeColor = System.Drawing.Color.White
        Me.KeyClear.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.LightCoral, System.Drawing.Color.Brown, Renvaren.Controls.Keyboard.FillDirection.TopToBottom)
        Me.KeyClear.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.Text
        Me.KeyClear.Name = Nothing
        Me.KeyClear.SelectedForeColor = System.Drawing.Color.White
        Me.KeyClear.Text = "C"
        Me.KeyClear.TextAlignment = Renvaren.Controls.Keyboard.Alignment.MiddleCenter
        '
        'Key4
        '
        Me.Key4.Bounds = New System.Drawing.Rectangle(2, 37, 36, 34)
        Me.Key4.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.Key4.ForeColor = System.Drawing.Color.White
        Me.Key4.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.TopToBottom)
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
        Me.Key5.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.TopToBottom)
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
        Me.Key6.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.TopToBottom)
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
        Me.KeyDescriptor2.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.TopToBottom)
        Me.KeyDescriptor2.Keys = System.Windows.Forms.Keys.D1
        Me.KeyDescriptor2.KeyText = "D1"
        Me.KeyDescriptor2.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.KeyText
        Me.KeyDescriptor2.Name = "Key7"
        Me.KeyDescriptor2.SelectedForeColor = System.Drawing.Color.White
        Me.KeyDescriptor2.Text = "1"
        Me.KeyDescriptor2.TextAlignment = Renvaren.Controls.Keyboard.Alignment.MiddleCenter
        '
        'Key2
        '
        Me.Key2.Bounds = New System.Drawing.Rectangle(40, 73, 36, 34)
        Me.Key2.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.Key2.ForeColor = System.Drawing.Color.White
        Me.Key2.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.TopToBottom)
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
        Me.Key3.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.TopToBottom)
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
        Me.Key0.Bounds = New System.Drawing.Rectangle(2, 109, 74, 34)
        Me.Key0.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.Key0.ForeColor = System.Drawing.Color.White
        Me.Key0.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.TopToBottom)
        Me.Key0.Keys = System.Windows.Forms.Keys.D0
        Me.Key0.KeyText = "D0"
        Me.Key0.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.KeyText
        Me.Key0.Name = Nothing
        Me.Key0.SelectedForeColor = System.Drawing.Color.White
        Me.Key0.Text = "0"
        Me.Key0.TextAlignment = Renvaren.Controls.Keyboard.Alignment.MiddleCenter
        '
        'KeyCE
        '
        Me.KeyCE.BorderColor = System.Drawing.Color.Coral
        Me.KeyCE.Bounds = New System.Drawing.Rectangle(117, 109, 39, 34)
        Me.KeyCE.Font = New System.Drawing.Font("Tahoma", 13.0!, System.Drawing.FontStyle.Bold)
        Me.KeyCE.ForeColor = System.Drawing.Color.White
        Me.KeyCE.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.MistyRose, System.Drawing.Color.Coral, Renvaren.Controls.Keyboard.FillDirection.TopToBottom)
        Me.KeyCE.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.Text
        Me.KeyCE.Name = Nothing
        Me.KeyCE.SelectedForeColor = System.Drawing.Color.White
        Me.KeyCE.Text = "CE"
        Me.KeyCE.TextAlignment = Renvaren.Controls.Keyboard.Alignment.MiddleCenter
        '
        'KeyPunto
        '
        Me.KeyPunto.BorderColor = System.Drawing.Color.DimGray
        Me.KeyPunto.Bounds = New System.Drawing.Rectangle(78, 109, 36, 34)
        Me.KeyPunto.Font = New System.Drawing.Font("Tahoma", 16.0!, System.Drawing.FontStyle.Bold)
        Me.KeyPunto.ForeColor = System.Drawing.Color.White
        Me.KeyPunto.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gainsboro, System.Drawing.Color.DimGray, Renvaren.Controls.Keyboard.FillDirection.TopToBottom)
        Me.KeyPunto.KeyText = ","
        Me.KeyPunto.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.Text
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
        Me.KeyOK.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.LightGreen, System.Drawing.Color.DarkGreen, Renvaren.Controls.Keyboard.FillDirection.TopToBottom)
        Me.KeyOK.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.Text
        Me.KeyOK.Name = Nothing
        Me.KeyOK.SelectedForeColor = System.Drawing.Color.White
        Me.KeyOK.Text = "OK"
        Me.KeyOK.TextAlignment = Renvaren.Controls.Keyboard.Alignment.MiddleCenter
        '
        'MyNumKeyB
        '
        Me.MyNumKeyB.AutoScroll = True
        Me.MyNumKeyB.BackColor = System.Drawing.Color.Silver
        Me.MyNumKeyB.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.MyNumKeyB.DebugMode = True
        Numeri1.Height = 147
        Numeri1.KeyDescriptors.Add(Me.Key7)
        Numeri1.KeyDescriptors.Add(Me.Key8)
        Numeri1.KeyDescriptors.Add(Me.KeyDescriptor1)
        Numeri1.KeyDescriptors.Add(Me.KeyClear)
        Numeri1.KeyDescriptors.Add(Me.Key4)
        Numeri1.KeyDescriptors.Add(Me.Key5)
        Numeri1.KeyDescriptors.Add(Me.Key6)
        Numeri1.KeyDescriptors.Add(Me.KeyDescriptor2)
        Numeri1.KeyDescriptors.Add(Me.Key2)
        Numeri1.KeyDescriptors.Add(Me.Key3)
        Numeri1.KeyDescriptors.Add(Me.Key0)
        Numeri1.KeyDescriptors.Add(Me.KeyCE)
        Numeri1.KeyDescriptors.Add(Me.KeyPunto)
        Numeri1.KeyDescriptors.Add(Me.KeyOK)
        Numeri1.Name = "Numeri"
        Numeri1.UseSkin = Renvaren.Controls.Keyboard.SkinType.None
        Numeri1.Width = 160
        Me.MyNumKeyB.KeyboardLayouts.Add(Numeri1)
        Me.MyNumKeyB.Location = New System.Drawing.Point(64, 109)
        Me.MyNumKeyB.Name = "MyNumKeyB"
        Me.MyNumKeyB.Size = New System.Drawing.Size(160, 147)
        Me.MyNumKeyB.Visible = False
        '
        'TxtPrecedente
        '
        Me.TxtPrecedente.BorderColor = System.Drawing.Color.Silver
        Me.TxtPrecedente.ButtonSpace = 4
        Me.TxtPrecedente.ButtonTextSpace = 4
        Me.TxtPrecedente.ContentMargin = New System.Drawing.Rectangle(2, 2, 2, 2)
        Me.TxtPrecedente.DefaultTextColor = System.Drawing.Color.SteelBlue
        Me.TxtPrecedente.DefaultTextFont = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.TxtPrecedente.DisabledForeColor = System.Drawing.Color.SteelBlue
        Me.TxtPrecedente.Enabled = False
        Me.TxtPrecedente.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.TxtPrecedente.HideSelection = False
        Me.TxtPrecedente.Location = New System.Drawing.Point(66, 24)
        Me.TxtPrecedente.Name = "TxtPrecedente"
        Me.TxtPrecedente.RealSelectionLength = 0
        Me.TxtPrecedente.RealSelectionStart = 0
        Me.TxtPrecedente.Size = New System.Drawing.Size(160, 26)
        Me.TxtPrecedente.TabIndex = 1
        Me.TxtPrecedente.Text = "qweqwe"
        Me.TxtPrecedente.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'LblInfo
        '
        Me.LblInfo.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.LblInfo.Location = New System.Drawing.Point(5, 5)
        Me.LblInfo.Name = "LblInfo"
        Me.LblInfo.Size = New System.Drawing.Size(232, 16)
        '
        'LblTipo
        '
        Me.LblTipo.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.LblTipo.ForeColor = System.Drawing.Color.OrangeRed
        Me.LblTipo.Location = New System.Drawing.Point(8, 94)
        Me.LblTipo.Name = "LblTipo"
        Me.LblTipo.Size = New System.Drawing.Size(34, 13)
        Me.LblTipo.Text = "Attuale"
        '
        'TransparentLabel1
        '
        Me.TransparentLabel1.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.TransparentLabel1.ForeColor = System.Drawing.Color.OrangeRed
        Me.TransparentLabel1.Location = New System.Drawing.Point(8, 31)
        Me.TransparentLabel1.Name = "TransparentLabel1"
        Me.TransparentLabel1.Size = New System.Drawing.Size(53, 13)
        Me.TransparentLabel1.Text = "Precedente"
        '
        'TransparentLabel2
        '
        Me.TransparentLabel2.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.TransparentLabel2.ForeColor = System.Drawing.Color.OrangeRed
        Me.TransparentLabel2.Location = New System.Drawing.Point(8, 63)
        Me.TransparentLabel2.Name = "TransparentLabel2"
        Me.TransparentLabel2.Size = New System.Drawing.Size(37, 13)
        Me.TransparentLabel2.Text = "Parziale"
        '
        'txtAttuale
        '
        Me.txtAttuale.BorderColor = System.Drawing.Color.DimGray
        Me.txtAttuale.Buttons.Add(Me.TouchTextBoxButton1)
        Me.txtAttuale.ButtonSpace = 4
        Me.txtAttuale.ButtonTextSpace = 4
        Me.txtAttuale.ContentMargin = New System.Drawing.Rectangle(2, 2, 2, 2)
        Me.txtAttuale.DefaultTextFont = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Italic)
        Me.txtAttuale.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.txtAttuale.HideSelection = False
        Me.txtAttuale.Location = New System.Drawing.Point(65, 86)
        Me.txtAttuale.Name = "txtAttuale"
        Me.txtAttuale.RealSelectionLength = 0
        Me.txtAttuale.RealSelectionStart = 0
        Me.txtAttuale.Size = New System.Drawing.Size(160, 26)
        Me.txtAttuale.TabIndex = 2
        Me.txtAttuale.Text = "qweqwe"
        Me.txtAttuale.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TouchTextBoxButton1
        '
        Me.TouchTextBoxButton1.Alignment = Renvaren.Controls.CommonControls.TouchTextBoxButtonAlignment.Right
        Me.TouchTextBoxButton1.Image = CType(resources.GetObject("TouchTextBoxButton1.Image"), System.Drawing.Image)
        Me.TouchTextBoxButton1.Name = "TouchTextBoxButton1"
        '
        'TxtParziale
        '
        Me.TxtParziale.BorderColor = System.Drawing.Color.Silver
        Me.TxtParziale.Buttons.Add(Me.TouchTextBoxButton2)
        Me.TxtParziale.ButtonSpace = 4
        Me.TxtParziale.ButtonTextSpace = 4
        Me.TxtParziale.ContentMargin = New System.Drawing.Rectangle(2, 2, 2, 2)
        Me.TxtParziale.DefaultTextColor = System.Drawing.Color.SteelBlue
        Me.TxtParziale.DefaultTextFont = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Italic)
        Me.TxtParziale.DisabledForeColor = System.Drawing.Color.SteelBlue
        Me.TxtParziale.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.TxtParziale.HideSelection = False
        Me.TxtParziale.Location = New System.Drawing.Point(66, 55)
        Me.TxtParziale.Name = "TxtParziale"
        Me.TxtParziale.RealSelectionLength = 0
        Me.TxtParziale.RealSelectionStart = 0
        Me.TxtParziale.Size = New System.Drawing.Size(108, 26)
        Me.TxtParziale.TabIndex = 3
        Me.TxtParziale.Text = "qweqwe"
        Me.TxtParziale.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TouchTextBoxButton2
        '
        Me.TouchTextBoxButton2.Alignment = Renvaren.Controls.CommonControls.TouchTextBoxButtonAlignment.Right
        Me.TouchTextBoxButton2.Image = CType(resources.GetObject("TouchTextBoxButton2.Image"), System.Drawing.Image)
        Me.TouchTextBoxButton2.Name = "TouchTextBoxButton2"
        '
        'TransparentLabel3
        '
        Me.TransparentLabel3.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.TransparentLabel3.ForeColor = System.Drawing.Color.OrangeRed
        Me.TransparentLabel3.Location = New System.Drawing.Point(9, 125)
        Me.TransparentLabel3.Name = "TransparentLabel3"
        Me.TransparentLabel3.Size = New System.Drawing.Size(31, 13)
        Me.TransparentLabel3.Text = "Prezzo"
        '
        'TxtPrezzo
        '
        Me.TxtPrezzo.BorderColor = System.Drawing.Color.DimGray
        Me.TxtPrezzo.ButtonSpace = 4
        Me.TxtPrezzo.ButtonTextSpace = 4
        Me.TxtPrezzo.ContentMargin = New System.Drawing.Rectangle(2, 2, 2, 2)
        Me.TxtPrezzo.DefaultTextFont = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.TxtPrezzo.DisabledForeColor = System.Drawing.Color.SteelBlue
        Me.TxtPrezzo.Enabled = False
        Me.TxtPrezzo.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.TxtPrezzo.HideSelection = False
        Me.TxtPrezzo.Location = New System.Drawing.Point(64, 118)
        Me.TxtPrezzo.Name = "TxtPrezzo"
        Me.TxtPrezzo.RealSelectionLength = 0
        Me.TxtPrezzo.RealSelectionStart = 0
        Me.TxtPrezzo.Size = New System.Drawing.Size(43, 26)
        Me.TxtPrezzo.TabIndex = 4
        Me.TxtPrezzo.Text = "0,1"
        Me.TxtPrezzo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'cmdSalva
        '
        Me.cmdSalva.BackColor = System.Drawing.Color.SeaGreen
        Me.cmdSalva.BorderColor = System.Drawing.Color.DarkGreen
        Me.cmdSalva.ButtonStyle = Renvaren.Controls.OutlookControls.ImageButton.ButtonType.Roll
        Me.cmdSalva.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.cmdSalva.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.cmdSalva.Location = New System.Drawing.Point(134, 276)
        Me.cmdSalva.Name = "cmdSalva"
        Me.cmdSalva.Size = New System.Drawing.Size(94, 38)
        Me.cmdSalva.TabIndex = 91
        Me.cmdSalva.Text = "Salva"
        '
        'cmdAnnulla
        '
        Me.cmdAnnulla.BackColor = System.Drawing.Color.OrangeRed
        Me.cmdAnnulla.ButtonStyle = Renvaren.Controls.OutlookControls.ImageButton.ButtonType.Roll
        Me.cmdAnnulla.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.cmdAnnulla.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.cmdAnnulla.Location = New System.Drawing.Point(18, 276)
        Me.cmdAnnulla.Name = "cmdAnnulla"
        Me.cmdAnnulla.Size = New System.Drawing.Size(95, 38)
        Me.cmdAnnulla.TabIndex = 90
        Me.cmdAnnulla.Text = "Annulla"
        '
        'CmdCopia
        '
        Me.CmdCopia.BackColor = System.Drawing.Color.OrangeRed
        Me.CmdCopia.ButtonStyle = Renvaren.Controls.OutlookControls.ImageButton.ButtonType.Roll
        Me.CmdCopia.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.CmdCopia.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.CmdCopia.Location = New System.Drawing.Point(174, 51)
        Me.CmdCopia.Name = "CmdCopia"
        Me.CmdCopia.Size = New System.Drawing.Size(55, 33)
        Me.CmdCopia.TabIndex = 97
        Me.CmdCopia.Text = "Copia"
        '
        'btnB
        '
        Me.btnB.BackColor = System.Drawing.Color.SteelBlue
        Me.btnB.ButtonStyle = Renvaren.Controls.OutlookControls.ImageButton.ButtonType.Roll
        Me.btnB.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnB.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.btnB.Location = New System.Drawing.Point(64, 153)
        Me.btnB.Name = "btnB"
        Me.btnB.Size = New System.Drawing.Size(60, 38)
        Me.btnB.TabIndex = 103
        Me.btnB.Text = "<<"
        Me.btnB.Visible = False
        '
        'btnF
        '
        Me.btnF.BackColor = System.Drawing.Color.SteelBlue
        Me.btnF.ButtonStyle = Renvaren.Controls.OutlookControls.ImageButton.ButtonType.Roll
        Me.btnF.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnF.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.btnF.Location = New System.Drawing.Point(135, 153)
        Me.btnF.Name = "btnF"
        Me.btnF.Size = New System.Drawing.Size(60, 38)
        Me.btnF.TabIndex = 104
        Me.btnF.Text = ">>"
        Me.btnF.Visible = False
        '
        'LblSaved
        '
        Me.LblSaved.AutoSize = False
        Me.LblSaved.BackColor = System.Drawing.Color.Green
        Me.LblSaved.BorderColor = System.Drawing.Color.DarkGreen
        Me.LblSaved.BorderCornerSize = 5
        Me.LblSaved.BorderStyle = Renvaren.Controls.RenvarenBorderStyle.Roll
        Me.LblSaved.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.LblSaved.ForeColor = System.Drawing.Color.White
        Me.LblSaved.Location = New System.Drawing.Point(18, 194)
        Me.LblSaved.Name = "LblSaved"
        Me.LblSaved.Size = New System.Drawing.Size(207, 24)
        Me.LblSaved.Text = "Salvataggio riuscito"
        Me.LblSaved.TextAlignment = Renvaren.Controls.CommonControls.Alignment.MiddleCenter
        Me.LblSaved.Visible = False
        '
        'tmrSave
        '
        Me.tmrSave.Interval = 1500
        '
        'btnUtilizza
        '
        Me.btnUtilizza.BackColor = System.Drawing.Color.SteelBlue
        Me.btnUtilizza.ButtonStyle = Renvaren.Controls.OutlookControls.ImageButton.ButtonType.Roll
        Me.btnUtilizza.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnUtilizza.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.btnUtilizza.Location = New System.Drawing.Point(18, 239)
        Me.btnUtilizza.Name = "btnUtilizza"
        Me.btnUtilizza.Size = New System.Drawing.Size(208, 38)
        Me.btnUtilizza.TabIndex = 112
        Me.btnUtilizza.Text = "Utilizza Acconto"
        Me.btnUtilizza.Visible = False
        '
        'dtlContatore
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(240, 320)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnUtilizza)
        Me.Controls.Add(Me.LblSaved)
        Me.Controls.Add(Me.MyNumKeyB)
        Me.Controls.Add(Me.btnF)
        Me.Controls.Add(Me.btnB)
        Me.Controls.Add(Me.CmdCopia)
        Me.Controls.Add(Me.cmdSalva)
        Me.Controls.Add(Me.cmdAnnulla)
        Me.Controls.Add(Me.TxtPrezzo)
        Me.Controls.Add(Me.TransparentLabel3)
        Me.Controls.Add(Me.TxtParziale)
        Me.Controls.Add(Me.txtAttuale)
        Me.Controls.Add(Me.TransparentLabel2)
        Me.Controls.Add(Me.TransparentLabel1)
        Me.Controls.Add(Me.LblTipo)
        Me.Controls.Add(Me.LblInfo)
        Me.Controls.Add(Me.TxtPrecedente)
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Name = "dtlContatore"
        Me.Text = "Contatore"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MyNumKeyB As Renvaren.Controls.Keyboard.CustomKeyboard
    Friend WithEvents TxtPrecedente As Renvaren.Controls.CommonControls.TouchTextBox
    Friend WithEvents LblInfo As System.Windows.Forms.Label
    Friend WithEvents LblTipo As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents TransparentLabel1 As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents TransparentLabel2 As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents txtAttuale As Renvaren.Controls.CommonControls.TouchTextBox
    Friend WithEvents TouchTextBoxButton1 As Renvaren.Controls.CommonControls.TouchTextBoxButton
    Friend WithEvents TxtParziale As Renvaren.Controls.CommonControls.TouchTextBox
    Friend WithEvents TouchTextBoxButton2 As Renvaren.Controls.CommonControls.TouchTextBoxButton
    Friend WithEvents TransparentLabel3 As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents TxtPrezzo As Renvaren.Controls.CommonControls.TouchTextBox
    Friend WithEvents cmdSalva As Renvaren.Controls.OutlookControls.ImageButton
    Friend WithEvents cmdAnnulla As Renvaren.Controls.OutlookControls.ImageButton
    Friend WithEvents CmdCopia As Renvaren.Controls.OutlookControls.ImageButton
    Friend WithEvents Key7 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents Key8 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents KeyDescriptor1 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents KeyClear As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents Key4 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents Key5 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents Key6 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents KeyDescriptor2 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents Key2 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents Key3 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents Key0 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents KeyCE As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents KeyPunto As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents KeyOK As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents btnB As Renvaren.Controls.OutlookControls.ImageButton
    Friend WithEvents btnF As Renvaren.Controls.OutlookControls.ImageButton
    Friend WithEvents LblSaved As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents tmrSave As System.Windows.Forms.Timer
    Friend WithEvents btnUtilizza As Renvaren.Controls.OutlookControls.ImageButton
End Class
