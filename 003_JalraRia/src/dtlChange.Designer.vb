<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dtlChange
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dtlChange))
        Dim Numeri As Renvaren.Controls.Keyboard.Layout = New Renvaren.Controls.Keyboard.Layout
        Me.Key7 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.Key8 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.Key9 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.KeyDescriptor1 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.Key4 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.KeyDescriptor2 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.Key6 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.KeyDescriptor3 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.Key2 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.Key3 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.KeyDescriptor4 = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.KeyCE = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.KeyPunto = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.KeyOK = New Renvaren.Controls.Keyboard.KeyDescriptor
        Me.cmdSalva = New Renvaren.Controls.OutlookControls.ImageButton
        Me.cmdAnnulla = New Renvaren.Controls.OutlookControls.ImageButton
        Me.LblTipo = New Renvaren.Controls.CommonControls.TransparentLabel
        Me.TouchTextBoxButton1 = New Renvaren.Controls.CommonControls.TouchTextBoxButton
        Me.txtImporto = New Renvaren.Controls.CommonControls.TouchTextBox
        Me.LblApparecchio = New System.Windows.Forms.Label
        Me.CmbTaglio = New Renvaren.Controls.AdvancedComboBox.AdvancedComboBox
        Me.LblMacro = New Renvaren.Controls.CommonControls.TransparentLabel
        Me.CmbTipoOperazione = New Renvaren.Controls.AdvancedComboBox.AdvancedComboBox
        Me.TransparentLabel1 = New Renvaren.Controls.CommonControls.TransparentLabel
        Me.CmdCancella = New Renvaren.Controls.OutlookControls.ImageButton
        Me.ChkContinua = New System.Windows.Forms.CheckBox
        Me.LblTotI = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.TotIntrodotto = New Renvaren.Controls.CommonControls.TouchTextBox
        Me.TotPrelevato = New Renvaren.Controls.CommonControls.TouchTextBox
        Me.TransparentLabel2 = New Renvaren.Controls.CommonControls.TransparentLabel
        Me.tmrSave = New System.Windows.Forms.Timer
        Me.LblSaved = New Renvaren.Controls.CommonControls.TransparentLabel
        Me.btnF = New Renvaren.Controls.OutlookControls.ImageButton
        Me.btnB = New Renvaren.Controls.OutlookControls.ImageButton
        Me.lblQuanti = New Renvaren.Controls.CommonControls.TransparentLabel
        Me.btnRicava = New Renvaren.Controls.OutlookControls.ImageButton
        Me.MyNumKeyB = New Renvaren.Controls.Keyboard.CustomKeyboard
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
        'Key9
        '
        Me.Key9.Bounds = New System.Drawing.Rectangle(78, 1, 36, 34)
        Me.Key9.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.Key9.ForeColor = System.Drawing.Color.White
        Me.Key9.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.TopToBottom)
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
        Me.KeyDescriptor1.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.LightCoral, System.Drawing.Color.Brown, Renvaren.Controls.Keyboard.FillDirection.TopToBottom)
        Me.KeyDescriptor1.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.KeyValue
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
        Me.KeyDescriptor2.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.TopToBottom)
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
        Me.Key6.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.TopToBottom)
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
        Me.KeyDescriptor3.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.TopToBottom)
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
        'KeyDescriptor4
        '
        Me.KeyDescriptor4.Bounds = New System.Drawing.Rectangle(2, 109, 74, 34)
        Me.KeyDescriptor4.Font = New System.Drawing.Font("Tahoma", 20.0!, System.Drawing.FontStyle.Bold)
        Me.KeyDescriptor4.ForeColor = System.Drawing.Color.White
        Me.KeyDescriptor4.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.Gray, System.Drawing.Color.Black, Renvaren.Controls.Keyboard.FillDirection.TopToBottom)
        Me.KeyDescriptor4.Keys = System.Windows.Forms.Keys.D0
        Me.KeyDescriptor4.KeyText = "D0"
        Me.KeyDescriptor4.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.KeyText
        Me.KeyDescriptor4.Name = "Key0"
        Me.KeyDescriptor4.SelectedForeColor = System.Drawing.Color.White
        Me.KeyDescriptor4.Text = "0"
        Me.KeyDescriptor4.TextAlignment = Renvaren.Controls.Keyboard.Alignment.MiddleCenter
        '
        'KeyCE
        '
        Me.KeyCE.BorderColor = System.Drawing.Color.Coral
        Me.KeyCE.Bounds = New System.Drawing.Rectangle(117, 109, 39, 34)
        Me.KeyCE.Font = New System.Drawing.Font("Tahoma", 13.0!, System.Drawing.FontStyle.Bold)
        Me.KeyCE.ForeColor = System.Drawing.Color.White
        Me.KeyCE.GradientBackColor = New Renvaren.Controls.Keyboard.GradientColor(System.Drawing.Color.MistyRose, System.Drawing.Color.Coral, Renvaren.Controls.Keyboard.FillDirection.TopToBottom)
        Me.KeyCE.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.KeyValue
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
        Me.KeyPunto.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.KeyValue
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
        Me.KeyOK.KeyValueSource = Renvaren.Controls.Keyboard.KeyDescriptor.KeyDataSource.KeyValue
        Me.KeyOK.Name = Nothing
        Me.KeyOK.SelectedForeColor = System.Drawing.Color.White
        Me.KeyOK.Text = "OK"
        Me.KeyOK.TextAlignment = Renvaren.Controls.Keyboard.Alignment.MiddleCenter
        '
        'cmdSalva
        '
        Me.cmdSalva.BackColor = System.Drawing.Color.SeaGreen
        Me.cmdSalva.BorderColor = System.Drawing.Color.DarkGreen
        Me.cmdSalva.ButtonStyle = Renvaren.Controls.OutlookControls.ImageButton.ButtonType.RoundMedium
        Me.cmdSalva.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.cmdSalva.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.cmdSalva.Location = New System.Drawing.Point(158, 277)
        Me.cmdSalva.Name = "cmdSalva"
        Me.cmdSalva.Size = New System.Drawing.Size(70, 38)
        Me.cmdSalva.TabIndex = 103
        Me.cmdSalva.Text = "Salva"
        '
        'cmdAnnulla
        '
        Me.cmdAnnulla.BackColor = System.Drawing.Color.OrangeRed
        Me.cmdAnnulla.ButtonStyle = Renvaren.Controls.OutlookControls.ImageButton.ButtonType.RoundMedium
        Me.cmdAnnulla.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.cmdAnnulla.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.cmdAnnulla.Location = New System.Drawing.Point(86, 277)
        Me.cmdAnnulla.Name = "cmdAnnulla"
        Me.cmdAnnulla.Size = New System.Drawing.Size(74, 38)
        Me.cmdAnnulla.TabIndex = 102
        Me.cmdAnnulla.Text = "Annulla"
        '
        'LblTipo
        '
        Me.LblTipo.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.LblTipo.ForeColor = System.Drawing.Color.OrangeRed
        Me.LblTipo.Location = New System.Drawing.Point(6, 77)
        Me.LblTipo.Name = "LblTipo"
        Me.LblTipo.Size = New System.Drawing.Size(38, 13)
        Me.LblTipo.Text = "Importo"
        '
        'TouchTextBoxButton1
        '
        Me.TouchTextBoxButton1.Alignment = Renvaren.Controls.CommonControls.TouchTextBoxButtonAlignment.Right
        Me.TouchTextBoxButton1.Image = CType(resources.GetObject("TouchTextBoxButton1.Image"), System.Drawing.Image)
        Me.TouchTextBoxButton1.Name = "TouchTextBoxButton1"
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
        Me.txtImporto.Location = New System.Drawing.Point(54, 71)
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
        Me.LblApparecchio.Location = New System.Drawing.Point(5, 4)
        Me.LblApparecchio.Name = "LblApparecchio"
        Me.LblApparecchio.Size = New System.Drawing.Size(232, 16)
        '
        'CmbTaglio
        '
        Me.CmbTaglio.BorderCornerSize = 4
        Me.CmbTaglio.BorderShadow = True
        Me.CmbTaglio.BorderStyle = Renvaren.Controls.RenvarenBorderStyle.Flat
        Me.CmbTaglio.CancelButtonFont = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.CmbTaglio.Location = New System.Drawing.Point(123, 39)
        Me.CmbTaglio.Name = "CmbTaglio"
        Me.CmbTaglio.Size = New System.Drawing.Size(103, 29)
        Me.CmbTaglio.TabIndex = 109
        '
        'LblMacro
        '
        Me.LblMacro.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.LblMacro.ForeColor = System.Drawing.Color.OrangeRed
        Me.LblMacro.Location = New System.Drawing.Point(126, 20)
        Me.LblMacro.Name = "LblMacro"
        Me.LblMacro.Size = New System.Drawing.Size(29, 13)
        Me.LblMacro.Text = "Taglio"
        '
        'CmbTipoOperazione
        '
        Me.CmbTipoOperazione.BorderCornerSize = 4
        Me.CmbTipoOperazione.BorderShadow = True
        Me.CmbTipoOperazione.BorderStyle = Renvaren.Controls.RenvarenBorderStyle.Flat
        Me.CmbTipoOperazione.CancelButtonFont = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.CmbTipoOperazione.Location = New System.Drawing.Point(6, 39)
        Me.CmbTipoOperazione.Name = "CmbTipoOperazione"
        Me.CmbTipoOperazione.Size = New System.Drawing.Size(111, 29)
        Me.CmbTipoOperazione.TabIndex = 108
        '
        'TransparentLabel1
        '
        Me.TransparentLabel1.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.TransparentLabel1.ForeColor = System.Drawing.Color.OrangeRed
        Me.TransparentLabel1.Location = New System.Drawing.Point(8, 20)
        Me.TransparentLabel1.Name = "TransparentLabel1"
        Me.TransparentLabel1.Size = New System.Drawing.Size(77, 13)
        Me.TransparentLabel1.Text = "Tipo Operazione"
        '
        'CmdCancella
        '
        Me.CmdCancella.BackColor = System.Drawing.Color.Red
        Me.CmdCancella.ButtonStyle = Renvaren.Controls.OutlookControls.ImageButton.ButtonType.RoundMedium
        Me.CmdCancella.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.CmdCancella.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.CmdCancella.Location = New System.Drawing.Point(5, 277)
        Me.CmdCancella.Name = "CmdCancella"
        Me.CmdCancella.Size = New System.Drawing.Size(74, 38)
        Me.CmdCancella.TabIndex = 112
        Me.CmdCancella.Text = "Cancella"
        '
        'ChkContinua
        '
        Me.ChkContinua.Location = New System.Drawing.Point(8, 249)
        Me.ChkContinua.Name = "ChkContinua"
        Me.ChkContinua.Size = New System.Drawing.Size(208, 22)
        Me.ChkContinua.TabIndex = 118
        Me.ChkContinua.Text = "Aggiungi dopo salvataggio"
        '
        'LblTotI
        '
        Me.LblTotI.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.LblTotI.Location = New System.Drawing.Point(6, 123)
        Me.LblTotI.Name = "LblTotI"
        Me.LblTotI.Size = New System.Drawing.Size(66, 17)
        Me.LblTotI.Text = "Introdotto"
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label1.Location = New System.Drawing.Point(7, 142)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(66, 17)
        Me.Label1.Text = "Ritirato"
        '
        'TotIntrodotto
        '
        Me.TotIntrodotto.BackColor = System.Drawing.Color.WhiteSmoke
        Me.TotIntrodotto.BorderColor = System.Drawing.Color.DimGray
        Me.TotIntrodotto.ButtonSpace = 4
        Me.TotIntrodotto.ButtonTextSpace = 4
        Me.TotIntrodotto.CaretWidth = 1
        Me.TotIntrodotto.ContentMargin = New System.Drawing.Rectangle(1, 1, 1, 1)
        Me.TotIntrodotto.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.TotIntrodotto.HideSelection = False
        Me.TotIntrodotto.Location = New System.Drawing.Point(114, 117)
        Me.TotIntrodotto.Name = "TotIntrodotto"
        Me.TotIntrodotto.ReadOnly = True
        Me.TotIntrodotto.RealSelectionLength = 0
        Me.TotIntrodotto.RealSelectionStart = 0
        Me.TotIntrodotto.Size = New System.Drawing.Size(104, 20)
        Me.TotIntrodotto.TabIndex = 124
        Me.TotIntrodotto.Text = "0"
        Me.TotIntrodotto.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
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
        Me.TotPrelevato.Location = New System.Drawing.Point(114, 138)
        Me.TotPrelevato.Name = "TotPrelevato"
        Me.TotPrelevato.ReadOnly = True
        Me.TotPrelevato.RealSelectionLength = 0
        Me.TotPrelevato.RealSelectionStart = 0
        Me.TotPrelevato.Size = New System.Drawing.Size(104, 20)
        Me.TotPrelevato.TabIndex = 125
        Me.TotPrelevato.Text = "0"
        Me.TotPrelevato.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TransparentLabel2
        '
        Me.TransparentLabel2.AutoSize = False
        Me.TransparentLabel2.BackColor = System.Drawing.Color.LightGray
        Me.TransparentLabel2.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.TransparentLabel2.ForeColor = System.Drawing.Color.OrangeRed
        Me.TransparentLabel2.Location = New System.Drawing.Point(9, 101)
        Me.TransparentLabel2.Name = "TransparentLabel2"
        Me.TransparentLabel2.Size = New System.Drawing.Size(209, 13)
        Me.TransparentLabel2.Text = "  TOTALI"
        '
        'tmrSave
        '
        Me.tmrSave.Interval = 1500
        '
        'LblSaved
        '
        Me.LblSaved.AutoSize = False
        Me.LblSaved.BackColor = System.Drawing.Color.Green
        Me.LblSaved.BorderColor = System.Drawing.Color.DarkGreen
        Me.LblSaved.BorderCornerSize = 5
        Me.LblSaved.BorderStyle = Renvaren.Controls.RenvarenBorderStyle.Flat
        Me.LblSaved.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.LblSaved.ForeColor = System.Drawing.Color.White
        Me.LblSaved.Location = New System.Drawing.Point(11, 219)
        Me.LblSaved.Name = "LblSaved"
        Me.LblSaved.Size = New System.Drawing.Size(207, 24)
        Me.LblSaved.Text = "Salvataggio riuscito"
        Me.LblSaved.TextAlignment = Renvaren.Controls.CommonControls.Alignment.MiddleCenter
        Me.LblSaved.Visible = False
        '
        'btnF
        '
        Me.btnF.BackColor = System.Drawing.Color.SteelBlue
        Me.btnF.ButtonStyle = Renvaren.Controls.OutlookControls.ImageButton.ButtonType.RoundMedium
        Me.btnF.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnF.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.btnF.Location = New System.Drawing.Point(116, 160)
        Me.btnF.Name = "btnF"
        Me.btnF.Size = New System.Drawing.Size(50, 34)
        Me.btnF.TabIndex = 133
        Me.btnF.Text = ">>"
        '
        'btnB
        '
        Me.btnB.BackColor = System.Drawing.Color.SteelBlue
        Me.btnB.ButtonStyle = Renvaren.Controls.OutlookControls.ImageButton.ButtonType.RoundMedium
        Me.btnB.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnB.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.btnB.Location = New System.Drawing.Point(3, 160)
        Me.btnB.Name = "btnB"
        Me.btnB.Size = New System.Drawing.Size(50, 34)
        Me.btnB.TabIndex = 132
        Me.btnB.Text = "<<"
        '
        'lblQuanti
        '
        Me.lblQuanti.AutoSize = False
        Me.lblQuanti.BackColor = System.Drawing.Color.SlateGray
        Me.lblQuanti.BorderColor = System.Drawing.Color.LightSlateGray
        Me.lblQuanti.BorderCornerSize = 3
        Me.lblQuanti.BorderStyle = Renvaren.Controls.RenvarenBorderStyle.Flat
        Me.lblQuanti.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.lblQuanti.ForeColor = System.Drawing.Color.White
        Me.lblQuanti.Location = New System.Drawing.Point(54, 167)
        Me.lblQuanti.Name = "lblQuanti"
        Me.lblQuanti.Size = New System.Drawing.Size(61, 20)
        Me.lblQuanti.Text = "TOTALI"
        Me.lblQuanti.TextAlignment = Renvaren.Controls.CommonControls.Alignment.MiddleCenter
        '
        'btnRicava
        '
        Me.btnRicava.BackColor = System.Drawing.Color.SteelBlue
        Me.btnRicava.ButtonStyle = Renvaren.Controls.OutlookControls.ImageButton.ButtonType.RoundMedium
        Me.btnRicava.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.btnRicava.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.btnRicava.Location = New System.Drawing.Point(164, 160)
        Me.btnRicava.Name = "btnRicava"
        Me.btnRicava.Size = New System.Drawing.Size(57, 34)
        Me.btnRicava.TabIndex = 143
        Me.btnRicava.Text = "Ricava"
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
        Numeri.KeyDescriptors.Add(Me.KeyDescriptor1)
        Numeri.KeyDescriptors.Add(Me.Key4)
        Numeri.KeyDescriptors.Add(Me.KeyDescriptor2)
        Numeri.KeyDescriptors.Add(Me.Key6)
        Numeri.KeyDescriptors.Add(Me.KeyDescriptor3)
        Numeri.KeyDescriptors.Add(Me.Key2)
        Numeri.KeyDescriptors.Add(Me.Key3)
        Numeri.KeyDescriptors.Add(Me.KeyDescriptor4)
        Numeri.KeyDescriptors.Add(Me.KeyCE)
        Numeri.KeyDescriptors.Add(Me.KeyPunto)
        Numeri.KeyDescriptors.Add(Me.KeyOK)

        Numeri.Name = "Numeri"
        Numeri.UseSkin = Renvaren.Controls.Keyboard.SkinType.BlackBlue
        Numeri.Width = 160
        Me.MyNumKeyB.KeyboardLayouts.Add(Numeri)

        Me.MyNumKeyB.Location = New System.Drawing.Point(59, 160)
        Me.MyNumKeyB.Name = "MyNumKeyB"
        Me.MyNumKeyB.Size = New System.Drawing.Size(160, 147)
        Me.MyNumKeyB.Visible = False
        '
        'dtlChange
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(240, 320)
        Me.ControlBox = False
        Me.Controls.Add(Me.LblSaved)
        Me.Controls.Add(Me.MyNumKeyB)
        Me.Controls.Add(Me.btnRicava)
        Me.Controls.Add(Me.lblQuanti)
        Me.Controls.Add(Me.btnF)
        Me.Controls.Add(Me.btnB)
        Me.Controls.Add(Me.TransparentLabel2)
        Me.Controls.Add(Me.TotPrelevato)
        Me.Controls.Add(Me.TotIntrodotto)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.LblTotI)
        Me.Controls.Add(Me.ChkContinua)
        Me.Controls.Add(Me.CmdCancella)
        Me.Controls.Add(Me.CmbTaglio)
        Me.Controls.Add(Me.LblMacro)
        Me.Controls.Add(Me.CmbTipoOperazione)
        Me.Controls.Add(Me.TransparentLabel1)
        Me.Controls.Add(Me.cmdSalva)
        Me.Controls.Add(Me.cmdAnnulla)
        Me.Controls.Add(Me.LblTipo)
        Me.Controls.Add(Me.txtImporto)
        Me.Controls.Add(Me.LblApparecchio)
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Name = "dtlChange"
        Me.Text = "Change"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmdSalva As Renvaren.Controls.OutlookControls.ImageButton
    Friend WithEvents cmdAnnulla As Renvaren.Controls.OutlookControls.ImageButton
    Friend WithEvents LblTipo As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents TouchTextBoxButton1 As Renvaren.Controls.CommonControls.TouchTextBoxButton
    Friend WithEvents txtImporto As Renvaren.Controls.CommonControls.TouchTextBox
    Friend WithEvents LblApparecchio As System.Windows.Forms.Label
    Friend WithEvents CmbTaglio As Renvaren.Controls.AdvancedComboBox.AdvancedComboBox
    Friend WithEvents LblMacro As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents CmbTipoOperazione As Renvaren.Controls.AdvancedComboBox.AdvancedComboBox
    Friend WithEvents TransparentLabel1 As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents CmdCancella As Renvaren.Controls.OutlookControls.ImageButton
    Friend WithEvents ChkContinua As System.Windows.Forms.CheckBox
    Friend WithEvents LblTotI As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TotIntrodotto As Renvaren.Controls.CommonControls.TouchTextBox
    Friend WithEvents TotPrelevato As Renvaren.Controls.CommonControls.TouchTextBox
    Friend WithEvents TransparentLabel2 As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents tmrSave As System.Windows.Forms.Timer
    Friend WithEvents LblSaved As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents btnF As Renvaren.Controls.OutlookControls.ImageButton
    Friend WithEvents btnB As Renvaren.Controls.OutlookControls.ImageButton
    Friend WithEvents lblQuanti As Renvaren.Controls.CommonControls.TransparentLabel
    Friend WithEvents btnRicava As Renvaren.Controls.OutlookControls.ImageButton
    Friend WithEvents KeyOK As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents KeyPunto As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents KeyCE As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents KeyDescriptor4 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents Key3 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents Key2 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents KeyDescriptor3 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents Key6 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents KeyDescriptor2 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents Key4 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents KeyDescriptor1 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents Key9 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents Key8 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents Key7 As Renvaren.Controls.Keyboard.KeyDescriptor
    Friend WithEvents MyNumKeyB As Renvaren.Controls.Keyboard.CustomKeyboard
End Class
