<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fLetture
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
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fLetture))
        Me.Mnu = New System.Windows.Forms.MainMenu
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.MnuLeggi = New System.Windows.Forms.MenuItem()
        Me.MenuItem2 = New System.Windows.Forms.MenuItem()
        Me.aListMenuA = New Renvaren.Controls.AdvancedList.AdvancedList()
        Me.LblProgress = New System.Windows.Forms.Label()
        Me.pctLogo = New System.Windows.Forms.PictureBox
        Me.ImgApparecchi = New System.Windows.Forms.ImageList
        Me.tmrPolling = New System.Windows.Forms.Timer
        Me.LblLocale = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'Mnu
        '
        Me.Mnu.MenuItems.Add(Me.MenuItem1)
        Me.Mnu.MenuItems.Add(Me.MenuItem2)
        '
        'MenuItem1
        '
        Me.MenuItem1.MenuItems.Add(Me.MnuLeggi)
        Me.MenuItem1.Text = "Azioni"
        '
        'MnuLeggi
        '
        Me.MnuLeggi.Text = "Avvia Lettura"
        '
        'MenuItem2
        '
        Me.MenuItem2.Text = "Back"
        '
        'aListMenuA
        '
        Me.aListMenuA.BackColor = System.Drawing.Color.White
        Me.aListMenuA.DataRows.Clear()
        Me.aListMenuA.FocusOnClick = True
        Me.aListMenuA.KeyNavigation = True
        Me.aListMenuA.Location = New System.Drawing.Point(1, 96)
        Me.aListMenuA.Name = "aListMenuA"
        Me.aListMenuA.Size = New System.Drawing.Size(238, 147)
        Me.aListMenuA.TabIndex = 57
        Me.aListMenuA.ToolTipType = Renvaren.Controls.AdvancedList.ToolTipType.Auto
        Me.aListMenuA.TouchScrolling = True
        Me.aListMenuA.TouchSensitivity = 5
        '
        'LblProgress
        '
        Me.LblProgress.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.LblProgress.Location = New System.Drawing.Point(6, 251)
        Me.LblProgress.Name = "LblProgress"
        Me.LblProgress.Size = New System.Drawing.Size(229, 41)
        Me.LblProgress.Text = "Pronto"
        Me.LblProgress.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'pctLogo
        '
        Me.pctLogo.Image = CType(resources.GetObject("pctLogo.Image"), System.Drawing.Image)
        Me.pctLogo.Location = New System.Drawing.Point(5, 3)
        Me.pctLogo.Name = "pctLogo"
        Me.pctLogo.Size = New System.Drawing.Size(232, 52)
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
        'tmrPolling
        '
        Me.tmrPolling.Interval = 6000
        '
        'LblLocale
        '
        Me.LblLocale.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.LblLocale.Location = New System.Drawing.Point(6, 58)
        Me.LblLocale.Name = "LblLocale"
        Me.LblLocale.Size = New System.Drawing.Size(229, 31)
        '
        'fLetture
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(240, 294)
        Me.Controls.Add(Me.LblLocale)
        Me.Controls.Add(Me.pctLogo)
        Me.Controls.Add(Me.LblProgress)
        Me.Controls.Add(Me.aListMenuA)
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Menu = Me.Mnu
        Me.Name = "fLetture"
        Me.Text = "fLetture"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub
    Private Mnu As System.Windows.Forms.MainMenu
    Friend WithEvents aListMenuA As Renvaren.Controls.AdvancedList.AdvancedList
    Friend WithEvents LblProgress As System.Windows.Forms.Label
    Friend WithEvents pctLogo As System.Windows.Forms.PictureBox
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents ImgApparecchi As System.Windows.Forms.ImageList
    Friend WithEvents MnuLeggi As System.Windows.Forms.MenuItem
    Friend WithEvents tmrPolling As System.Windows.Forms.Timer
    Friend WithEvents LblLocale As System.Windows.Forms.Label
End Class
