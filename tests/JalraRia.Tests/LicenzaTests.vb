Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Threading
Imports Xunit

''' <summary>
''' The licence screens and checks of the program against the licence server stand-in, started here on a free
''' port, which refuses every licence; and the Liveupdate button. The licence files written here are removed
''' afterwards, and none of them passes the check.
''' </summary>
Public Class LicenzaTests
    Implements IDisposable

    ''' <summary>
    ''' The licence file the program reads and writes. The constructor creates its folder, and
    ''' Dispose deletes the file so no licence carries over into the next test.
    ''' </summary>
    Private Const FileLicenza As String = "\Windows\mdDesktop.mda"
    ''' <summary>
    ''' The listener returned by the update server's Start. It is kept so that Dispose can stop it.
    ''' </summary>
    Private ReadOnly Server As Sockets.TcpListener
    ''' <summary>
    ''' This field captures the process-wide default proxy before the constructor replaces it, so
    ''' that Dispose can put it back.
    ''' </summary>
    Private ReadOnly ProxyPrima As IWebProxy = WebRequest.DefaultWebProxy

    Public Sub New()
        Azzera()
        ' CreateDirectory does nothing when the folder already exists, so repeated runs do not
        ' fail here.
        Directory.CreateDirectory("\Windows")
        ' Port 0 lets the operating system pick a free port, and the listener's LocalEndpoint then
        ' holds the address that was actually bound.
        Server = LiveUpdateServer.Program.Start(Path.GetTempPath(), 0)
        ' This routes the program's requests that use the default proxy to the local server, so
        ' its licence and update calls are answered there.
        WebRequest.DefaultWebProxy = New WebProxy("http://" & Server.LocalEndpoint.ToString())
        ' The program's culture-dependent formatting follows it-IT for the rest of the test.
        Thread.CurrentThread.CurrentCulture = New CultureInfo("it-IT")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Undoes the constructor's process-wide proxy change before the listener goes away.
        WebRequest.DefaultWebProxy = ProxyPrima
        Server.Stop()
        ' File.Delete does not throw for a missing file, so Dispose also works after tests that
        ' never wrote a licence or whose licence the program removed.
        File.Delete(FileLicenza)
        ' key.dat exists only after tests that call cryptStringToFile.
        File.Delete(Percorso("key.dat"))
    End Sub

    ''' <summary>
    ''' A normal licence of customer ABCDEF, written by the program's own md_clsLicenza; dates are days from today.
    ''' </summary>
    Private Sub ScriviLicenza(ByVal Timing As Integer, ByVal Da As Integer, ByVal Scade As Integer, ByVal Stato As Integer)
        Dim licenza As New md_clsLicenza
        With licenza
            ' init is called before any field is set, so the values below are not overwritten.
            .init()
            .[type] = md_clsLicenza.TYPE_LICENSE_NORMAL : .licenseCode = "LIC1" : .PNR = "ABCDEF" : .company = "" : .product = "MoneyPalm" : .timing = Timing
            ' Offsets count days from today. For example, Da = -400 and Scade = -16 give a licence
            ' that began 400 days ago and ended 16 days ago.
            .fromDate = Date.Today.AddDays(Da).ToString("yyyy-MM-dd") : .toDate = Date.Today.AddDays(Scade).ToString("yyyy-MM-dd") : .status = Stato
        End With
        ' The licence XML overwrites any earlier licence file.
        File.WriteAllText(FileLicenza, licenza.getXmlLicense())
    End Sub

    <Fact>
    Public Sub ActivationWithACustomerCodeIsRefused()
        ' Setting the flag to True first lets the assertion below prove that the refusal cleared
        ' it.
        IsRegistered = True
        Dim licenza As New fLicenza
        licenza.Show()
        licenza.txtPnr.Text = "ABCDEF"
        licenza.cmdSalva.PerformClick()
        Assert.Equal("Errore ! Il server non ha fornito una licenza!", licenza.LblMessaggio.Text)
        Assert.False(IsRegistered)
        ' The typed customer code is kept in the local settings even though the server refused it,
        ' and no licence file is written.
        Assert.Equal("ABCDEF", MyLocalSettings.CodiceCliente)
        Assert.False(File.Exists(FileLicenza))
        licenza.Close()
    End Sub

    <Fact>
    Public Sub StartWithACustomerCodeAndNoLicenceIsRefusedByTheServer()
        MyLocalSettings.CodiceCliente = "ABCDEF"
        ' The code is saved to the ini file before Main runs.
        MyLocalSettings.saveFileIni()
        ' The callback receives each form as it opens. Cancelling the gateway form lets Main
        ' return instead of waiting.
        Dim u As New Utente(Sub(f)
                                If TypeOf f Is fGatewayMan Then CType(f, fGatewayMan).cmdAnnulla.PerformClick()
                            End Sub)
        Using u
            ModNoleggio.Main()
        End Using
        ' Only the first two forms opened are checked.
        Assert.Equal(New String() {"fStart", "fGatewayMan"}, u.Finestre.Take(2))
        Assert.Equal("La licenza non è valida" & vbCrLf & "Errore ! Il server non ha fornito una licenza!", u.Messaggi(0))
        Assert.False(IsRegistered)
    End Sub

    <Fact>
    Public Sub AggiornaLicenzaIsRefusedByTheServerCheck()
        ' The licence expired 16 days ago, past the 15-day margin of the local rules.
        ScriviLicenza(md_clsLicenza.TIMING_LIMITED, -400, -16, md_clsLicenza.STATUS_ACTIVATED)
        IsRegistered = True
        Using u As New Utente(Sub(f)
                              End Sub)
            Call New fLogin().MnuAggiornaLicenza.PerformClick()
            Assert.Equal(New String() {"La licenza non è valida" & vbCrLf & "La licenza e' stata disattivata e non puo' piu' essere utilizzata !"}, u.Messaggi)
        End Using
        Assert.False(IsRegistered)
    End Sub

    <Fact>
    Public Sub ResetLicenzaRemovesTheLicenceAndOpensTheActivation()
        ScriviLicenza(md_clsLicenza.TIMING_LIMITED, -400, -16, md_clsLicenza.STATUS_ACTIVATED)
        ' A second licence code in key.dat, so the reset is seen to delete that file too.
        Call New md_clsGarveDex().cryptStringToFile("LIC2", "key.dat")
        MyLocalSettings.CodiceCliente = "ABCDEF"
        IsRegistered = True
        Dim u As New Utente(Sub(f)
                                If TypeOf f Is fLicenza Then CType(f, fLicenza).cmdAnnulla.PerformClick()
                            End Sub) With {.Risposta = DialogResult.Yes}
        Using u
            Call New fLogin().MnuResetLicenzaP.PerformClick()
        End Using
        ' The reset opens only the activation form, which the callback cancels.
        Assert.Equal(New String() {"fLicenza"}, u.Finestre)
        Assert.False(File.Exists(FileLicenza))
        Assert.False(File.Exists(Percorso("key.dat")))
        Assert.Equal("", MyLocalSettings.CodiceCliente)
        Assert.False(IsRegistered)
    End Sub

    ''' <summary>
    ''' The start's check, without Internet, by the licence's own rules: expired more than 15 days ago; waiting for
    ''' authorisation at its seventh start; and a key.dat that holds another licence code.
    ''' </summary>
    <Theory>
    <InlineData(md_clsLicenza.TIMING_LIMITED, -400, -16, md_clsLicenza.STATUS_ACTIVATED, "", 0,
                "La licenze è scaduta" & vbCrLf & "La licenza e' scaduta e deve essere rinnovata, non potrai scaricare nuovi giri fino al rinnovo della licenza!")>
    <InlineData(md_clsLicenza.TIMING_UNLIMITED, 1, 0, md_clsLicenza.STATUS_TO_BE_ACTIVATED, "", 6,
                "La licenza non è attiva" & vbCrLf & "La licenza deve essere ancora autorizzata da BelteTro !")>
    <InlineData(md_clsLicenza.TIMING_LIMITED, -400, -16, md_clsLicenza.STATUS_ACTIVATED, "LIC2", 0,
                "La licenza è stata valida." & vbCrLf & "La firma digitale della licenza non e' valida !")>
    Public Sub StartCheckRefusesByTheLocalRules(ByVal Timing As Integer, ByVal Da As Integer, ByVal Scade As Integer, ByVal Stato As Integer,
                                                ByVal Chiave As String, ByVal Accessi As Integer, ByVal Messaggio As String)
        ScriviLicenza(Timing, Da, Scade, Stato)
        ' An empty Chiave leaves key.dat absent.
        If Chiave <> "" Then Call New md_clsGarveDex().cryptStringToFile(Chiave, "key.dat")
        ' The second case sets six pending accesses, so this check counts as the seventh start.
        MyLocalSettings.AccessiPending = Accessi
        IsRegistered = True
        Using u As New Utente(Sub(f)
                              End Sub)
            ControllaStatoLicenza(False)
            Assert.Equal(New String() {Messaggio}, u.Messaggi)
        End Using
        Assert.False(IsRegistered)
        ' isExpired stays False even in the expired case.
        Assert.False(isExpired)
    End Sub

    <Fact>
    Public Sub LiveupdateStartsTheUpdaterBesideTheProgramAndLeaves()
        Dim updater As String = Percorso("PalmLiveUpdate.exe")
        ScriviParametri(Parametri)
        MyParameters.loadFileParameter(GenFileManager.AppPath & "\stuff\data\parameter.lstc")
        Using u As New Utente(Sub(f)
                              End Sub)
            Dim login As New fLogin
            login.Show()
            login.cmdUpdate.PerformClick()
            Assert.Empty(u.Messaggi)
        End Using
        ' Started processes are found by searching each process's command line for the updater's
        ' full path.
        Dim avviati As Process() = Process.GetProcesses().Where(Function(p) Comando(p.Id).Contains(updater)).ToArray()
        For Each p As Process In avviati
            ' The matches are killed before the assertion, so an updater does not outlive a
            ' failing test.
            p.Kill()
        Next
        ' Exactly one updater process must have been started.
        Assert.Single(avviati)
    End Sub

    Private Function Comando(ByVal Id As Integer) As String
        Try
            ' /proc/<id>/cmdline holds the arguments separated by NUL characters, and Contains
            ' still finds the path inside it.
            Return File.ReadAllText("/proc/" & Id & "/cmdline")
        Catch ex As IOException
            Return ""
        End Try
    End Function
End Class
