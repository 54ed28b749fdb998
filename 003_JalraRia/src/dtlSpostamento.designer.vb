<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dtlSpostamento
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	'UserForm overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Friend WithEvents LblIndirizzo As System.Windows.Forms.Label
	Friend WithEvents LblLocale As System.Windows.Forms.Label
	Friend WithEvents ImgLista As System.Windows.Forms.ImageList
	Friend WithEvents TabBase As Renvaren.Controls.CommonControls.TabControl
	Friend WithEvents TabTipo As Renvaren.Controls.CommonControls.TabPage
	Friend WithEvents TabApparecchio As Renvaren.Controls.CommonControls.TabPage
	Friend WithEvents TabDati As Renvaren.Controls.CommonControls.TabPage
	Friend WithEvents TabRiepilogo As Renvaren.Controls.CommonControls.TabPage
	Friend WithEvents OptIL As System.Windows.Forms.RadioButton
	Friend WithEvents OptIM As System.Windows.Forms.RadioButton
	Friend WithEvents OptDis As System.Windows.Forms.RadioButton
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents Label3 As System.Windows.Forms.Label
	Friend WithEvents cmbLocale As Renvaren.Controls.AdvancedComboBox.AdvancedComboBox
	Friend WithEvents CmbTipoApparecchio As Renvaren.Controls.AdvancedComboBox.AdvancedComboBox
	Friend WithEvents AListApparecchi As Renvaren.Controls.AdvancedList.AdvancedList
	Friend WithEvents LblCoout As System.Windows.Forms.Label
	Friend WithEvents txtCerca As Renvaren.Controls.CommonControls.TouchTextBox
	Friend WithEvents btnClear As Renvaren.Controls.CommonControls.TouchTextBoxButton
	Friend WithEvents aListaVairiabili As Renvaren.Controls.AdvancedList.AdvancedList
	Friend WithEvents aListaRiepilogo As Renvaren.Controls.AdvancedList.AdvancedList
	Friend WithEvents ImgApparecchi As System.Windows.Forms.ImageList
	Friend WithEvents TmrSearch As System.Windows.Forms.Timer
	Friend WithEvents cmdSalva As Renvaren.Controls.OutlookControls.ImageButton
	Friend WithEvents cmdAnnulla As Renvaren.Controls.OutlookControls.ImageButton
	Friend WithEvents MyInput As Microsoft.WindowsCE.Forms.InputPanel
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dtlSpostamento))
        Me.LblIndirizzo = New System.Windows.Forms.Label()
        Me.LblLocale = New System.Windows.Forms.Label()
        Me.ImgLista = New System.Windows.Forms.ImageList()
        Me.TabBase = New Renvaren.Controls.CommonControls.TabControl()
        Me.TabTipo = New Renvaren.Controls.CommonControls.TabPage()
        Me.CmbTipoApparecchio = New Renvaren.Controls.AdvancedComboBox.AdvancedComboBox()
        Me.cmbLocale = New Renvaren.Controls.AdvancedComboBox.AdvancedComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.OptIL = New System.Windows.Forms.RadioButton()
        Me.OptIM = New System.Windows.Forms.RadioButton()
        Me.OptDis = New System.Windows.Forms.RadioButton()
        Me.TabApparecchio = New Renvaren.Controls.CommonControls.TabPage()
        Me.LblCoout = New System.Windows.Forms.Label()
        Me.txtCerca = New Renvaren.Controls.CommonControls.TouchTextBox()
        Me.btnClear = New Renvaren.Controls.CommonControls.TouchTextBoxButton()
        Me.AListApparecchi = New Renvaren.Controls.AdvancedList.AdvancedList()
        Me.TabDati = New Renvaren.Controls.CommonControls.TabPage()
        Me.aListaVairiabili = New Renvaren.Controls.AdvancedList.AdvancedList()
        Me.TabRiepilogo = New Renvaren.Controls.CommonControls.TabPage()
        Me.aListaRiepilogo = New Renvaren.Controls.AdvancedList.AdvancedList()
        Me.ImgApparecchi = New System.Windows.Forms.ImageList()
        Me.TmrSearch = New System.Windows.Forms.Timer()
        Me.cmdSalva = New Renvaren.Controls.OutlookControls.ImageButton()
        Me.cmdAnnulla = New Renvaren.Controls.OutlookControls.ImageButton()
        Me.MyInput = New Microsoft.WindowsCE.Forms.InputPanel()
        Me.TabBase.SuspendLayout()
        Me.TabTipo.SuspendLayout()
        Me.TabApparecchio.SuspendLayout()
        Me.TabDati.SuspendLayout()
        Me.TabRiepilogo.SuspendLayout()
        Me.SuspendLayout()
        '
        'LblIndirizzo
        '
        Me.LblIndirizzo.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.LblIndirizzo.Location = New System.Drawing.Point(3, 20)
        Me.LblIndirizzo.Name = "LblIndirizzo"
        Me.LblIndirizzo.Size = New System.Drawing.Size(232, 14)
        Me.LblIndirizzo.Text = "..."
        '
        'LblLocale
        '
        Me.LblLocale.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.LblLocale.Location = New System.Drawing.Point(3, 2)
        Me.LblLocale.Name = "LblLocale"
        Me.LblLocale.Size = New System.Drawing.Size(232, 16)
        Me.LblLocale.Text = "..."
        '
        'ImgLista
        '
        Me.ImgLista.Images.Clear()
        Me.ImgLista.Images.Add(CType(resources.GetObject("resource"), System.Drawing.Image))
        Me.ImgLista.Images.Add(CType(resources.GetObject("resource1"), System.Drawing.Image))
        Me.ImgLista.Images.Add(CType(resources.GetObject("resource2"), System.Drawing.Image))
        Me.ImgLista.Images.Add(CType(resources.GetObject("resource3"), System.Drawing.Image))
        Me.ImgLista.Images.Add(CType(resources.GetObject("resource4"), System.Drawing.Image))
        '
        'TabBase
        '
        Me.TabBase.BackColor = System.Drawing.Color.Gainsboro
        Me.TabBase.EnableArrowsTransparency = False
        Me.TabBase.ItemsAlignment = Renvaren.Controls.CommonControls.Alignment.TopOrLeft
        Me.TabBase.Location = New System.Drawing.Point(0, 40)
        Me.TabBase.Name = "TabBase"
        Me.TabBase.SelectedIndex = 0
        Me.TabBase.Size = New System.Drawing.Size(240, 235)
        Me.TabBase.TabIndex = 59
        Me.TabBase.TabPages.Add(Me.TabTipo)
        Me.TabBase.TabPages.Add(Me.TabApparecchio)
        Me.TabBase.TabPages.Add(Me.TabDati)
        Me.TabBase.TabPages.Add(Me.TabRiepilogo)
        Me.TabBase.TabSpacing = 2
        Me.TabBase.ToolbarSize = New System.Drawing.Size(240, 35)
        '
        'TabTipo
        '
        Me.TabTipo.BackColor = System.Drawing.Color.Transparent
        Me.TabTipo.Controls.Add(Me.CmbTipoApparecchio)
        Me.TabTipo.Controls.Add(Me.cmbLocale)
        Me.TabTipo.Controls.Add(Me.Label3)
        Me.TabTipo.Controls.Add(Me.Label2)
        Me.TabTipo.Controls.Add(Me.Label1)
        Me.TabTipo.Controls.Add(Me.OptIL)
        Me.TabTipo.Controls.Add(Me.OptIM)
        Me.TabTipo.Controls.Add(Me.OptDis)
        Me.TabTipo.Location = New System.Drawing.Point(0, 0)
        Me.TabTipo.Name = "TabTipo"
        Me.TabTipo.Size = New System.Drawing.Size(240, 200)
        Me.TabTipo.TabItem.BackColor = System.Drawing.Color.Transparent
        Me.TabTipo.TabItem.CustomSize = New System.Drawing.Size(47, 32)
        Me.TabTipo.TabItem.FocusedColor = System.Drawing.Color.Khaki
        Me.TabTipo.TabItem.ImageAlignment = Renvaren.Controls.CommonControls.Alignment.Left
        Me.TabTipo.TabItem.ImageDefault = CType(resources.GetObject("resource.ImageDefault"), System.Drawing.Bitmap)
        Me.TabTipo.TabItem.ImagePressed = CType(resources.GetObject("resource.ImagePressed"), System.Drawing.Bitmap)
        Me.TabTipo.TabItem.Name = ""
        Me.TabTipo.TabItem.TextAlignment = Renvaren.Controls.CommonControls.Alignment.Center
        '
        'CmbTipoApparecchio
        '
        Me.CmbTipoApparecchio.BorderCornerSize = 4
        Me.CmbTipoApparecchio.BorderShadow = True
        Me.CmbTipoApparecchio.BorderStyle = Renvaren.Controls.RenvarenBorderStyle.Raised3D
        Me.CmbTipoApparecchio.CancelButtonFont = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.CmbTipoApparecchio.ListHeight = 72
        Me.CmbTipoApparecchio.Location = New System.Drawing.Point(33, 90)
        Me.CmbTipoApparecchio.Name = "CmbTipoApparecchio"
        Me.CmbTipoApparecchio.Size = New System.Drawing.Size(193, 26)
        Me.CmbTipoApparecchio.TabIndex = 9
        Me.CmbTipoApparecchio.Visible = False
        '
        'cmbLocale
        '
        Me.cmbLocale.BorderCornerSize = 5
        Me.cmbLocale.BorderShadow = True
        Me.cmbLocale.BorderStyle = Renvaren.Controls.RenvarenBorderStyle.Raised3D
        Me.cmbLocale.CancelButtonFont = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.cmbLocale.Location = New System.Drawing.Point(30, 164)
        Me.cmbLocale.Name = "cmbLocale"
        Me.cmbLocale.Size = New System.Drawing.Size(198, 27)
        Me.cmbLocale.TabIndex = 8
        Me.cmbLocale.Visible = False
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label3.ForeColor = System.Drawing.Color.DimGray
        Me.Label3.Location = New System.Drawing.Point(29, 135)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(198, 26)
        Me.Label3.Text = "Sposta un apparecchio da altro locale nel Locale selezionato "
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label2.ForeColor = System.Drawing.Color.DimGray
        Me.Label2.Location = New System.Drawing.Point(31, 62)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(198, 26)
        Me.Label2.Text = "Sposta un apparecchio da magazzino nel Locale selezionato "
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label1.ForeColor = System.Drawing.Color.DimGray
        Me.Label1.Location = New System.Drawing.Point(30, 18)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(198, 26)
        Me.Label1.Text = "Sposta un apparecchio dal Locale selezionato"
        '
        'OptIL
        '
        Me.OptIL.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.OptIL.Location = New System.Drawing.Point(11, 121)
        Me.OptIL.Name = "OptIL"
        Me.OptIL.Size = New System.Drawing.Size(216, 19)
        Me.OptIL.TabIndex = 2
        Me.OptIL.Text = "Installa da altro Locale"
        '
        'OptIM
        '
        Me.OptIM.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.OptIM.Location = New System.Drawing.Point(11, 47)
        Me.OptIM.Name = "OptIM"
        Me.OptIM.Size = New System.Drawing.Size(216, 19)
        Me.OptIM.TabIndex = 1
        Me.OptIM.Text = "Installa da Magazzino"
        '
        'OptDis
        '
        Me.OptDis.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.OptDis.Location = New System.Drawing.Point(10, 4)
        Me.OptDis.Name = "OptDis"
        Me.OptDis.Size = New System.Drawing.Size(190, 19)
        Me.OptDis.TabIndex = 0
        Me.OptDis.Text = "Disinstalla"
        '
        'TabApparecchio
        '
        Me.TabApparecchio.BackColor = System.Drawing.Color.Transparent
        Me.TabApparecchio.Controls.Add(Me.LblCoout)
        Me.TabApparecchio.Controls.Add(Me.txtCerca)
        Me.TabApparecchio.Controls.Add(Me.AListApparecchi)
        Me.TabApparecchio.Location = New System.Drawing.Point(0, 0)
        Me.TabApparecchio.Name = "TabApparecchio"
        Me.TabApparecchio.Size = New System.Drawing.Size(240, 200)
        Me.TabApparecchio.TabItem.BackColor = System.Drawing.Color.Transparent
        Me.TabApparecchio.TabItem.CustomSize = New System.Drawing.Size(107, 32)
        Me.TabApparecchio.TabItem.FocusedColor = System.Drawing.Color.Transparent
        Me.TabApparecchio.TabItem.ImageAlignment = Renvaren.Controls.CommonControls.Alignment.Left
        Me.TabApparecchio.TabItem.ImageDefault = CType(resources.GetObject("resource.ImageDefault1"), System.Drawing.Bitmap)
        Me.TabApparecchio.TabItem.ImagePressed = CType(resources.GetObject("resource.ImagePressed1"), System.Drawing.Bitmap)
        Me.TabApparecchio.TabItem.Name = ""
        Me.TabApparecchio.TabItem.TextAlignment = Renvaren.Controls.CommonControls.Alignment.Center
        '
        'LblCoout
        '
        Me.LblCoout.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.LblCoout.ForeColor = System.Drawing.Color.OrangeRed
        Me.LblCoout.Location = New System.Drawing.Point(202, 11)
        Me.LblCoout.Name = "LblCoout"
        Me.LblCoout.Size = New System.Drawing.Size(30, 15)
        Me.LblCoout.Text = "0"
        Me.LblCoout.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'txtCerca
        '
        Me.txtCerca.BorderCornerSize = 4
        Me.txtCerca.BorderStyle = Renvaren.Controls.RenvarenBorderStyle.Raised3D
        Me.txtCerca.Buttons.Add(Me.btnClear)
        Me.txtCerca.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular)
        Me.txtCerca.Location = New System.Drawing.Point(3, 4)
        Me.txtCerca.Name = "txtCerca"
        Me.txtCerca.RealSelectionLength = 0
        Me.txtCerca.RealSelectionStart = 0
        Me.txtCerca.Size = New System.Drawing.Size(192, 28)
        Me.txtCerca.TabIndex = 57
        '
        'btnClear
        '
        Me.btnClear.Alignment = Renvaren.Controls.CommonControls.TouchTextBoxButtonAlignment.Right
        Me.btnClear.Image = CType(resources.GetObject("btnClear.Image"), System.Drawing.Image)
        Me.btnClear.Name = "btnClear"
        '
        'AListApparecchi
        '
        Me.AListApparecchi.BackColor = System.Drawing.Color.White
        Me.AListApparecchi.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.AListApparecchi.DataRows.Clear()
        Me.AListApparecchi.FocusOnClick = True
        Me.AListApparecchi.KeyNavigation = True
        Me.AListApparecchi.Location = New System.Drawing.Point(3, 36)
        Me.AListApparecchi.Name = "AListApparecchi"
        Me.AListApparecchi.Size = New System.Drawing.Size(234, 151)
        Me.AListApparecchi.TabIndex = 55
        Me.AListApparecchi.ToolTipType = Renvaren.Controls.AdvancedList.ToolTipType.Hybrid
        Me.AListApparecchi.TouchScrolling = True
        Me.AListApparecchi.TouchSensitivity = 3
        '
        'TabDati
        '
        Me.TabDati.Controls.Add(Me.aListaVairiabili)
        Me.TabDati.Location = New System.Drawing.Point(0, 0)
        Me.TabDati.Name = "TabDati"
        Me.TabDati.Size = New System.Drawing.Size(240, 200)
        Me.TabDati.TabItem.CustomSize = New System.Drawing.Size(0, 0)
        Me.TabDati.TabItem.ImageDefault = CType(resources.GetObject("resource.ImageDefault2"), System.Drawing.Bitmap)
        Me.TabDati.TabItem.ImagePressed = CType(resources.GetObject("resource.ImagePressed2"), System.Drawing.Bitmap)
        Me.TabDati.TabItem.Name = ""
        '
        'aListaVairiabili
        '
        Me.aListaVairiabili.BackColor = System.Drawing.Color.White
        Me.aListaVairiabili.DataRows.Clear()
        Me.aListaVairiabili.FocusOnClick = True
        Me.aListaVairiabili.KeyNavigation = True
        Me.aListaVairiabili.Location = New System.Drawing.Point(0, 6)
        Me.aListaVairiabili.Name = "aListaVairiabili"
        Me.aListaVairiabili.Size = New System.Drawing.Size(238, 180)
        Me.aListaVairiabili.TabIndex = 56
        Me.aListaVairiabili.ToolTipType = Renvaren.Controls.AdvancedList.ToolTipType.Hybrid
        Me.aListaVairiabili.TouchScrolling = True
        Me.aListaVairiabili.TouchSensitivity = 5
        '
        'TabRiepilogo
        '
        Me.TabRiepilogo.Controls.Add(Me.aListaRiepilogo)
        Me.TabRiepilogo.Location = New System.Drawing.Point(0, 0)
        Me.TabRiepilogo.Name = "TabRiepilogo"
        Me.TabRiepilogo.Size = New System.Drawing.Size(240, 200)
        Me.TabRiepilogo.TabItem.CustomSize = New System.Drawing.Size(0, 0)
        Me.TabRiepilogo.TabItem.ImageDefault = CType(resources.GetObject("resource.ImageDefault3"), System.Drawing.Bitmap)
        Me.TabRiepilogo.TabItem.ImagePressed = CType(resources.GetObject("resource.ImagePressed3"), System.Drawing.Bitmap)
        Me.TabRiepilogo.TabItem.Name = ""
        '
        'aListaRiepilogo
        '
        Me.aListaRiepilogo.BackColor = System.Drawing.Color.White
        Me.aListaRiepilogo.DataRows.Clear()
        Me.aListaRiepilogo.FocusOnClick = True
        Me.aListaRiepilogo.KeyNavigation = True
        Me.aListaRiepilogo.Location = New System.Drawing.Point(0, 6)
        Me.aListaRiepilogo.Name = "aListaRiepilogo"
        Me.aListaRiepilogo.Size = New System.Drawing.Size(238, 180)
        Me.aListaRiepilogo.TabIndex = 56
        Me.aListaRiepilogo.ToolTipType = Renvaren.Controls.AdvancedList.ToolTipType.Hybrid
        Me.aListaRiepilogo.TouchScrolling = True
        Me.aListaRiepilogo.TouchSensitivity = 5
        '
        'ImgApparecchi
        '
        Me.ImgApparecchi.ImageSize = New System.Drawing.Size(20, 20)
        Me.ImgApparecchi.Images.Clear()
        Me.ImgApparecchi.Images.Add(CType(resources.GetObject("resource5"), System.Drawing.Image))
        Me.ImgApparecchi.Images.Add(CType(resources.GetObject("resource6"), System.Drawing.Image))
        Me.ImgApparecchi.Images.Add(CType(resources.GetObject("resource7"), System.Drawing.Image))
        Me.ImgApparecchi.Images.Add(CType(resources.GetObject("resource8"), System.Drawing.Image))
        Me.ImgApparecchi.Images.Add(CType(resources.GetObject("resource9"), System.Drawing.Image))
        Me.ImgApparecchi.Images.Add(CType(resources.GetObject("resource10"), System.Drawing.Image))
        Me.ImgApparecchi.Images.Add(CType(resources.GetObject("resource11"), System.Drawing.Image))
        Me.ImgApparecchi.Images.Add(CType(resources.GetObject("resource12"), System.Drawing.Image))
        '
        'TmrSearch
        '
        Me.TmrSearch.Interval = 400
        '
        'cmdSalva
        '
        Me.cmdSalva.BackColor = System.Drawing.Color.SeaGreen
        Me.cmdSalva.BorderColor = System.Drawing.Color.DarkGreen
        Me.cmdSalva.ButtonStyle = Renvaren.Controls.OutlookControls.ImageButton.ButtonType.FlatWithText
        Me.cmdSalva.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.cmdSalva.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.cmdSalva.Location = New System.Drawing.Point(133, 279)
        Me.cmdSalva.Name = "cmdSalva"
        Me.cmdSalva.Size = New System.Drawing.Size(94, 38)
        Me.cmdSalva.TabIndex = 91
        Me.cmdSalva.Text = "Salva"
        '
        'cmdAnnulla
        '
        Me.cmdAnnulla.BackColor = System.Drawing.Color.OrangeRed
        Me.cmdAnnulla.ButtonStyle = Renvaren.Controls.OutlookControls.ImageButton.ButtonType.FlatWithText
        Me.cmdAnnulla.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.cmdAnnulla.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.cmdAnnulla.Location = New System.Drawing.Point(12, 279)
        Me.cmdAnnulla.Name = "cmdAnnulla"
        Me.cmdAnnulla.Size = New System.Drawing.Size(95, 38)
        Me.cmdAnnulla.TabIndex = 90
        Me.cmdAnnulla.Text = "Annulla"
        '
        'dtlSpostamento
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(240, 320)
        Me.ControlBox = False
        Me.Controls.Add(Me.cmdSalva)
        Me.Controls.Add(Me.cmdAnnulla)
        Me.Controls.Add(Me.TabBase)
        Me.Controls.Add(Me.LblIndirizzo)
        Me.Controls.Add(Me.LblLocale)
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Name = "dtlSpostamento"
        Me.Text = "Spostamento"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.TabBase.ResumeLayout(False)
        Me.TabTipo.ResumeLayout(False)
        Me.TabApparecchio.ResumeLayout(False)
        Me.TabDati.ResumeLayout(False)
        Me.TabRiepilogo.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class
