<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fStampa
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fStampa))
        Me.aListMenuA = New Renvaren.Controls.AdvancedList.AdvancedList()
        Me.cmbSocieta = New System.Windows.Forms.ComboBox()
        Me.Mnu = New System.Windows.Forms.MainMenu()
        Me.MnuStampa = New System.Windows.Forms.MenuItem()
        Me.MnuPrintSoc = New System.Windows.Forms.MenuItem()
        Me.MnuPrintConc = New System.Windows.Forms.MenuItem()
        Me.MenuItem4 = New System.Windows.Forms.MenuItem()
        Me.MnuPrintAll = New System.Windows.Forms.MenuItem()
        Me.MnuBack = New System.Windows.Forms.MenuItem()
        Me.CmbConcessionario = New System.Windows.Forms.ComboBox()
        Me.lblSoc = New System.Windows.Forms.Label()
        Me.LblSonc = New System.Windows.Forms.Label()
        Me.ImgLista = New System.Windows.Forms.ImageList()
        Me.ChkIncasso = New System.Windows.Forms.CheckBox()
        Me.numCopie = New Renvaren.Controls.NumericUpDown.NumericUpDown()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.LblTipo = New System.Windows.Forms.Label()
        Me.CmbTipoApparecchio = New System.Windows.Forms.ComboBox()
        Me.SuspendLayout()
        '
        'aListMenuA
        '
        Me.aListMenuA.BackColor = System.Drawing.Color.White
        Me.aListMenuA.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.aListMenuA.DataRows.Clear()
        Me.aListMenuA.FocusOnClick = True
        Me.aListMenuA.KeyNavigation = True
        Me.aListMenuA.Location = New System.Drawing.Point(0, 1)
        Me.aListMenuA.Name = "aListMenuA"
        Me.aListMenuA.Size = New System.Drawing.Size(238, 185)
        Me.aListMenuA.TabIndex = 57
        Me.aListMenuA.ToolTipType = Renvaren.Controls.AdvancedList.ToolTipType.[Custom]
        Me.aListMenuA.TouchScrolling = True
        Me.aListMenuA.TouchSensitivity = 5
        '
        'cmbSocieta
        '
        Me.cmbSocieta.Location = New System.Drawing.Point(77, 189)
        Me.cmbSocieta.Name = "cmbSocieta"
        Me.cmbSocieta.Size = New System.Drawing.Size(160, 22)
        Me.cmbSocieta.TabIndex = 58
        Me.cmbSocieta.Visible = False
        '
        'Mnu
        '
        Me.Mnu.MenuItems.Add(Me.MnuStampa)
        Me.Mnu.MenuItems.Add(Me.MnuBack)
        '
        'MnuStampa
        '
        Me.MnuStampa.MenuItems.Add(Me.MnuPrintSoc)
        Me.MnuStampa.MenuItems.Add(Me.MnuPrintConc)
        Me.MnuStampa.MenuItems.Add(Me.MenuItem4)
        Me.MnuStampa.MenuItems.Add(Me.MnuPrintAll)
        Me.MnuStampa.Text = "Azioni"
        '
        'MnuPrintSoc
        '
        Me.MnuPrintSoc.Enabled = False
        Me.MnuPrintSoc.Text = "Stampa tutte le societa"
        '
        'MnuPrintConc
        '
        Me.MnuPrintConc.Enabled = False
        Me.MnuPrintConc.Text = "Stampa tutti i concessionari"
        '
        'MenuItem4
        '
        Me.MenuItem4.Text = "-"
        '
        'MnuPrintAll
        '
        Me.MnuPrintAll.Text = "Stampa"
        '
        'MnuBack
        '
        Me.MnuBack.Text = "Back"
        '
        'CmbConcessionario
        '
        Me.CmbConcessionario.Location = New System.Drawing.Point(77, 213)
        Me.CmbConcessionario.Name = "CmbConcessionario"
        Me.CmbConcessionario.Size = New System.Drawing.Size(160, 22)
        Me.CmbConcessionario.TabIndex = 59
        Me.CmbConcessionario.Visible = False
        '
        'lblSoc
        '
        Me.lblSoc.Location = New System.Drawing.Point(6, 192)
        Me.lblSoc.Name = "lblSoc"
        Me.lblSoc.Size = New System.Drawing.Size(49, 20)
        Me.lblSoc.Text = "Società"
        Me.lblSoc.Visible = False
        '
        'LblSonc
        '
        Me.LblSonc.Location = New System.Drawing.Point(3, 218)
        Me.LblSonc.Name = "LblSonc"
        Me.LblSonc.Size = New System.Drawing.Size(70, 20)
        Me.LblSonc.Text = "Concession."
        Me.LblSonc.Visible = False
        '
        'ImgLista
        '
        Me.ImgLista.ImageSize = New System.Drawing.Size(32, 32)
        Me.ImgLista.Images.Clear()
        Me.ImgLista.Images.Add(CType(resources.GetObject("resource"), System.Drawing.Image))
        '
        'ChkIncasso
        '
        Me.ChkIncasso.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.ChkIncasso.Location = New System.Drawing.Point(-1, 269)
        Me.ChkIncasso.Name = "ChkIncasso"
        Me.ChkIncasso.Size = New System.Drawing.Size(154, 20)
        Me.ChkIncasso.TabIndex = 60
        Me.ChkIncasso.Text = "Solo appar. incassati"
        '
        'numCopie
        '
        Me.numCopie.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.numCopie.Location = New System.Drawing.Point(194, 266)
        Me.numCopie.Maximum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.numCopie.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numCopie.MinusButton.BorderStyle = Renvaren.Controls.NumericUpDown.RenvarenBorderStyle.None
        Me.numCopie.Name = "numCopie"
        Me.numCopie.PlusButton.BorderStyle = Renvaren.Controls.NumericUpDown.RenvarenBorderStyle.None
        Me.numCopie.Size = New System.Drawing.Size(45, 24)
        Me.numCopie.TabIndex = 63
        Me.numCopie.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(158, 271)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(36, 20)
        Me.Label1.Text = "Copie"
        '
        'LblTipo
        '
        Me.LblTipo.Location = New System.Drawing.Point(3, 242)
        Me.LblTipo.Name = "LblTipo"
        Me.LblTipo.Size = New System.Drawing.Size(70, 20)
        Me.LblTipo.Text = "Tipo Appar."
        Me.LblTipo.Visible = False
        '
        'CmbTipoApparecchio
        '
        Me.CmbTipoApparecchio.Location = New System.Drawing.Point(77, 238)
        Me.CmbTipoApparecchio.Name = "CmbTipoApparecchio"
        Me.CmbTipoApparecchio.Size = New System.Drawing.Size(160, 22)
        Me.CmbTipoApparecchio.TabIndex = 67
        Me.CmbTipoApparecchio.Visible = False
        '
        'fStampa
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(240, 294)
        Me.ControlBox = False
        Me.Controls.Add(Me.LblTipo)
        Me.Controls.Add(Me.CmbTipoApparecchio)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.numCopie)
        Me.Controls.Add(Me.ChkIncasso)
        Me.Controls.Add(Me.LblSonc)
        Me.Controls.Add(Me.lblSoc)
        Me.Controls.Add(Me.CmbConcessionario)
        Me.Controls.Add(Me.cmbSocieta)
        Me.Controls.Add(Me.aListMenuA)
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Menu = Me.Mnu
        Me.Name = "fStampa"
        Me.Text = "Stampe"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents aListMenuA As Renvaren.Controls.AdvancedList.AdvancedList
    Friend WithEvents cmbSocieta As System.Windows.Forms.ComboBox
    Friend WithEvents Mnu As System.Windows.Forms.MainMenu
    Friend WithEvents MnuStampa As System.Windows.Forms.MenuItem
    Friend WithEvents MnuBack As System.Windows.Forms.MenuItem
    Friend WithEvents CmbConcessionario As System.Windows.Forms.ComboBox
    Friend WithEvents lblSoc As System.Windows.Forms.Label
    Friend WithEvents LblSonc As System.Windows.Forms.Label
    Friend WithEvents ImgLista As System.Windows.Forms.ImageList
    Friend WithEvents ChkIncasso As System.Windows.Forms.CheckBox
    Friend WithEvents numCopie As Renvaren.Controls.NumericUpDown.NumericUpDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents LblTipo As System.Windows.Forms.Label
    Friend WithEvents CmbTipoApparecchio As System.Windows.Forms.ComboBox
    Friend WithEvents MnuPrintSoc As System.Windows.Forms.MenuItem
    Friend WithEvents MnuPrintConc As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents MnuPrintAll As System.Windows.Forms.MenuItem
End Class
