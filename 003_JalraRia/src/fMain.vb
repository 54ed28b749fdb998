' Main form of the application. On load it checks for a license and stores its serial and customer
' code, sets a fallback serial if none exists, and shows the start dialog. It requires the
' parameter file before continuing and exits if that file still cannot be loaded. It then logs in
' the user and builds a menu list whose rows show pending job counts. A cell click or the Enter
' key passes the row position to ProcessMenu, which opens the matching form, and the Activated
' event rebuilds the menu so the counts are current when a child form closes.
Imports Renvaren.Controls.AdvancedList
Imports System.Runtime.InteropServices
Public Class fMain
    Private MyMainMenu As New MainMenuUtility
    ''' <summary>
    ''' Becomes True only at the end of a successful startup; until then Activated does not rebuild
    ''' the menu, because MyMainMenu has not yet been given its list, images and theme.
    ''' </summary>
    Private isDisplayed As Boolean
    Private Sub fMain_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' Activated also fires when a modal child form closes, so this refreshes the job counts
        ' after each operation.
        If isDisplayed Then LoadMainMenu()
    End Sub
    Private Sub fMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim MyLicense As md_clsLicenza
        Dim codiceLicenza As String
        ' Showing the form and pumping messages lets the main window paint before the license and
        ' start dialogs open modally over it.
        Me.Show()
        Application.DoEvents()
        CheckSpace()
        '
        IsRegistered = True

        Dim esito As Boolean = ControllaLicenza()
        ' The license request dialog opens only when there is no license and also no customer
        ' code; a missing license with a known customer code goes to the Else branch, skips
        ' parsing and still runs ControllaStatoLicenza.
        If Not esito And MyLocalSettings.CodiceCliente = "" Then
            Dim fl As fLicenza
            fl = New fLicenza
            MyLocalSettings.Logger.WriteLog("Licenza non valida, attivata richiesta")
            fl.ShowDialog()
        Else
            If esito Then
                MyLicense = New md_clsLicenza
                MyLicense.init()
                If MyLicense.parseXmlLicense = True Then
                    codiceLicenza = MyLicense.licenseCode
                    ' The work file is renamed from the old serial to the license code before
                    ' Seriale is overwritten, because the rename needs the old name.
                    If MyLocalSettings.Seriale <> codiceLicenza Then
                        GenFileManager.RenameFileWork(MyLocalSettings.Seriale, codiceLicenza)
                    End If
                    ' The license PNR replaces the customer code only when the stored code is
                    ' shorter than 5 characters, including when it is empty.
                    If MyLocalSettings.CodiceCliente.Length < 5 Then
                        MyLocalSettings.CodiceCliente = MyLicense.PNR
                    End If

                    MyLocalSettings.Seriale = codiceLicenza
                    MyLocalSettings.saveFileIni()
                End If
            End If
            ControllaStatoLicenza(False)
        End If
        ' RefreshWorkName runs after this fallback, so the work name is always built from a
        ' non-empty serial.
        If MyLocalSettings.Seriale = "" Then
            MyLocalSettings.Seriale = "00AA00"
            MyLocalSettings.Logger.WriteLog("Seriale non valido, applicato seriale base")
        End If
        GenFileManager.RefreshWorkName()
        fStart.ShowDialog()

        ' The gateway dialog gets one chance to load the parameter file; the next check exits the
        ' application if the file is still missing.
        If Not MyParameters.paramFileLoaded Then
            MyLocalSettings.Logger.WriteLog("ERRORE File Parameters mancante")
            Dim fgMan As New fGatewayMan
            fgMan.ShowDialog()
        End If
        If Not MyParameters.paramFileLoaded Then DoExit() : Exit Sub
        '************ Fine controlli iniziali , avvio sistema ***************
        Try
            DoLogin(Me)
            Me.Refresh()
            LblUser.ForeColor = Tema.LabelColor
            ' The menu utility needs the list, image list and theme assigned before Init is
            ' called.
            MyMainMenu.curLista = aListMenu
            MyMainMenu.curImageList = ImgLista
            MyMainMenu.CurTema = Tema.MainMenuItem
            LblUser.Text = MyLocalSettings.CurEsattoreNome
            If Not IsRegistered Then
                LblUser.ForeColor = Color.White
                LblUser.BackColor = Color.Red
                LblUser.Text = "NON REGISTRATO"
            End If
            ' This check runs after the registration check, so an expired license replaces the NON
            ' REGISTRATO text.
            If isExpired Then
                LblUser.ForeColor = Color.White
                LblUser.BackColor = Color.Red
                LblUser.Text = "LICENZA SCADUTA"
                LblUser.TextAlign = ContentAlignment.TopCenter
            End If
            lblData.Text = Format(Now.Date, "dd MMM yy")
            MyMainMenu.Init()
            isDisplayed = True
            LoadMainMenu()


        Catch ex As Exception
            ' When startup fails before isDisplayed is set, the form stays open, but Activated
            ' will not rebuild the menu.
            MyLocalSettings.Logger.WriteLog("ERRORE Inizializzazione finestra principale " & Err.Description)
        End Try

    End Sub

    ''' <summary>
    ''' Only reports whether a license exists; parsing and applying its contents is done separately
    ''' in fMain_Load.
    ''' </summary>
    Private Function ControllaLicenza() As Boolean
        Dim licObj As md_clsLicenza
        licObj = New md_clsLicenza
        Return licObj.licenseExists
    End Function

    ''' <summary>
    ''' The order of the AddItem calls defines the row positions that ProcessMenu switches on. The
    ''' third argument is not used for dispatch, so reordering these calls changes which form each
    ''' row opens.
    ''' </summary>
    Private Sub LoadMainMenu()
        Try
            aListMenu.DataRows.Clear()
            aListMenu.BeginUpdate()
            MyMainMenu.AddItem("Incassi", "Incassi, Refill, Acconti", "0", CInt(MyJobLocali.CountIncasso), True)
            MyMainMenu.AddItem("Guasti", "Guasti e interventi", "1", CInt(MyJobGuasti.Count), True)
            MyMainMenu.AddItem("Spostamenti", "Movimentazione apparecchi", "2", CInt(MyJobMove.Count), True)
            MyMainMenu.AddItem("Attivita", "Registrazione attivita generica", "3", CInt(MyJobAttivita.Count), True)
            MyMainMenu.AddItem("To Do *", "Esecuzione cose da fare", "4", CInt(MyJobTodo.Count), True)
            MyMainMenu.AddItem("QrCode", "Lettura QrCode AWP", "5", CInt(MyJobQrCode.Count), True)
            ' Deposits, cash fund and expense notes share one movement store and are counted by
            ' type letter, the same letters ProcessMenu passes to fMovimenti.
            MyMainMenu.AddItem("Versamenti", "Versamenti in banca", "6", MyJobMovimenti.CountTipo("V"), True)
            MyMainMenu.AddItem("Fondo cassa", "Fondo cassa e prelievi", "7", MyJobMovimenti.CountTipo("P"), True)
            MyMainMenu.AddItem("Nota Spese", "Nota spese giornaliera", "8", MyJobMovimenti.CountTipo("S"), True)
            MyMainMenu.AddItem("Ricambi", "Movimentazione ricambi con barcode", "9", CInt(MyJobRicambiMove.Count), True)
            MyMainMenu.AddItem("Messaggi", "Messaggi da e verso la sede", "10", CInt(MyMessage.Count), True)
            MyMainMenu.AddItem("Letture", "Letture via cavo", "12", CInt(MyJobLetture.Count), True)
            MyMainMenu.AddItem("Sincronizzazione", "Trasmissione e ricezione dati", "11", 0, True)
            lblData.Text = Format(Now.Date, "dd MMM yy")
            aListMenu.EndUpdate()
            ' Selecting the first row means SelectedRow is set when the Enter key is pressed.
            aListMenu.DataRows(0).Selected = True
        Catch ex As Exception
            MyLocalSettings.Logger.WriteLog("ERRORE Caricamento Main Menu " & Err.Description)
        End Try
    End Sub

    Public Sub New()
        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        ' Aggiungere il codice di inizializzazione dopo la chiamata a InitializeComponent()
    End Sub


    ''' <summary>
    ''' The list fills the client area with a 2 pixel margin, and the labels scale with ZoomFactor;
    ''' for example, with a zoom of 2 LblUser is 346 wide and lblData starts at x = LblUser.Left +
    ''' 346. Any layout exception is ignored.
    ''' </summary>
    Private Sub fMain_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try
            aListMenu.Height = Me.ClientSize.Height - aListMenu.Location.Y - 2
            aListMenu.Width = Me.ClientSize.Width - aListMenu.Location.X - 2
            LblUser.Width = 173 * ZoomFactor
            lblData.Width = 82 * ZoomFactor
            lblData.Left = LblUser.Left + LblUser.Width
            LblUser.Height = 19 * ZoomFactor
            lblData.Height = 19 * ZoomFactor

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Without a parameter file, a click opens the gateway dialog again instead of a function.
    ''' </summary>
    Private Sub aListMenu_CellClick(ByVal sender As Object, ByVal e As Renvaren.Controls.AdvancedList.CellEventArgs) Handles aListMenu.CellClick
        If MyParameters.paramFileLoaded Then
            ProcessMenu(e.RowIndex)
        Else
            Dim fgMan As New fGatewayMan
            fgMan.ShowDialog()
        End If
    End Sub

    Private Sub MnuUscita_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuUscita.Click
        DoExit()
    End Sub

    ''' <summary>
    ''' Index is the row position in aListMenu. Incassi, guasti, spostamenti, attivita, to do and
    ''' messaggi require MAIN_GetAutorizzazione to return more than 0 for their letter. The other
    ''' rows open without a check.
    ''' </summary>
    Private Sub ProcessMenu(ByVal Index As Integer)
        Cursor.Current = Cursors.WaitCursor
        lblData.Text = Format(Now.Date, "dd MMM yy")
        Select Case Index
            Case 0     ' incassi
                If MAIN_GetAutorizzazione("I") > 0 Then
                    Dim fl As New fListaLocali
                    fl.AttivaForm("I")
                Else
                    MsgBox("Funzione non attivata per questo utente. " & vbCrLf, MsgBoxStyle.Critical)
                End If
            Case 1     ' guasto
                If MAIN_GetAutorizzazione("G") > 0 Then
                    Dim fl As New fListaLocali
                    fl.AttivaForm("G")
                Else
                    MsgBox("Funzione non attivata per questo utente. " & vbCrLf, MsgBoxStyle.Critical)
                End If
            Case 2    ' move
                If MAIN_GetAutorizzazione("S") > 0 Then
                    Dim fl As New fListaLocali
                    fl.AttivaForm("S")
                Else
                    MsgBox("Funzione non attivata per questo utente. " & vbCrLf, MsgBoxStyle.Critical)
                End If
            Case 3     ' attivita
                If MAIN_GetAutorizzazione("A") > 0 Then
                    Dim fl As New fListaLocali
                    fl.AttivaForm("A")
                Else
                    MsgBox("Funzione non attivata per questo utente. " & vbCrLf, MsgBoxStyle.Critical)
                End If
            Case 4     ' todo
                If MAIN_GetAutorizzazione("C") > 0 Then
                    Dim fl As New fListaLocali
                    fl.AttivaForm("T")
                Else
                    MsgBox("Funzione non attivata per questo utente. " & vbCrLf, MsgBoxStyle.Critical)
                End If
            Case 5     ' QrCode
                Dim fq As New fQrCodeLetture
                fq.AttivaForm("Q")

            Case 6     ' versamenti
                Dim fm As New fMovimenti
                fm.AttivaForm("V")

            Case 7     ' fondo cassa
                Dim fm As New fMovimenti
                fm.AttivaForm("P")

            Case 8    ' nota spese
                Dim fm As New fMovimenti
                fm.AttivaForm("S")

            Case 9    ' movimento ricambi
                Dim fr As New fMovimentiRicambi
                fr.AttivaForm()

            Case 10     ' messaggi
                If MAIN_GetAutorizzazione("M") > 0 Then
                    Dim fl As New fMessaggi
                    fl.AttivaForm()
                Else
                    MsgBox("Funzione non attivata per questo utente. " & vbCrLf, MsgBoxStyle.Critical)
                End If
            Case 11     ' letture
                Dim fq As New fQrCodeLetture
                fq.AttivaForm("L")
            Case 12     ' sincronizzazione
                ' The wait cursor is cleared before synchronization starts, not after it returns.
                Cursor.Current = Cursors.Default
                DoSincronizzazione()
            Case Else
                ' Reached by any row index above 12.
                MsgBox(CStr(Index) & " non programmata")
        End Select
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub MnuSetup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuSetup.Click
        DoSetup()
    End Sub

    Private Sub aListMenu_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles aListMenu.KeyPress
        If e.KeyChar = Chr(Keys.Enter) Then
            ProcessMenu(aListMenu.SelectedRow.Index)
        End If
    End Sub

    Private Sub MnuSincronizzazione_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuSincronizzazione.Click
        DoSincronizzazione()
    End Sub

    Private Sub MnuLogout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuLogout.Click
        ' Logout runs the same login procedure as startup, on this form.
        DoLogin(Me)
    End Sub

    Private Sub MnuRiepilogo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuRiepilogo.Click
        DoRiepilogo()
    End Sub

    Private Sub MenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem3.Click
        DoFoglioMissione()
    End Sub

    Private Sub MnuSacchi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuSacchi.Click
        DoListaSacchi()
    End Sub

End Class
