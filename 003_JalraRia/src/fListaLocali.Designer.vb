<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fListaLocali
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fListaLocali))
        Me.Mnu = New System.Windows.Forms.MainMenu
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.MnuLogout = New System.Windows.Forms.MenuItem
        Me.MnuSetup = New System.Windows.Forms.MenuItem
        Me.MnuSincronizzazione = New System.Windows.Forms.MenuItem
        Me.MnuRiepilogo = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.MnuStampaAll = New System.Windows.Forms.MenuItem
        Me.MnuStampaSel = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.MnuAll = New System.Windows.Forms.MenuItem
        Me.MnuUscita = New System.Windows.Forms.MenuItem
        Me.MnuBack = New System.Windows.Forms.MenuItem
        Me.ImgLista = New System.Windows.Forms.ImageList
        Me.TmrSearch = New System.Windows.Forms.Timer
        Me.AdvancedComboBox1 = New Renvaren.Controls.AdvancedComboBox.AdvancedComboBox
        Me.LblCoout = New System.Windows.Forms.Label
        Me.txtCerca = New Renvaren.Controls.CommonControls.TouchTextBox
        Me.btnClear = New Renvaren.Controls.CommonControls.TouchTextBoxButton
        Me.aListMenu = New Renvaren.Controls.AdvancedList.AdvancedList
        Me.CmbGiro = New System.Windows.Forms.ComboBox
        Me.TblLista = New Renvaren.Controls.CommonControls.ToolbarControl
        Me.btnIncasso = New Renvaren.Controls.CommonControls.ToolbarItem
        Me.btnGuasti = New Renvaren.Controls.CommonControls.ToolbarItem
        Me.btnSpostamenti = New Renvaren.Controls.CommonControls.ToolbarItem
        Me.btnAttivita = New Renvaren.Controls.CommonControls.ToolbarItem
        Me.btnTodo = New Renvaren.Controls.CommonControls.ToolbarItem
        Me.MyInput = New Microsoft.WindowsCE.Forms.InputPanel
        Me.MenuItem4 = New System.Windows.Forms.MenuItem
        Me.MnuSacchi = New System.Windows.Forms.MenuItem
        Me.SuspendLayout()
        '
        'Mnu
        '
        Me.Mnu.MenuItems.Add(Me.MenuItem1)
        Me.Mnu.MenuItems.Add(Me.MnuBack)
        '
        'MenuItem1
        '
        Me.MenuItem1.MenuItems.Add(Me.MnuLogout)
        Me.MenuItem1.MenuItems.Add(Me.MnuSetup)
        Me.MenuItem1.MenuItems.Add(Me.MnuSincronizzazione)
        Me.MenuItem1.MenuItems.Add(Me.MenuItem4)
        Me.MenuItem1.MenuItems.Add(Me.MnuRiepilogo)
        Me.MenuItem1.MenuItems.Add(Me.MnuSacchi)
        Me.MenuItem1.MenuItems.Add(Me.MenuItem2)
        Me.MenuItem1.MenuItems.Add(Me.MnuStampaAll)
        Me.MenuItem1.MenuItems.Add(Me.MnuStampaSel)
        Me.MenuItem1.MenuItems.Add(Me.MenuItem3)
        Me.MenuItem1.MenuItems.Add(Me.MnuAll)
        Me.MenuItem1.MenuItems.Add(Me.MnuUscita)
        Me.MenuItem1.Text = "Azioni"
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
        'MnuStampaAll
        '
        Me.MnuStampaAll.Text = "Stampa tutti"
        '
        'MnuStampaSel
        '
        Me.MnuStampaSel.Text = "Stampa selezionato"
        '
        'MenuItem3
        '
        Me.MenuItem3.Text = "-"
        '
        'MnuAll
        '
        Me.MnuAll.Checked = True
        Me.MnuAll.Text = "Ricerca con MoneyGate"
        '
        'MnuUscita
        '
        Me.MnuUscita.Text = "Uscita"
        '
        'MnuBack
        '
        Me.MnuBack.Text = "Back"
        '
        'ImgLista
        '
        Me.ImgLista.ImageSize = New System.Drawing.Size(32, 32)
        Me.ImgLista.Images.Clear()
        Me.ImgLista.Images.Add(CType(resources.GetObject("resource"), System.Drawing.Image))
        Me.ImgLista.Images.Add(CType(resources.GetObject("resource1"), System.Drawing.Image))
        Me.ImgLista.Images.Add(CType(resources.GetObject("resource2"), System.Drawing.Image))
        Me.ImgLista.Images.Add(CType(resources.GetObject("resource3"), System.Drawing.Image))
        Me.ImgLista.Images.Add(CType(resources.GetObject("resource4"), System.Drawing.Image))
        Me.ImgLista.Images.Add(CType(resources.GetObject("resource5"), System.Drawing.Image))
        Me.ImgLista.Images.Add(CType(resources.GetObject("resource6"), System.Drawing.Image))
        Me.ImgLista.Images.Add(CType(resources.GetObject("resource7"), System.Drawing.Image))
        Me.ImgLista.Images.Add(CType(resources.GetObject("resource8"), System.Drawing.Image))
        Me.ImgLista.Images.Add(CType(resources.GetObject("resource9"), System.Drawing.Image))
        Me.ImgLista.Images.Add(CType(resources.GetObject("resource10"), System.Drawing.Image))
        Me.ImgLista.Images.Add(CType(resources.GetObject("resource11"), System.Drawing.Image))
        Me.ImgLista.Images.Add(CType(resources.GetObject("resource12"), System.Drawing.Image))
        Me.ImgLista.Images.Add(CType(resources.GetObject("resource13"), System.Drawing.Image))
        Me.ImgLista.Images.Add(CType(resources.GetObject("resource14"), System.Drawing.Image))
        Me.ImgLista.Images.Add(CType(resources.GetObject("resource15"), System.Drawing.Image))
        Me.ImgLista.Images.Add(CType(resources.GetObject("resource16"), System.Drawing.Image))
        '
        'TmrSearch
        '
        Me.TmrSearch.Interval = 400
        '
        'AdvancedComboBox1
        '
        Me.AdvancedComboBox1.ListGridLines = True
        Me.AdvancedComboBox1.Location = New System.Drawing.Point(0, 0)
        Me.AdvancedComboBox1.Name = "AdvancedComboBox1"
        Me.AdvancedComboBox1.Size = New System.Drawing.Size(200, 40)
        Me.AdvancedComboBox1.TabIndex = 0
        Me.AdvancedComboBox1.TouchScrolling = True
        '
        'LblCoout
        '
        Me.LblCoout.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.LblCoout.ForeColor = System.Drawing.Color.OrangeRed
        Me.LblCoout.Location = New System.Drawing.Point(204, 47)
        Me.LblCoout.Name = "LblCoout"
        Me.LblCoout.Size = New System.Drawing.Size(35, 15)
        Me.LblCoout.Text = "0"
        Me.LblCoout.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'txtCerca
        '
        Me.txtCerca.BorderCornerSize = 2
        Me.txtCerca.BorderStyle = Renvaren.Controls.RenvarenBorderStyle.NoBorders
        Me.txtCerca.Buttons.Add(Me.btnClear)
        Me.txtCerca.CaretWidth = 1
        Me.txtCerca.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular)
        Me.txtCerca.Location = New System.Drawing.Point(5, 42)
        Me.txtCerca.Name = "txtCerca"
        Me.txtCerca.RealSelectionLength = 0
        Me.txtCerca.RealSelectionStart = 0
        Me.txtCerca.Size = New System.Drawing.Size(192, 25)
        Me.txtCerca.TabIndex = 1
        '
        'btnClear
        '
        Me.btnClear.Alignment = Renvaren.Controls.CommonControls.TouchTextBoxButtonAlignment.Right
        Me.btnClear.Image = CType(resources.GetObject("btnClear.Image"), System.Drawing.Image)
        Me.btnClear.Name = "btnClear"
        '
        'aListMenu
        '
        Me.aListMenu.BackColor = System.Drawing.SystemColors.Window
        Me.aListMenu.DataRows.Clear()
        Me.aListMenu.FocusOnClick = True
        Me.aListMenu.KeyNavigation = True
        Me.aListMenu.Location = New System.Drawing.Point(2, 99)
        Me.aListMenu.Name = "aListMenu"
        Me.aListMenu.Size = New System.Drawing.Size(235, 166)
        Me.aListMenu.TabIndex = 3
        Me.aListMenu.ToolTipType = Renvaren.Controls.AdvancedList.ToolTipType.CustomToolTip
        Me.aListMenu.TouchScrolling = True
        Me.aListMenu.TouchSensitivity = 12
        '
        'CmbGiro
        '
        Me.CmbGiro.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular)
        Me.CmbGiro.Location = New System.Drawing.Point(5, 71)
        Me.CmbGiro.Name = "CmbGiro"
        Me.CmbGiro.Size = New System.Drawing.Size(232, 25)
        Me.CmbGiro.TabIndex = 2
        '
        'TblLista
        '
        Me.TblLista.ArrowsTransparency = CType(140, Byte)
        Me.TblLista.BackColor = System.Drawing.Color.Gainsboro
        Me.TblLista.BackgroundImage = CType(resources.GetObject("TblLista.BackgroundImage"), System.Drawing.Bitmap)
        Me.TblLista.Dock = System.Windows.Forms.DockStyle.Top
        Me.TblLista.EnableArrowsTransparency = False
        Me.TblLista.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.TblLista.Items.Add(Me.btnIncasso)
        Me.TblLista.Items.Add(Me.btnGuasti)
        Me.TblLista.Items.Add(Me.btnSpostamenti)
        Me.TblLista.Items.Add(Me.btnAttivita)
        Me.TblLista.Items.Add(Me.btnTodo)
        Me.TblLista.ItemsAlignment = Renvaren.Controls.CommonControls.Alignment.MiddleCenter
        Me.TblLista.Location = New System.Drawing.Point(0, 0)
        Me.TblLista.Name = "TblLista"
        Me.TblLista.Size = New System.Drawing.Size(240, 39)
        Me.TblLista.TabIndex = 4
        '
        'btnIncasso
        '
        Me.btnIncasso.BackColor = System.Drawing.Color.Transparent
        Me.btnIncasso.CustomSize = New System.Drawing.Size(100, 28)
        Me.btnIncasso.FocusedForeColor = System.Drawing.Color.Empty
        Me.btnIncasso.ForeColor = System.Drawing.Color.White
        Me.btnIncasso.ImageDefault = CType(resources.GetObject("btnIncasso.ImageDefault"), System.Drawing.Bitmap)
        Me.btnIncasso.ImagePressed = CType(resources.GetObject("btnIncasso.ImagePressed"), System.Drawing.Bitmap)
        Me.btnIncasso.Name = "btnIncasso"
        Me.btnIncasso.StretchImage = True
        Me.btnIncasso.TransparentColor = System.Drawing.Color.Black
        '
        'btnGuasti
        '
        Me.btnGuasti.BackColor = System.Drawing.Color.Transparent
        Me.btnGuasti.CustomSize = New System.Drawing.Size(40, 28)
        Me.btnGuasti.ForeColor = System.Drawing.Color.White
        Me.btnGuasti.ImageDefault = CType(resources.GetObject("btnGuasti.ImageDefault"), System.Drawing.Bitmap)
        Me.btnGuasti.ImagePressed = CType(resources.GetObject("btnGuasti.ImagePressed"), System.Drawing.Bitmap)
        Me.btnGuasti.Name = "btnGuasti"
        Me.btnGuasti.StretchImage = True
        '
        'btnSpostamenti
        '
        Me.btnSpostamenti.BackColor = System.Drawing.Color.Transparent
        Me.btnSpostamenti.CustomSize = New System.Drawing.Size(100, 28)
        Me.btnSpostamenti.ForeColor = System.Drawing.Color.White
        Me.btnSpostamenti.ImageAlignment = Renvaren.Controls.CommonControls.Alignment.MiddleCenter
        Me.btnSpostamenti.ImageDefault = CType(resources.GetObject("btnSpostamenti.ImageDefault"), System.Drawing.Bitmap)
        Me.btnSpostamenti.ImagePressed = CType(resources.GetObject("btnSpostamenti.ImagePressed"), System.Drawing.Bitmap)
        Me.btnSpostamenti.Name = "btnSpostamenti"
        Me.btnSpostamenti.StretchImage = True
        '
        'btnAttivita
        '
        Me.btnAttivita.CustomSize = New System.Drawing.Size(0, 0)
        Me.btnAttivita.ImageDefault = CType(resources.GetObject("btnAttivita.ImageDefault"), System.Drawing.Bitmap)
        Me.btnAttivita.ImagePressed = CType(resources.GetObject("btnAttivita.ImagePressed"), System.Drawing.Bitmap)
        Me.btnAttivita.Name = "btnAttivita"
        Me.btnAttivita.StretchImage = True
        '
        'btnTodo
        '
        Me.btnTodo.CustomSize = New System.Drawing.Size(0, 0)
        Me.btnTodo.ImageDefault = CType(resources.GetObject("btnTodo.ImageDefault"), System.Drawing.Bitmap)
        Me.btnTodo.ImagePressed = CType(resources.GetObject("btnTodo.ImagePressed"), System.Drawing.Bitmap)
        Me.btnTodo.Name = "btnTodo"
        Me.btnTodo.StretchImage = True
        '
        'MenuItem4
        '
        Me.MenuItem4.Text = "-"
        '
        'MnuSacchi
        '
        Me.MnuSacchi.Text = "Riepilogo Sacchi"
        '
        'fListaLocali
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(240, 294)
        Me.ControlBox = False
        Me.Controls.Add(Me.TblLista)
        Me.Controls.Add(Me.CmbGiro)
        Me.Controls.Add(Me.LblCoout)
        Me.Controls.Add(Me.txtCerca)
        Me.Controls.Add(Me.aListMenu)
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Menu = Me.Mnu
        Me.Name = "fListaLocali"
        Me.Text = "Lista Locali"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Mnu As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MnuLogout As System.Windows.Forms.MenuItem
    Friend WithEvents MnuSetup As System.Windows.Forms.MenuItem
    Friend WithEvents MnuSincronizzazione As System.Windows.Forms.MenuItem
    Friend WithEvents MnuRiepilogo As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MnuUscita As System.Windows.Forms.MenuItem
    Friend WithEvents MnuBack As System.Windows.Forms.MenuItem
    Friend WithEvents ImgLista As System.Windows.Forms.ImageList
    Friend WithEvents TmrSearch As System.Windows.Forms.Timer
    Friend WithEvents MnuAll As System.Windows.Forms.MenuItem
    Friend WithEvents AdvancedComboBox1 As Renvaren.Controls.AdvancedComboBox.AdvancedComboBox
    Friend WithEvents LblCoout As System.Windows.Forms.Label
    Friend WithEvents txtCerca As Renvaren.Controls.CommonControls.TouchTextBox
    Friend WithEvents btnClear As Renvaren.Controls.CommonControls.TouchTextBoxButton
    Friend WithEvents aListMenu As Renvaren.Controls.AdvancedList.AdvancedList
    Friend WithEvents CmbGiro As System.Windows.Forms.ComboBox
    Friend WithEvents TblLista As Renvaren.Controls.CommonControls.ToolbarControl
    Friend WithEvents btnIncasso As Renvaren.Controls.CommonControls.ToolbarItem
    Friend WithEvents btnGuasti As Renvaren.Controls.CommonControls.ToolbarItem
    Friend WithEvents btnSpostamenti As Renvaren.Controls.CommonControls.ToolbarItem
    Friend WithEvents btnAttivita As Renvaren.Controls.CommonControls.ToolbarItem
    Friend WithEvents btnTodo As Renvaren.Controls.CommonControls.ToolbarItem
    Friend WithEvents MyInput As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents MnuStampaAll As System.Windows.Forms.MenuItem
    Friend WithEvents MnuStampaSel As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents MnuSacchi As System.Windows.Forms.MenuItem
End Class
