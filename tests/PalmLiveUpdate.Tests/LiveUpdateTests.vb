Imports System.IO
Imports System.IO.Compression
Imports System.Net
Imports System.Windows.Forms
Imports PalmLiveUpdate
Imports Xunit

' The updater's jobs and the licence rules it checks by, through plm_clsLiveUpdateProtocol and md_clsLicenza
' against the live-update/licence server stand-in, which refuses every licence. The licence files written here
' are removed afterwards, and none of them passes the check.
Public Class LiveUpdateTests
    Implements IDisposable

    ''' <summary>
    ''' The path is rooted at the current drive. The constructor creates \Windows so WriteLicense
    ''' can write there, and Dispose deletes the file.
    ''' </summary>
    Private Const LicenseFile As String = "\Windows\mdDesktop.mda"
    ''' <summary>
    ''' The updater's own folder. The tests place or check customer.xml, version.xml and readme.txt
    ''' here, and Dispose removes them.
    ''' </summary>
    Private ReadOnly appDir As String = Path.GetDirectoryName(GetType(plm_clsLiveUpdateProtocol).Assembly.Location)
    ''' <summary>
    ''' A new folder for each test instance. PublishVersion writes the zips here, and the server is
    ''' started on it.
    ''' </summary>
    Private ReadOnly products As String = Path.Combine(Path.GetTempPath(), "products-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly server As Sockets.TcpListener

    Public Sub New()
        Directory.CreateDirectory(products)
        Directory.CreateDirectory("\Windows")
        ' Port 0 lets the system pick a free port. The listener's LocalEndpoint gives the actual
        ' address.
        server = LiveUpdateServer.Program.Start(products, 0)
        ' Every request made through WebRequest without its own proxy goes to the local server,
        ' whatever host the updater names.
        WebRequest.DefaultWebProxy = New WebProxy("http://" & server.LocalEndpoint.ToString())
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        server.Stop()
        Directory.Delete(products, True)
        ' These are the files the tests or an upgrade may leave in appDir. File.Delete does not
        ' fail when one is absent.
        For Each name As String In {"customer.xml", "version.xml", "key.dat", "public.xml", "readme.txt"}
            File.Delete(Path.Combine(appDir, name))
        Next
        File.Delete(LicenseFile)
    End Sub

    Private Sub WriteLicense(ByVal type As Integer, ByVal timing As Integer, ByVal fromDate As String, ByVal toDate As String, ByVal status As Integer)
        ' licenseCode LIC1 and PNR ABCDEF are fixed to match customer.xml in RegisterDevice and
        ' the PNR the tests set. Only type, timing, dates and status vary.
        File.WriteAllText(LicenseFile, "<license><type>" & type & "</type><licenseCode>LIC1</licenseCode><licenseMain></licenseMain>" &
                          "<PNR>ABCDEF</PNR><numberOfLicenses>1</numberOfLicenses><token></token><companyID>1</companyID>" &
                          "<company>Test</company><product>MoneyPalm</product><timing>" & timing & "</timing><fromDate>" & fromDate &
                          "</fromDate><toDate>" & toDate & "</toDate><status>" & status & "</status><lastVerifiedDate></lastVerifiedDate></license>")
    End Sub

    ' A device registered earlier: customer.xml and a licence file (expired, so it passes no check).
    Private Sub RegisterDevice()
        File.WriteAllText(Path.Combine(appDir, "customer.xml"), "<customer name=""ABCDEF"" code=""LIC1"" license=""LU1""></customer>")
        WriteLicense(2, 2, "2020-01-01", "2020-12-31", 5)
    End Sub

    Private Sub PublishVersion(ByVal version As String)
        ' Each zip holds readme.txt, whose text names its version, and info.xml. After an upgrade
        ' only readme.txt is expected in appDir, and the zip itself is gone.
        Using zip As ZipArchive = ZipFile.Open(Path.Combine(products, "MoneyPalm_V" & version & ".zip"), ZipArchiveMode.Create)
            Using w As New StreamWriter(zip.CreateEntry("readme.txt").Open())
                w.Write("versione " & version)
            End Using
            Using w As New StreamWriter(zip.CreateEntry("info.xml").Open())
                w.Write("<info/>")
            End Using
        End Using
    End Sub

    Private Function Upgrade(ByVal lu As plm_clsLiveUpdateProtocol) As Integer
        lu.setUIObjects(New Label, New ProgressBar)
        ' The asserts expect 1 after a new version is installed, 2 when the installed version is
        ' already current, 3 when no customer code is known, and 0 when the server refuses.
        Return lu.upgradeProduct(plm_clsLiveUpdateProtocol.PRODUCT_NAME)
    End Function

    ' Under the Italian settings that 003 passes on, 2.0 is newer than 1.25.
    <Fact>
    Public Sub UpgradeDownloadsExtractsAndRecordsTheNewVersion()
        PublishVersion("1.25")
        PublishVersion("2.0")
        RegisterDevice()
        Dim lu As New plm_clsLiveUpdateProtocol
        Dim culture As Globalization.CultureInfo = Globalization.CultureInfo.CurrentCulture
        ' The culture is restored in Finally, so a failing upgrade does not leave later tests
        ' running under it.
        Globalization.CultureInfo.CurrentCulture = New Globalization.CultureInfo("it-IT")
        Try
            Assert.Equal(1, Upgrade(lu))
        Finally
            Globalization.CultureInfo.CurrentCulture = culture
        End Try
        Assert.Equal("versione 2.0", File.ReadAllText(Path.Combine(appDir, "readme.txt")))
        Assert.False(File.Exists(Path.Combine(appDir, "info.xml")))
        Assert.False(File.Exists(Path.Combine(appDir, "MoneyPalm_V2.0.zip")))
        ' Expected as product name, version and today's date, joined by "|".
        Assert.Equal("MoneyPalm|2.0|" & Date.Today.ToString("yyyy-MM-dd"), lu.getActualProductInfo())
    End Sub

    <Fact>
    Public Sub UpgradeOfTheCurrentVersionDownloadsNothing()
        PublishVersion("2.5")
        RegisterDevice()
        ' version.xml already names 2.5, the only published version, so the result is 2 and
        ' nothing is extracted.
        File.WriteAllText(Path.Combine(appDir, "version.xml"), "<product name=""MoneyPalm"" version=""2.5"" date=""2024-01-01""></product>")

        Assert.Equal(2, Upgrade(New plm_clsLiveUpdateProtocol))
        Assert.False(File.Exists(Path.Combine(appDir, "readme.txt")))
    End Sub

    <Fact>
    Public Sub RegistrationAsksForTheCustomerCodeAndIsRefused()
        Dim lu As New plm_clsLiveUpdateProtocol

        ' With no customer.xml the first call asks for a code (3). After the code is given, the
        ' server's refusal gives 0 and leaves neither file behind.
        Assert.Equal(3, Upgrade(lu))
        lu.setNewPNRValue("abcdef")
        Assert.Equal(0, Upgrade(lu))
        Assert.Equal("Errore ! Il server non ha fornito una licenza!", lu.lastError)
        Assert.False(File.Exists(LicenseFile))
        Assert.False(File.Exists(Path.Combine(appDir, "customer.xml")))
    End Sub

    <Fact>
    Public Sub LicenceRefusedByTheServerIsRemoved()
        ' A licence file exists, but there is no customer.xml.
        WriteLicense(2, 2, "2020-01-01", "2020-12-31", 5)
        Dim lu As New plm_clsLiveUpdateProtocol
        lu.setNewPNRValue("ABCDEF")

        Assert.Equal(0, Upgrade(lu))
        Assert.Equal("La licenza e' stata disattivata e non puo' piu' essere utilizzata !", lu.lastError)
        Assert.False(File.Exists(LicenseFile))
        Assert.False(File.Exists(Path.Combine(appDir, "customer.xml")))
    End Sub

    <Theory>
    <InlineData(2, 2, "2020-01-01", "2020-12-31", 2, "", "La licenza e' scaduta, e' necessario eseguire un rinnovo !", False)>
    <InlineData(2, 3, "2999-01-01", "", 1, "", "La licenza deve essere ancora autorizzata da Contoso !", False)>
    <InlineData(1, 3, "2020-01-01", "", 2, "", "Licenza non valida !", True)>
    <InlineData(3, 3, "2020-01-01", "", 3, "", "La licenza e' stata disattivata e non puo' piu' essere utilizzata !", True)>
    <InlineData(2, 2, "2020-01-01", "2020-12-31", 2, "LIC2", "La firma digitale della licenza non e' valida !", False)>
    Public Sub LocalCheckRefuses(ByVal type As Integer, ByVal timing As Integer, ByVal fromDate As String, ByVal toDate As String,
                                 ByVal status As Integer, ByVal deviceKey As String, ByVal expected As String, ByVal removed As Boolean)
        WriteLicense(type, timing, fromDate, toDate, status)
        ' Only the signature case writes a device key. Its LIC2 differs from the licence code
        ' LIC1.
        If deviceKey <> "" Then Call New md_clsGarveDex().cryptStringToFile(deviceKey, "key.dat")

        Assert.Equal(expected, New md_clsLicenza().isLicenseValid(False))
        ' The last column says whether the check deletes the licence file. The expected value is
        ' True for the type 1 and type 3 rows.
        Assert.Equal(removed, Not File.Exists(LicenseFile))
    End Sub

End Class
