<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fMovimentiRicambi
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fMovimentiRicambi))
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.aListMenu = New Renvaren.Controls.AdvancedList.AdvancedList
        Me.MnuUscita = New System.Windows.Forms.MenuItem
        Me.MnuRiepilogo = New System.Windows.Forms.MenuItem
        Me.MnuBack = New System.Windows.Forms.MenuItem
        Me.MnuSincronizzazione = New System.Windows.Forms.MenuItem
        Me.Mnu = New System.Windows.Forms.MainMenu
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.MnuLogout = New System.Windows.Forms.MenuItem
        Me.MnuSetup = New System.Windows.Forms.MenuItem
        Me.ImgLista = New System.Windows.Forms.ImageList
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.MnuStampaAll = New System.Windows.Forms.MenuItem
        Me.MnuStampaSel = New System.Windows.Forms.MenuItem
        Me.SuspendLayout()
        '
        'MenuItem2
        '
        Me.MenuItem2.Text = "-"
        '
        'aListMenu
        '
        Me.aListMenu.BackColor = System.Drawing.SystemColors.Window
        CType(Me.aListMenu.DataRows, System.Collections.CollectionBase).Clear()
        Me.aListMenu.KeyNavigation = True
        Me.aListMenu.Location = New System.Drawing.Point(2, 3)
        Me.aListMenu.Name = "aListMenu"
        Me.aListMenu.Size = New System.Drawing.Size(236, 262)
        Me.aListMenu.TabIndex = 55
        Me.aListMenu.ToolTipType = Renvaren.Controls.AdvancedList.ToolTipType.Standard
        Me.aListMenu.TouchScrolling = True
        Me.aListMenu.TouchSensitivity = 6
        '
        'MnuUscita
        '
        Me.MnuUscita.Text = "Uscita"
        '
        'MnuRiepilogo
        '
        Me.MnuRiepilogo.Text = "Riepilogo Generale"
        '
        'MnuBack
        '
        Me.MnuBack.Text = "Back"
        '
        'MnuSincronizzazione
        '
        Me.MnuSincronizzazione.Text = "Sincronizzazione"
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
        Me.MenuItem1.MenuItems.Add(Me.MnuStampaAll)
        Me.MenuItem1.MenuItems.Add(Me.MnuStampaSel)
        Me.MenuItem1.MenuItems.Add(Me.MenuItem3)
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
        'ImgLista
        '
        Me.ImgLista.ImageSize = New System.Drawing.Size(32, 32)
        Me.ImgLista.Images.Clear()
        Me.ImgLista.Images.Add(CType(resources.GetObject("resource"), System.Drawing.Image))
        Me.ImgLista.Images.Add(CType(resources.GetObject("resource1"), System.Drawing.Image))
        '
        'MenuItem3
        '
        Me.MenuItem3.Text = "-"
        '
        'MnuStampaAll
        '
        Me.MnuStampaAll.Text = "Stampa tutti"
        '
        'MnuStampaSel
        '
        Me.MnuStampaSel.Text = "Stampa selezionato"
        '
        'fMovimentiRicambi
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(240, 294)
        Me.ControlBox = False
        Me.Controls.Add(Me.aListMenu)
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Menu = Me.Mnu
        Me.Name = "fMovimentiRicambi"
        Me.Text = "fMovimentiRicambi"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents aListMenu As Renvaren.Controls.AdvancedList.AdvancedList
    Friend WithEvents MnuUscita As System.Windows.Forms.MenuItem
    Friend WithEvents MnuRiepilogo As System.Windows.Forms.MenuItem
    Friend WithEvents MnuBack As System.Windows.Forms.MenuItem
    Friend WithEvents MnuSincronizzazione As System.Windows.Forms.MenuItem
    Friend WithEvents Mnu As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MnuLogout As System.Windows.Forms.MenuItem
    Friend WithEvents MnuSetup As System.Windows.Forms.MenuItem
    Friend WithEvents ImgLista As System.Windows.Forms.ImageList
    Friend WithEvents MnuStampaSel As System.Windows.Forms.MenuItem
    Friend WithEvents MnuStampaAll As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
End Class
