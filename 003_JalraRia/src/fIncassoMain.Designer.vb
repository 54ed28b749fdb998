<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fIncassoMain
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fIncassoMain))
        Me.Mnu = New System.Windows.Forms.MainMenu
        Me.MnuAzioni = New System.Windows.Forms.MenuItem
        Me.MnuLetture = New System.Windows.Forms.MenuItem
        Me.MnuQrCode = New System.Windows.Forms.MenuItem
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.MnuConteggio = New System.Windows.Forms.MenuItem
        Me.MenuItem5 = New System.Windows.Forms.MenuItem
        Me.MenuItem4 = New System.Windows.Forms.MenuItem
        Me.MnuSincronizzazione = New System.Windows.Forms.MenuItem
        Me.MnuRiepilogo = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.MnuLeggiRete = New System.Windows.Forms.MenuItem
        Me.MnuAggiorna = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.MnuStampa = New System.Windows.Forms.MenuItem
        Me.MnuUscita = New System.Windows.Forms.MenuItem
        Me.MnuBack = New System.Windows.Forms.MenuItem
        Me.LblLocaleNome = New System.Windows.Forms.Label
        Me.LblLocaleIndirizzo = New System.Windows.Forms.Label
        Me.ImgApparecchi = New System.Windows.Forms.ImageList
        Me.ImgLista = New System.Windows.Forms.ImageList
        Me.TblLocale = New Renvaren.Controls.CommonControls.ToolbarControl
        Me.btnLocale = New Renvaren.Controls.CommonControls.ToolbarItem
        Me.btnApparecchi = New Renvaren.Controls.CommonControls.ToolbarItem
        Me.btnStampe = New Renvaren.Controls.CommonControls.ToolbarItem
        Me.btnAzioni = New Renvaren.Controls.CommonControls.ToolbarItem
        Me.aListMenuA = New Renvaren.Controls.AdvancedList.AdvancedList
        Me.SuspendLayout()
        '
        'Mnu
        '
        Me.Mnu.MenuItems.Add(Me.MnuAzioni)
        Me.Mnu.MenuItems.Add(Me.MnuBack)
        '
        'MnuAzioni
        '
        Me.MnuAzioni.MenuItems.Add(Me.MnuLetture)
        Me.MnuAzioni.MenuItems.Add(Me.MnuQrCode)
        Me.MnuAzioni.MenuItems.Add(Me.MenuItem1)
        Me.MnuAzioni.MenuItems.Add(Me.MnuConteggio)
        Me.MnuAzioni.MenuItems.Add(Me.MenuItem5)
        Me.MnuAzioni.MenuItems.Add(Me.MenuItem4)
        Me.MnuAzioni.MenuItems.Add(Me.MnuSincronizzazione)
        Me.MnuAzioni.MenuItems.Add(Me.MnuRiepilogo)
        Me.MnuAzioni.MenuItems.Add(Me.MenuItem2)
        Me.MnuAzioni.MenuItems.Add(Me.MnuLeggiRete)
        Me.MnuAzioni.MenuItems.Add(Me.MnuAggiorna)
        Me.MnuAzioni.MenuItems.Add(Me.MenuItem3)
        Me.MnuAzioni.MenuItems.Add(Me.MnuStampa)
        Me.MnuAzioni.MenuItems.Add(Me.MnuUscita)
        Me.MnuAzioni.Text = "Azioni"
        '
        'MnuLetture
        '
        Me.MnuLetture.Text = "Utilizza Lettura AWP"
        '
        'MnuQrCode
        '
        Me.MnuQrCode.Text = "Utilizza QRCode AWP"
        '
        'MenuItem1
        '
        Me.MenuItem1.Text = "-"
        '
        'MnuConteggio
        '
        Me.MnuConteggio.Text = "Conta Soldi"
        '
        'MenuItem5
        '
        Me.MenuItem5.Text = "Stato Configurazione"
        '
        'MenuItem4
        '
        Me.MenuItem4.Text = "-"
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
        'MnuLeggiRete
        '
        Me.MnuLeggiRete.Text = "Interroga AWP via rete"
        '
        'MnuAggiorna
        '
        Me.MnuAggiorna.Text = "Aggiorna Locale"
        '
        'MenuItem3
        '
        Me.MenuItem3.Text = "-"
        '
        'MnuStampa
        '
        Me.MnuStampa.Text = "Stampa"
        '
        'MnuUscita
        '
        Me.MnuUscita.Text = "Uscita"
        '
        'MnuBack
        '
        Me.MnuBack.Text = "Back"
        '
        'LblLocaleNome
        '
        Me.LblLocaleNome.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.LblLocaleNome.Location = New System.Drawing.Point(6, 44)
        Me.LblLocaleNome.Name = "LblLocaleNome"
        Me.LblLocaleNome.Size = New System.Drawing.Size(227, 16)
        Me.LblLocaleNome.Text = "Label1"
        '
        'LblLocaleIndirizzo
        '
        Me.LblLocaleIndirizzo.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.LblLocaleIndirizzo.Location = New System.Drawing.Point(6, 62)
        Me.LblLocaleIndirizzo.Name = "LblLocaleIndirizzo"
        Me.LblLocaleIndirizzo.Size = New System.Drawing.Size(227, 14)
        Me.LblLocaleIndirizzo.Text = "Label1"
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
        'ImgLista
        '
        Me.ImgLista.Images.Clear()
        Me.ImgLista.Images.Add(CType(resources.GetObject("resource8"), System.Drawing.Image))
        Me.ImgLista.Images.Add(CType(resources.GetObject("resource9"), System.Drawing.Image))
        Me.ImgLista.Images.Add(CType(resources.GetObject("resource10"), System.Drawing.Image))
        Me.ImgLista.Images.Add(CType(resources.GetObject("resource11"), System.Drawing.Image))
        Me.ImgLista.Images.Add(CType(resources.GetObject("resource12"), System.Drawing.Image))
        Me.ImgLista.Images.Add(CType(resources.GetObject("resource13"), System.Drawing.Image))
        Me.ImgLista.Images.Add(CType(resources.GetObject("resource14"), System.Drawing.Image))
        Me.ImgLista.Images.Add(CType(resources.GetObject("resource15"), System.Drawing.Image))
        Me.ImgLista.Images.Add(CType(resources.GetObject("resource16"), System.Drawing.Image))
        Me.ImgLista.Images.Add(CType(resources.GetObject("resource17"), System.Drawing.Image))
        Me.ImgLista.Images.Add(CType(resources.GetObject("resource18"), System.Drawing.Image))
        '
        'TblLocale
        '
        Me.TblLocale.ArrowsTransparency = CType(140, Byte)
        Me.TblLocale.BackColor = System.Drawing.Color.Gainsboro
        Me.TblLocale.BackgroundImage = CType(resources.GetObject("TblLocale.BackgroundImage"), System.Drawing.Bitmap)
        Me.TblLocale.Dock = System.Windows.Forms.DockStyle.Top
        Me.TblLocale.EnableArrowsTransparency = False
        Me.TblLocale.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.TblLocale.Items.Add(Me.btnLocale)
        Me.TblLocale.Items.Add(Me.btnApparecchi)
        Me.TblLocale.Items.Add(Me.btnStampe)
        Me.TblLocale.Items.Add(Me.btnAzioni)
        Me.TblLocale.ItemsAlignment = CType(7, Renvaren.Controls.CommonControls.Alignment)
        Me.TblLocale.ItemSpacing = 1
        Me.TblLocale.Location = New System.Drawing.Point(0, 0)
        Me.TblLocale.Name = "TblLocale"
        Me.TblLocale.SelectedIndex = 0
        Me.TblLocale.Size = New System.Drawing.Size(240, 39)
        Me.TblLocale.TabIndex = 2
        '
        'btnLocale
        '
        Me.btnLocale.BackColor = System.Drawing.Color.Transparent
        Me.btnLocale.CustomSize = New System.Drawing.Size(100, 28)
        Me.btnLocale.FocusedForeColor = System.Drawing.Color.Empty
        Me.btnLocale.ForeColor = System.Drawing.Color.White
        Me.btnLocale.ImageDefault = CType(resources.GetObject("btnLocale.ImageDefault"), System.Drawing.Bitmap)
        Me.btnLocale.ImagePressed = CType(resources.GetObject("btnLocale.ImagePressed"), System.Drawing.Bitmap)
        Me.btnLocale.Name = "btnLocale"
        Me.btnLocale.TransparentColor = System.Drawing.Color.Black
        '
        'btnApparecchi
        '
        Me.btnApparecchi.BackColor = System.Drawing.Color.Transparent
        Me.btnApparecchi.CustomSize = New System.Drawing.Size(40, 28)
        Me.btnApparecchi.ForeColor = System.Drawing.Color.White
        Me.btnApparecchi.ImageDefault = CType(resources.GetObject("btnApparecchi.ImageDefault"), System.Drawing.Bitmap)
        Me.btnApparecchi.ImagePressed = CType(resources.GetObject("btnApparecchi.ImagePressed"), System.Drawing.Bitmap)
        Me.btnApparecchi.Name = "btnApparecchi"
        '
        'btnStampe
        '
        Me.btnStampe.BackColor = System.Drawing.Color.Transparent
        Me.btnStampe.CustomSize = New System.Drawing.Size(100, 28)
        Me.btnStampe.ForeColor = System.Drawing.Color.White
        Me.btnStampe.ImageAlignment = CType(7, Renvaren.Controls.CommonControls.Alignment)
        Me.btnStampe.ImageDefault = CType(resources.GetObject("btnStampe.ImageDefault"), System.Drawing.Bitmap)
        Me.btnStampe.ImagePressed = CType(resources.GetObject("btnStampe.ImagePressed"), System.Drawing.Bitmap)
        Me.btnStampe.Name = "btnStampe"
        Me.btnStampe.StretchImage = True
        Me.btnStampe.Visible = False
        '
        'btnAzioni
        '
        Me.btnAzioni.CustomSize = New System.Drawing.Size(0, 0)
        Me.btnAzioni.ImageDefault = CType(resources.GetObject("btnAzioni.ImageDefault"), System.Drawing.Bitmap)
        Me.btnAzioni.ImagePressed = CType(resources.GetObject("btnAzioni.ImagePressed"), System.Drawing.Bitmap)
        Me.btnAzioni.Name = "btnAzioni"
        '
        'aListMenuA
        '
        Me.aListMenuA.BackColor = System.Drawing.Color.White
        Me.aListMenuA.DataRows.Clear()
        Me.aListMenuA.FocusOnClick = True
        Me.aListMenuA.KeyNavigation = True
        Me.aListMenuA.Location = New System.Drawing.Point(0, 81)
        Me.aListMenuA.Name = "aListMenuA"
        Me.aListMenuA.Size = New System.Drawing.Size(238, 186)
        Me.aListMenuA.TabIndex = 56
        Me.aListMenuA.ToolTipType = Renvaren.Controls.AdvancedList.ToolTipType.Simple
        Me.aListMenuA.TouchScrolling = True
        Me.aListMenuA.TouchSensitivity = 5
        '
        'fIncassoMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(240, 294)
        Me.ControlBox = False
        Me.Controls.Add(Me.aListMenuA)
        Me.Controls.Add(Me.TblLocale)
        Me.Controls.Add(Me.LblLocaleIndirizzo)
        Me.Controls.Add(Me.LblLocaleNome)
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Menu = Me.Mnu
        Me.Name = "fIncassoMain"
        Me.Text = "Scheda Locale"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Mnu As System.Windows.Forms.MainMenu
    Friend WithEvents MnuAzioni As System.Windows.Forms.MenuItem
    Friend WithEvents MnuSincronizzazione As System.Windows.Forms.MenuItem
    Friend WithEvents MnuRiepilogo As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MnuUscita As System.Windows.Forms.MenuItem
    Friend WithEvents MnuBack As System.Windows.Forms.MenuItem
    Friend WithEvents LblLocaleNome As System.Windows.Forms.Label
    Friend WithEvents LblLocaleIndirizzo As System.Windows.Forms.Label
    Friend WithEvents ImgApparecchi As System.Windows.Forms.ImageList
    Friend WithEvents ImgLista As System.Windows.Forms.ImageList
    Friend WithEvents TblLocale As Renvaren.Controls.CommonControls.ToolbarControl
    Friend WithEvents btnLocale As Renvaren.Controls.CommonControls.ToolbarItem
    Friend WithEvents btnApparecchi As Renvaren.Controls.CommonControls.ToolbarItem
    Friend WithEvents btnStampe As Renvaren.Controls.CommonControls.ToolbarItem
    Friend WithEvents btnAzioni As Renvaren.Controls.CommonControls.ToolbarItem
    Friend WithEvents aListMenuA As Renvaren.Controls.AdvancedList.AdvancedList
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MnuLetture As System.Windows.Forms.MenuItem
    Friend WithEvents MnuQrCode As System.Windows.Forms.MenuItem
    Friend WithEvents MnuStampa As System.Windows.Forms.MenuItem
    Friend WithEvents MnuAggiorna As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents MnuConteggio As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents MnuLeggiRete As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
End Class
