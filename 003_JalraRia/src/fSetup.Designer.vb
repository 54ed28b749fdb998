<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fSetup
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
    Private SetupMenu As System.Windows.Forms.MainMenu

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SetupMenu = New System.Windows.Forms.MainMenu()
        Me.MnuSalva = New System.Windows.Forms.MenuItem()
        Me.MnuAnnulla = New System.Windows.Forms.MenuItem()
        Me.OptSetup = New Renvaren.UIElements.UIOptionView()
        Me.SezGenerale = New Renvaren.UIElements.OptionSection()
        Me.LblVersione = New Renvaren.UIElements.OptionLabel()
        Me.txtPortaPrn = New Renvaren.UIElements.OptionTextBox()
        Me.txtPortaScan = New Renvaren.UIElements.OptionTextBox()
        Me.txtPortaLetture = New Renvaren.UIElements.OptionTextBox()
        Me.txtPortaContadividi = New Renvaren.UIElements.OptionTextBox()
        Me.optTastiera = New Renvaren.UIElements.OptionSwitchButton()
        Me.optDebug = New Renvaren.UIElements.OptionSwitchButton()
        Me.optUsaSortGiro = New Renvaren.UIElements.OptionSwitchButton()
        Me.CmbStampante = New Renvaren.UIElements.OptionPage()
        Me.SezStampante = New Renvaren.UIElements.OptionSection()
        Me.St_MPP = New Renvaren.UIElements.OptionRadioBox()
        Me.St_AP = New Renvaren.UIElements.OptionRadioBox()
        Me.St_Custom = New Renvaren.UIElements.OptionRadioBox()
        Me.St_Zebra = New Renvaren.UIElements.OptionRadioBox()
        Me.St_Interna = New Renvaren.UIElements.OptionRadioBox()
        Me.CmbLettore = New Renvaren.UIElements.OptionPage()
        Me.SubSezLettore = New Renvaren.UIElements.OptionSection()
        Me.OptLettoreInterno = New Renvaren.UIElements.OptionRadioBox()
        Me.OptLettoreEsterno = New Renvaren.UIElements.OptionRadioBox()
        Me.txtMinLista = New Renvaren.UIElements.OptionTextBox()
        Me.SezContatori = New Renvaren.UIElements.OptionSection()
        Me.LblSeriale = New Renvaren.UIElements.OptionLabel()
        Me.LblLastSincro = New Renvaren.UIElements.OptionLabel()
        Me.LblProgressivo = New Renvaren.UIElements.OptionLabel()
        Me.LblScontrino = New Renvaren.UIElements.OptionLabel()
        Me.SezDati = New Renvaren.UIElements.OptionSection()
        Me.LblDati_Locali = New Renvaren.UIElements.OptionLabel()
        Me.LblDati_Incassi = New Renvaren.UIElements.OptionLabel()
        Me.LblDati_Guasti = New Renvaren.UIElements.OptionLabel()
        Me.LblDati_Spostamenti = New Renvaren.UIElements.OptionLabel()
        Me.LblDati_Attivita = New Renvaren.UIElements.OptionLabel()
        Me.LblDati_ToDo = New Renvaren.UIElements.OptionLabel()
        Me.LblDati_Versamenti = New Renvaren.UIElements.OptionLabel()
        Me.LblDati_FondoCassa = New Renvaren.UIElements.OptionLabel()
        Me.LblDati_Spese = New Renvaren.UIElements.OptionLabel()
        Me.LblDati_Ricambi = New Renvaren.UIElements.OptionLabel()
        Me.LblDati_Messaggi = New Renvaren.UIElements.OptionLabel()
        Me.SetupBase = New Renvaren.UIElements.Controls.UIElementPanelControl()
        Me.SetupBase.SuspendElementLayout()
        Me.SuspendLayout()
        '
        'SetupMenu
        '
        Me.SetupMenu.MenuItems.Add(Me.MnuSalva)
        Me.SetupMenu.MenuItems.Add(Me.MnuAnnulla)
        '
        'MnuSalva
        '
        Me.MnuSalva.Text = "Salva"
        '
        'MnuAnnulla
        '
        Me.MnuAnnulla.Text = "Annulla"
        '
        'OptSetup
        '
        Me.OptSetup.DefaultRowType = Renvaren.UIElements.OptionLabelType.Button
        Me.OptSetup.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.OptSetup.HeaderFont = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.OptSetup.LabelFont = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.OptSetup.LabelForeColor = System.Drawing.Color.OrangeRed
        Me.OptSetup.Layout = New Renvaren.UIElements.ElementLayout(Renvaren.UIElements.HAlignment.Left, Renvaren.UIElements.VAlignment.Top, 2, 0, 0, 0, 236, 268)
        Me.OptSetup.Name = "OptSetup"
        Me.OptSetup.Padding = New Renvaren.UIElements.Thickness(3)
        Me.OptSetup.RowColor = System.Drawing.Color.PeachPuff
        Me.OptSetup.Sections.Add(Me.SezGenerale)
        Me.OptSetup.Sections.Add(Me.SezContatori)
        Me.OptSetup.Sections.Add(Me.SezDati)
        '
        'SezGenerale
        '
        Me.SezGenerale.Items.Add(Me.LblVersione)
        Me.SezGenerale.Items.Add(Me.txtPortaPrn)
        Me.SezGenerale.Items.Add(Me.txtPortaScan)
        Me.SezGenerale.Items.Add(Me.txtPortaLetture)
        Me.SezGenerale.Items.Add(Me.txtPortaContadividi)
        Me.SezGenerale.Items.Add(Me.optTastiera)
        Me.SezGenerale.Items.Add(Me.optDebug)
        Me.SezGenerale.Items.Add(Me.optUsaSortGiro)
        Me.SezGenerale.Items.Add(Me.CmbStampante)
        Me.SezGenerale.Items.Add(Me.CmbLettore)
        Me.SezGenerale.Items.Add(Me.txtMinLista)
        Me.SezGenerale.Name = "SezGenerale"
        Me.SezGenerale.Text = "Generale"
        '
        'LblVersione
        '
        Me.LblVersione.Label = "Versione JalraRia"
        Me.LblVersione.Name = "LblVersione"
        Me.LblVersione.OptionLabelType = Renvaren.UIElements.OptionLabelType.Button
        Me.LblVersione.Text = "0.00a"
        '
        'txtPortaPrn
        '
        Me.txtPortaPrn.DefaultText = "aa"
        Me.txtPortaPrn.Label = "Porta seriale Stampante"
        Me.txtPortaPrn.Name = "txtPortaPrn"
        Me.txtPortaPrn.OptionLabelType = Renvaren.UIElements.OptionLabelType.Button
        Me.txtPortaPrn.Text = "2"
        '
        'txtPortaScan
        '
        Me.txtPortaScan.Label = "Porta seriale QrCode"
        Me.txtPortaScan.Name = "txtPortaScan"
        Me.txtPortaScan.OptionLabelType = Renvaren.UIElements.OptionLabelType.Button
        Me.txtPortaScan.Text = "3"
        '
        'txtPortaLetture
        '
        Me.txtPortaLetture.Label = "Porta seriale Letture"
        Me.txtPortaLetture.Name = "txtPortaLetture"
        Me.txtPortaLetture.Text = "0"
        '
        'txtPortaContadividi
        '
        Me.txtPortaContadividi.Label = "Porta seriale Creom"
        Me.txtPortaContadividi.Name = "txtPortaContadividi"
        Me.txtPortaContadividi.Text = "0"
        '
        'optTastiera
        '
        Me.optTastiera.Label = "Tastiera numerica"
        Me.optTastiera.Name = "optTastiera"
        '
        'optDebug
        '
        Me.optDebug.Label = "Debug Mode"
        Me.optDebug.Name = "optDebug"
        Me.optDebug.OptionLabelType = Renvaren.UIElements.OptionLabelType.Picker
        Me.optDebug.Text = "Debug Mode"
        '
        'optUsaSortGiro
        '
        Me.optUsaSortGiro.Label = "Ordina locali per giro"
        Me.optUsaSortGiro.Name = "optUsaSortGiro"
        '
        'CmbStampante
        '
        Me.CmbStampante.Label = "Stampante"
        Me.CmbStampante.Name = "CmbStampante"
        Me.CmbStampante.OptionLabelType = Renvaren.UIElements.OptionLabelType.Button
        Me.CmbStampante.Sections.Add(Me.SezStampante)
        Me.CmbStampante.Text = "(Nessuna)"
        '
        'SezStampante
        '
        Me.SezStampante.Items.Add(Me.St_MPP)
        Me.SezStampante.Items.Add(Me.St_AP)
        Me.SezStampante.Items.Add(Me.St_Custom)
        Me.SezStampante.Items.Add(Me.St_Zebra)
        Me.SezStampante.Items.Add(Me.St_Interna)
        Me.SezStampante.Name = "SezStampante"
        Me.SezStampante.Text = "Seleziona stampante"
        '
        'St_MPP
        '
        Me.St_MPP.AutoBackOnPrevPage = True
        Me.St_MPP.Label = "Stampante BluScan"
        Me.St_MPP.ModifyParentsText = True
        Me.St_MPP.Name = "St_MPP"
        Me.St_MPP.OptionLabelType = Renvaren.UIElements.OptionLabelType.Radio
        Me.St_MPP.Text = "MPP"
        '
        'St_AP
        '
        Me.St_AP.AutoBackOnPrevPage = True
        Me.St_AP.Label = "Stampante AP1300 BT"
        Me.St_AP.ModifyParentsText = True
        Me.St_AP.Name = "St_AP"
        Me.St_AP.OptionLabelType = Renvaren.UIElements.OptionLabelType.Radio
        Me.St_AP.Text = "AP 1300"
        '
        'St_Custom
        '
        Me.St_Custom.AutoBackOnPrevPage = True
        Me.St_Custom.Label = "Stampante Custom BT"
        Me.St_Custom.ModifyParentsText = True
        Me.St_Custom.Name = "St_Custom"
        Me.St_Custom.OptionLabelType = Renvaren.UIElements.OptionLabelType.Radio
        Me.St_Custom.Text = "Custom"
        '
        'St_Zebra
        '
        Me.St_Zebra.AutoBackOnPrevPage = True
        Me.St_Zebra.Label = "Stampante Zebra BT (72 col)"
        Me.St_Zebra.ModifyParentsText = True
        Me.St_Zebra.Name = "St_Zebra"
        Me.St_Zebra.OptionLabelType = Renvaren.UIElements.OptionLabelType.Radio
        Me.St_Zebra.Text = "Zebra"
        '
        'St_Interna
        '
        Me.St_Interna.AutoBackOnPrevPage = True
        Me.St_Interna.Label = "Stampante integrate"
        Me.St_Interna.ModifyParentsText = True
        Me.St_Interna.Name = "St_Interna"
        Me.St_Interna.OptionLabelType = Renvaren.UIElements.OptionLabelType.Radio
        Me.St_Interna.Text = "Interna"
        '
        'CmbLettore
        '
        Me.CmbLettore.Label = "Lettore QrCode"
        Me.CmbLettore.Name = "CmbLettore"
        Me.CmbLettore.Sections.Add(Me.SubSezLettore)
        Me.CmbLettore.Text = "(Nessuno)"
        '
        'SubSezLettore
        '
        Me.SubSezLettore.Items.Add(Me.OptLettoreInterno)
        Me.SubSezLettore.Items.Add(Me.OptLettoreEsterno)
        Me.SubSezLettore.Name = "SubSezLettore"
        Me.SubSezLettore.Text = "Seleziona Lettore"
        '
        'OptLettoreInterno
        '
        Me.OptLettoreInterno.AutoBackOnPrevPage = True
        Me.OptLettoreInterno.Label = "Lettore interno"
        Me.OptLettoreInterno.ModifyParentsText = True
        Me.OptLettoreInterno.Name = "OptLettoreInterno"
        Me.OptLettoreInterno.Text = "Integrato"
        '
        'OptLettoreEsterno
        '
        Me.OptLettoreEsterno.AutoBackOnPrevPage = True
        Me.OptLettoreEsterno.Label = "Lettore BT"
        Me.OptLettoreEsterno.ModifyParentsText = True
        Me.OptLettoreEsterno.Name = "OptLettoreEsterno"
        Me.OptLettoreEsterno.Text = "Esterno"
        '
        'txtMinLista
        '
        Me.txtMinLista.Label = "Numero minimo lista"
        Me.txtMinLista.Name = "txtMinLista"
        Me.txtMinLista.Text = "0"
        '
        'SezContatori
        '
        Me.SezContatori.Items.Add(Me.LblSeriale)
        Me.SezContatori.Items.Add(Me.LblLastSincro)
        Me.SezContatori.Items.Add(Me.LblProgressivo)
        Me.SezContatori.Items.Add(Me.LblScontrino)
        Me.SezContatori.Name = "SezContatori"
        Me.SezContatori.Text = "Informazioni dispositivo"
        '
        'LblSeriale
        '
        Me.LblSeriale.Label = "Seriale"
        Me.LblSeriale.Name = "LblSeriale"
        Me.LblSeriale.Text = "-"
        '
        'LblLastSincro
        '
        Me.LblLastSincro.Label = "Ultima sincronizzazione"
        Me.LblLastSincro.Name = "LblLastSincro"
        Me.LblLastSincro.Text = "--"
        '
        'LblProgressivo
        '
        Me.LblProgressivo.Label = "Progressivo palmare"
        Me.LblProgressivo.Name = "LblProgressivo"
        Me.LblProgressivo.Text = "0"
        '
        'LblScontrino
        '
        Me.LblScontrino.Label = "Progressivo stampa"
        Me.LblScontrino.Name = "LblScontrino"
        Me.LblScontrino.Text = "0"
        '
        'SezDati
        '
        Me.SezDati.Items.Add(Me.LblDati_Locali)
        Me.SezDati.Items.Add(Me.LblDati_Incassi)
        Me.SezDati.Items.Add(Me.LblDati_Guasti)
        Me.SezDati.Items.Add(Me.LblDati_Spostamenti)
        Me.SezDati.Items.Add(Me.LblDati_Attivita)
        Me.SezDati.Items.Add(Me.LblDati_ToDo)
        Me.SezDati.Items.Add(Me.LblDati_Versamenti)
        Me.SezDati.Items.Add(Me.LblDati_FondoCassa)
        Me.SezDati.Items.Add(Me.LblDati_Spese)
        Me.SezDati.Items.Add(Me.LblDati_Ricambi)
        Me.SezDati.Items.Add(Me.LblDati_Messaggi)
        Me.SezDati.Name = "SezDati"
        Me.SezDati.Text = "Dati Sistema"
        '
        'LblDati_Locali
        '
        Me.LblDati_Locali.Label = "Locali Caricati"
        Me.LblDati_Locali.Name = "LblDati_Locali"
        Me.LblDati_Locali.Text = "0"
        '
        'LblDati_Incassi
        '
        Me.LblDati_Incassi.Label = "Locali incassati"
        Me.LblDati_Incassi.Name = "LblDati_Incassi"
        Me.LblDati_Incassi.Text = "0"
        '
        'LblDati_Guasti
        '
        Me.LblDati_Guasti.Label = "Guasti"
        Me.LblDati_Guasti.Name = "LblDati_Guasti"
        Me.LblDati_Guasti.Text = "0"
        '
        'LblDati_Spostamenti
        '
        Me.LblDati_Spostamenti.Label = "Spostamenti"
        Me.LblDati_Spostamenti.Name = "LblDati_Spostamenti"
        Me.LblDati_Spostamenti.Text = "0"
        '
        'LblDati_Attivita
        '
        Me.LblDati_Attivita.Label = "Attività"
        Me.LblDati_Attivita.Name = "LblDati_Attivita"
        Me.LblDati_Attivita.Text = "0"
        '
        'LblDati_ToDo
        '
        Me.LblDati_ToDo.Label = "To Do"
        Me.LblDati_ToDo.Name = "LblDati_ToDo"
        Me.LblDati_ToDo.Text = "0"
        '
        'LblDati_Versamenti
        '
        Me.LblDati_Versamenti.Label = "Versamenti"
        Me.LblDati_Versamenti.Name = "LblDati_Versamenti"
        Me.LblDati_Versamenti.Text = "0"
        '
        'LblDati_FondoCassa
        '
        Me.LblDati_FondoCassa.Label = "Fondi Cassa"
        Me.LblDati_FondoCassa.Name = "LblDati_FondoCassa"
        Me.LblDati_FondoCassa.Text = "0"
        '
        'LblDati_Spese
        '
        Me.LblDati_Spese.Label = "Spese"
        Me.LblDati_Spese.Name = "LblDati_Spese"
        Me.LblDati_Spese.Text = "0"
        '
        'LblDati_Ricambi
        '
        Me.LblDati_Ricambi.Label = "Movimenti Ricambi"
        Me.LblDati_Ricambi.Name = "LblDati_Ricambi"
        Me.LblDati_Ricambi.Text = "0"
        '
        'LblDati_Messaggi
        '
        Me.LblDati_Messaggi.Label = "Messaggi"
        Me.LblDati_Messaggi.Name = "LblDati_Messaggi"
        Me.LblDati_Messaggi.Text = "0"
        '
        'SetupBase
        '
        Me.SetupBase.Children.Add(Me.OptSetup)
        Me.SetupBase.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SetupBase.Name = "SetupBase"
        Me.SetupBase.Size = New System.Drawing.Size(240, 268)
        '
        'fSetup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(240, 268)
        Me.ControlBox = False
        Me.Controls.Add(Me.SetupBase)
        Me.Menu = Me.SetupMenu
        Me.Name = "fSetup"
        Me.Text = "Configurazione JalraRia"
        Me.SetupBase.ResumeElementLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents OptSetup As Renvaren.UIElements.UIOptionView
    Friend WithEvents SezGenerale As Renvaren.UIElements.OptionSection
    Friend WithEvents LblVersione As Renvaren.UIElements.OptionLabel
    Friend WithEvents SetupBase As Renvaren.UIElements.Controls.UIElementPanelControl
    Friend WithEvents CmbStampante As Renvaren.UIElements.OptionPage
    Friend WithEvents txtPortaPrn As Renvaren.UIElements.OptionTextBox
    Friend WithEvents txtPortaScan As Renvaren.UIElements.OptionTextBox
    Friend WithEvents SezStampante As Renvaren.UIElements.OptionSection
    Friend WithEvents St_MPP As Renvaren.UIElements.OptionRadioBox
    Friend WithEvents St_AP As Renvaren.UIElements.OptionRadioBox
    Friend WithEvents St_Custom As Renvaren.UIElements.OptionRadioBox
    Friend WithEvents SezContatori As Renvaren.UIElements.OptionSection
    Friend WithEvents LblProgressivo As Renvaren.UIElements.OptionLabel
    Friend WithEvents LblScontrino As Renvaren.UIElements.OptionLabel
    Friend WithEvents St_Zebra As Renvaren.UIElements.OptionRadioBox
    Friend WithEvents St_Interna As Renvaren.UIElements.OptionRadioBox
    Friend WithEvents LblSeriale As Renvaren.UIElements.OptionLabel
    Friend WithEvents LblLastSincro As Renvaren.UIElements.OptionLabel
    Friend WithEvents MnuSalva As System.Windows.Forms.MenuItem
    Friend WithEvents MnuAnnulla As System.Windows.Forms.MenuItem
    Friend WithEvents optTastiera As Renvaren.UIElements.OptionSwitchButton
    Friend WithEvents SezDati As Renvaren.UIElements.OptionSection
    Friend WithEvents CmbLettore As Renvaren.UIElements.OptionPage
    Friend WithEvents SubSezLettore As Renvaren.UIElements.OptionSection
    Friend WithEvents OptLettoreInterno As Renvaren.UIElements.OptionRadioBox
    Friend WithEvents OptLettoreEsterno As Renvaren.UIElements.OptionRadioBox
    Friend WithEvents LblDati_Locali As Renvaren.UIElements.OptionLabel
    Friend WithEvents LblDati_Incassi As Renvaren.UIElements.OptionLabel
    Friend WithEvents LblDati_Guasti As Renvaren.UIElements.OptionLabel
    Friend WithEvents LblDati_Spostamenti As Renvaren.UIElements.OptionLabel
    Friend WithEvents LblDati_Attivita As Renvaren.UIElements.OptionLabel
    Friend WithEvents LblDati_ToDo As Renvaren.UIElements.OptionLabel
    Friend WithEvents LblDati_Versamenti As Renvaren.UIElements.OptionLabel
    Friend WithEvents LblDati_FondoCassa As Renvaren.UIElements.OptionLabel
    Friend WithEvents LblDati_Spese As Renvaren.UIElements.OptionLabel
    Friend WithEvents LblDati_Messaggi As Renvaren.UIElements.OptionLabel
    Friend WithEvents LblDati_Ricambi As Renvaren.UIElements.OptionLabel
    Friend WithEvents optDebug As Renvaren.UIElements.OptionSwitchButton
    Friend WithEvents txtPortaLetture As Renvaren.UIElements.OptionTextBox
    Friend WithEvents txtPortaContadividi As Renvaren.UIElements.OptionTextBox
    Friend WithEvents optUsaSortGiro As Renvaren.UIElements.OptionSwitchButton
    Friend WithEvents txtMinLista As Renvaren.UIElements.OptionTextBox
End Class
