<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fMain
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fMain))
        Me.MyInput = New Microsoft.WindowsCE.Forms.InputPanel
        Me.Mnu = New System.Windows.Forms.MainMenu
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.MnuLogout = New System.Windows.Forms.MenuItem
        Me.MnuSetup = New System.Windows.Forms.MenuItem
        Me.MnuSincronizzazione = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.MnuRiepilogo = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.MnuMissione = New System.Windows.Forms.MenuItem
        Me.MnuUscita = New System.Windows.Forms.MenuItem
        Me.LblUser = New System.Windows.Forms.Label
        Me.lblData = New System.Windows.Forms.Label
        Me.aListMenu = New Renvaren.Controls.AdvancedList.AdvancedList
        Me.ImgLista = New System.Windows.Forms.ImageList
        Me.MnuSacchi = New System.Windows.Forms.MenuItem
        Me.SuspendLayout()
        '
        'Mnu
        '
        Me.Mnu.MenuItems.Add(Me.MenuItem1)
        '
        'MenuItem1
        '
        Me.MenuItem1.MenuItems.Add(Me.MnuLogout)
        Me.MenuItem1.MenuItems.Add(Me.MnuSetup)
        Me.MenuItem1.MenuItems.Add(Me.MnuSincronizzazione)
        Me.MenuItem1.MenuItems.Add(Me.MenuItem2)
        Me.MenuItem1.MenuItems.Add(Me.MnuRiepilogo)
        Me.MenuItem1.MenuItems.Add(Me.MnuSacchi)
        Me.MenuItem1.MenuItems.Add(Me.MenuItem3)
        Me.MenuItem1.MenuItems.Add(Me.MnuMissione)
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
        'MenuItem2
        '
        Me.MenuItem2.Text = "-"
        '
        'MnuRiepilogo
        '
        Me.MnuRiepilogo.Text = "Riepilogo Generale"
        '
        'MenuItem3
        '
        Me.MenuItem3.Text = "Foglio Missione"
        '
        'MnuMissione
        '
        Me.MnuMissione.Text = "-"
        '
        'MnuUscita
        '
        Me.MnuUscita.Text = "Uscita"
        '
        'LblUser
        '
        Me.LblUser.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.LblUser.ForeColor = System.Drawing.Color.Coral
        Me.LblUser.Location = New System.Drawing.Point(5, 4)
        Me.LblUser.Name = "LblUser"
        Me.LblUser.Size = New System.Drawing.Size(173, 19)
        '
        'lblData
        '
        Me.lblData.Location = New System.Drawing.Point(173, 4)
        Me.lblData.Name = "lblData"
        Me.lblData.Size = New System.Drawing.Size(82, 20)
        '
        'aListMenu
        '
        Me.aListMenu.BackColor = System.Drawing.Color.White
        CType(Me.aListMenu.DataRows, System.Collections.CollectionBase).Clear()
        Me.aListMenu.FocusOnClick = True
        Me.aListMenu.KeyNavigation = True
        Me.aListMenu.Location = New System.Drawing.Point(3, 30)
        Me.aListMenu.Name = "aListMenu"
        Me.aListMenu.Size = New System.Drawing.Size(236, 219)
        Me.aListMenu.TabIndex = 2
        Me.aListMenu.TouchScrolling = True
        Me.aListMenu.TouchSensitivity = 3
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
        '
        'MnuSacchi
        '
        Me.MnuSacchi.Text = "Riepilogo Sacchi"
        '
        'fMain
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(240, 294)
        Me.ControlBox = False
        Me.Controls.Add(Me.aListMenu)
        Me.Controls.Add(Me.lblData)
        Me.Controls.Add(Me.LblUser)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Menu = Me.Mnu
        Me.Name = "fMain"
        Me.Text = "Money Palm"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MyInput As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents Mnu As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents LblUser As System.Windows.Forms.Label
    Friend WithEvents lblData As System.Windows.Forms.Label
    Friend WithEvents aListMenu As Renvaren.Controls.AdvancedList.AdvancedList
    Friend WithEvents ImgLista As System.Windows.Forms.ImageList
    Friend WithEvents MnuLogout As System.Windows.Forms.MenuItem
    Friend WithEvents MnuSetup As System.Windows.Forms.MenuItem
    Friend WithEvents MnuSincronizzazione As System.Windows.Forms.MenuItem
    Friend WithEvents MnuUscita As System.Windows.Forms.MenuItem
    Friend WithEvents MnuRiepilogo As System.Windows.Forms.MenuItem
    Friend WithEvents MnuMissione As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MnuSacchi As System.Windows.Forms.MenuItem
End Class
