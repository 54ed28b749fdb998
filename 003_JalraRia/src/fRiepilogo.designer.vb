<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fRiepilogo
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fRiepilogo))
        Me.MnuMissione = New System.Windows.Forms.MenuItem
        Me.aListMenu = New Renvaren.Controls.AdvancedList.AdvancedList
        Me.MnuUscita = New System.Windows.Forms.MenuItem
        Me.MnuBack = New System.Windows.Forms.MenuItem
        Me.MnuSincronizzazione = New System.Windows.Forms.MenuItem
        Me.Mnu = New System.Windows.Forms.MainMenu
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.MnuLogout = New System.Windows.Forms.MenuItem
        Me.MnuSetup = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.MnuStampa = New System.Windows.Forms.MenuItem
        Me.MnuStampaS = New System.Windows.Forms.MenuItem
        Me.MnuStampaC = New System.Windows.Forms.MenuItem
        Me.MenuItem4 = New System.Windows.Forms.MenuItem
        Me.ImgLista = New System.Windows.Forms.ImageList
        Me.LblInfo = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'MnuMissione
        '
        Me.MnuMissione.Text = "-"
        '
        'aListMenu
        '
        Me.aListMenu.BackColor = System.Drawing.SystemColors.Window
        Me.aListMenu.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.aListMenu.DataRows.Clear()
        Me.aListMenu.KeyNavigation = True
        Me.aListMenu.Location = New System.Drawing.Point(2, 53)
        Me.aListMenu.Name = "aListMenu"
        Me.aListMenu.Size = New System.Drawing.Size(236, 238)
        Me.aListMenu.TabIndex = 55
        Me.aListMenu.ToolTipType = Renvaren.Controls.AdvancedList.ToolTipType.Flat
        Me.aListMenu.TouchScrolling = True
        Me.aListMenu.TouchSensitivity = 6
        '
        'MnuUscita
        '
        Me.MnuUscita.Text = "Uscita"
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
        Me.MenuItem1.MenuItems.Add(Me.MenuItem2)
        Me.MenuItem1.MenuItems.Add(Me.MenuItem3)
        Me.MenuItem1.MenuItems.Add(Me.MnuMissione)
        Me.MenuItem1.MenuItems.Add(Me.MnuStampa)
        Me.MenuItem1.MenuItems.Add(Me.MenuItem4)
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
        'MenuItem2
        '
        Me.MenuItem2.Text = "-"
        '
        'MenuItem3
        '
        Me.MenuItem3.Text = "Foglio Missione"
        '
        'MnuStampa
        '
        Me.MnuStampa.Enabled = False
        Me.MnuStampa.MenuItems.Add(Me.MnuStampaS)
        Me.MnuStampa.MenuItems.Add(Me.MnuStampaC)
        Me.MnuStampa.Text = "Stampa"
        '
        'MnuStampaS
        '
        Me.MnuStampaS.Text = "Sintetico"
        '
        'MnuStampaC
        '
        Me.MnuStampaC.Text = "Completo"
        '
        'MenuItem4
        '
        Me.MenuItem4.Text = "-"
        '
        'ImgLista
        '
        Me.ImgLista.ImageSize = New System.Drawing.Size(32, 32)
        Me.ImgLista.Images.Clear()
        Me.ImgLista.Images.Add(CType(resources.GetObject("resource"), System.Drawing.Image))
        Me.ImgLista.Images.Add(CType(resources.GetObject("resource1"), System.Drawing.Image))
        Me.ImgLista.Images.Add(CType(resources.GetObject("resource2"), System.Drawing.Image))
        '
        'LblInfo
        '
        Me.LblInfo.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.LblInfo.Location = New System.Drawing.Point(6, 4)
        Me.LblInfo.Name = "LblInfo"
        Me.LblInfo.Size = New System.Drawing.Size(229, 46)
        Me.LblInfo.Text = "...."
        '
        'fRiepilogo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(240, 294)
        Me.ControlBox = False
        Me.Controls.Add(Me.LblInfo)
        Me.Controls.Add(Me.aListMenu)
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Menu = Me.Mnu
        Me.Name = "fRiepilogo"
        Me.Text = "Riepilogo Generale"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MnuMissione As System.Windows.Forms.MenuItem
    Friend WithEvents aListMenu As Renvaren.Controls.AdvancedList.AdvancedList
    Friend WithEvents MnuUscita As System.Windows.Forms.MenuItem
    Friend WithEvents MnuBack As System.Windows.Forms.MenuItem
    Friend WithEvents MnuSincronizzazione As System.Windows.Forms.MenuItem
    Friend WithEvents Mnu As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MnuLogout As System.Windows.Forms.MenuItem
    Friend WithEvents MnuSetup As System.Windows.Forms.MenuItem
    Friend WithEvents ImgLista As System.Windows.Forms.ImageList
    Friend WithEvents LblInfo As System.Windows.Forms.Label
    Friend WithEvents MnuStampa As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents MnuStampaS As System.Windows.Forms.MenuItem
    Friend WithEvents MnuStampaC As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
End Class
