<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fRicambi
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fRicambi))
        Me.Mnu = New System.Windows.Forms.MainMenu
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.MnuLogout = New System.Windows.Forms.MenuItem
        Me.MnuSetup = New System.Windows.Forms.MenuItem
        Me.MnuSincronizzazione = New System.Windows.Forms.MenuItem
        Me.MnuRiepilogo = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.MnuUscita = New System.Windows.Forms.MenuItem
        Me.MnuBack = New System.Windows.Forms.MenuItem
        Me.ImgLista = New System.Windows.Forms.ImageList
        Me.aListMenu = New Renvaren.Controls.AdvancedList.AdvancedList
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
        Me.MenuItem1.MenuItems.Add(Me.MnuRiepilogo)
        Me.MenuItem1.MenuItems.Add(Me.MenuItem2)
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
        '
        'aListMenu
        '
        Me.aListMenu.BackColor = System.Drawing.SystemColors.Window
        Me.aListMenu.DataRows.Clear()
        Me.aListMenu.FooterRow = New Renvaren.Controls.AdvancedList.HeaderRow(0, New String(-1) {})
        Me.aListMenu.KeyNavigation = True
        Me.aListMenu.Location = New System.Drawing.Point(2, 3)
        Me.aListMenu.Name = "aListMenu"
        Me.aListMenu.ShowFooter = True
        Me.aListMenu.Size = New System.Drawing.Size(236, 262)
        Me.aListMenu.TabIndex = 54
        Me.aListMenu.ToolTipType = Renvaren.Controls.AdvancedList.ToolTipType.Balloon
        Me.aListMenu.TouchScrolling = True
        Me.aListMenu.TouchSensitivity = 6
        '
        'fRicambi
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(240, 294)
        Me.ControlBox = False
        Me.Controls.Add(Me.aListMenu)
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Menu = Me.Mnu
        Me.Name = "fRicambi"
        Me.Text = "Movimento Ricambi"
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
    Friend WithEvents aListMenu As Renvaren.Controls.AdvancedList.AdvancedList
End Class
