<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fApparecchio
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fApparecchio))
        Me.TblIncasso = New Renvaren.Controls.CommonControls.ToolbarControl()
        Me.btnIncasso = New Renvaren.Controls.CommonControls.ToolbarItem()
        Me.btnHopper = New Renvaren.Controls.CommonControls.ToolbarItem()
        Me.btnAcconti = New Renvaren.Controls.CommonControls.ToolbarItem()
        Me.btnChange = New Renvaren.Controls.CommonControls.ToolbarItem()
        Me.btnInfo = New Renvaren.Controls.CommonControls.ToolbarItem()
        Me.aListMenuA = New Renvaren.Controls.AdvancedList.AdvancedList()
        Me.LblLocale = New System.Windows.Forms.Label()
        Me.LblApparecchio = New System.Windows.Forms.Label()
        Me.ImgLista = New System.Windows.Forms.ImageList()
        Me.Mnu = New System.Windows.Forms.MainMenu()
        Me.MnuAzioni = New System.Windows.Forms.MenuItem()
        Me.MnuBack = New System.Windows.Forms.MenuItem()
        Me.SuspendLayout()
        '
        'TblIncasso
        '
        Me.TblIncasso.ArrowsTransparency = CType(140, Byte)
        Me.TblIncasso.BackColor = System.Drawing.Color.Gainsboro
        Me.TblIncasso.BackgroundImage = CType(resources.GetObject("TblIncasso.BackgroundImage"), System.Drawing.Bitmap)
        Me.TblIncasso.Dock = System.Windows.Forms.DockStyle.Top
        Me.TblIncasso.EnableArrowsTransparency = False
        Me.TblIncasso.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.TblIncasso.Items.Add(Me.btnIncasso)
        Me.TblIncasso.Items.Add(Me.btnHopper)
        Me.TblIncasso.Items.Add(Me.btnAcconti)
        Me.TblIncasso.Items.Add(Me.btnChange)
        Me.TblIncasso.Items.Add(Me.btnInfo)
        Me.TblIncasso.ItemsAlignment = CType(7, Renvaren.Controls.CommonControls.Alignment)
        Me.TblIncasso.ItemSpacing = 1
        Me.TblIncasso.Location = New System.Drawing.Point(0, 0)
        Me.TblIncasso.Name = "TblIncasso"
        Me.TblIncasso.Size = New System.Drawing.Size(240, 39)
        Me.TblIncasso.TabIndex = 1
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
        Me.btnIncasso.TransparentColor = System.Drawing.Color.Black
        '
        'btnHopper
        '
        Me.btnHopper.BackColor = System.Drawing.Color.Transparent
        Me.btnHopper.CustomSize = New System.Drawing.Size(40, 28)
        Me.btnHopper.ForeColor = System.Drawing.Color.White
        Me.btnHopper.ImageDefault = CType(resources.GetObject("btnHopper.ImageDefault"), System.Drawing.Bitmap)
        Me.btnHopper.ImagePressed = CType(resources.GetObject("btnHopper.ImagePressed"), System.Drawing.Bitmap)
        Me.btnHopper.Name = "btnHopper"
        '
        'btnAcconti
        '
        Me.btnAcconti.BackColor = System.Drawing.Color.Transparent
        Me.btnAcconti.CustomSize = New System.Drawing.Size(100, 28)
        Me.btnAcconti.ForeColor = System.Drawing.Color.White
        Me.btnAcconti.ImageAlignment = CType(7, Renvaren.Controls.CommonControls.Alignment)
        Me.btnAcconti.ImageDefault = CType(resources.GetObject("btnAcconti.ImageDefault"), System.Drawing.Bitmap)
        Me.btnAcconti.ImagePressed = CType(resources.GetObject("btnAcconti.ImagePressed"), System.Drawing.Bitmap)
        Me.btnAcconti.Name = "btnAcconti"
        Me.btnAcconti.StretchImage = True
        '
        'btnChange
        '
        Me.btnChange.CustomSize = New System.Drawing.Size(0, 0)
        Me.btnChange.ImageDefault = CType(resources.GetObject("btnChange.ImageDefault"), System.Drawing.Bitmap)
        Me.btnChange.ImagePressed = CType(resources.GetObject("btnChange.ImagePressed"), System.Drawing.Bitmap)
        Me.btnChange.Name = "btnChange"
        '
        'btnInfo
        '
        Me.btnInfo.CustomSize = New System.Drawing.Size(0, 0)
        Me.btnInfo.ImageDefault = CType(resources.GetObject("btnInfo.ImageDefault"), System.Drawing.Bitmap)
        Me.btnInfo.ImagePressed = CType(resources.GetObject("btnInfo.ImagePressed"), System.Drawing.Bitmap)
        Me.btnInfo.Name = "btnInfo"
        '
        'aListMenuA
        '
        Me.aListMenuA.BackColor = System.Drawing.Color.White
        Me.aListMenuA.DataRows.Clear()
        Me.aListMenuA.FocusOnClick = True
        Me.aListMenuA.KeyNavigation = True
        Me.aListMenuA.Location = New System.Drawing.Point(2, 79)
        Me.aListMenuA.Name = "aListMenuA"
        Me.aListMenuA.Size = New System.Drawing.Size(238, 186)
        Me.aListMenuA.TabIndex = 55
        Me.aListMenuA.ToolTipType = Renvaren.Controls.AdvancedList.ToolTipType.SingleLine
        Me.aListMenuA.TouchScrolling = True
        Me.aListMenuA.TouchSensitivity = 3
        '
        'LblLocale
        '
        Me.LblLocale.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.LblLocale.Location = New System.Drawing.Point(3, 62)
        Me.LblLocale.Name = "LblLocale"
        Me.LblLocale.Size = New System.Drawing.Size(232, 14)
        Me.LblLocale.Text = "Label1"
        '
        'LblApparecchio
        '
        Me.LblApparecchio.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.LblApparecchio.Location = New System.Drawing.Point(3, 44)
        Me.LblApparecchio.Name = "LblApparecchio"
        Me.LblApparecchio.Size = New System.Drawing.Size(232, 16)
        Me.LblApparecchio.Text = "Label1"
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
        'Mnu
        '
        Me.Mnu.MenuItems.Add(Me.MnuAzioni)
        Me.Mnu.MenuItems.Add(Me.MnuBack)
        '
        'MnuAzioni
        '
        Me.MnuAzioni.Text = "Conta Soldi"
        '
        'MnuBack
        '
        Me.MnuBack.Text = "Back"
        '
        'fApparecchio
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(240, 294)
        Me.ControlBox = False
        Me.Controls.Add(Me.LblLocale)
        Me.Controls.Add(Me.LblApparecchio)
        Me.Controls.Add(Me.aListMenuA)
        Me.Controls.Add(Me.TblIncasso)
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Menu = Me.Mnu
        Me.Name = "fApparecchio"
        Me.Text = "Incasso"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TblIncasso As Renvaren.Controls.CommonControls.ToolbarControl
    Friend WithEvents btnIncasso As Renvaren.Controls.CommonControls.ToolbarItem
    Friend WithEvents btnHopper As Renvaren.Controls.CommonControls.ToolbarItem
    Friend WithEvents btnAcconti As Renvaren.Controls.CommonControls.ToolbarItem
    Friend WithEvents aListMenuA As Renvaren.Controls.AdvancedList.AdvancedList
    Friend WithEvents btnInfo As Renvaren.Controls.CommonControls.ToolbarItem
    Friend WithEvents LblLocale As System.Windows.Forms.Label
    Friend WithEvents LblApparecchio As System.Windows.Forms.Label
    Friend WithEvents btnChange As Renvaren.Controls.CommonControls.ToolbarItem
    Friend WithEvents ImgLista As System.Windows.Forms.ImageList
    Friend WithEvents Mnu As System.Windows.Forms.MainMenu
    Friend WithEvents MnuAzioni As System.Windows.Forms.MenuItem
    Friend WithEvents MnuBack As System.Windows.Forms.MenuItem
End Class
