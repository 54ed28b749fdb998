Imports System.IO
Imports System.Threading
Imports Xunit

''' <summary>
''' The four serial devices (stubs/serial/devices.sh) on COM91 to COM94 in the test host's working
''' folder, where Mono opens "COMn"; the host runs with ptymodem.so preloaded (serial.runsettings).
''' </summary>
Public Class Periferiche
    Implements IDisposable

    ''' <summary>
    ''' Unique to this process, so parallel test runs do not share device files. The tests write the
    ''' devices' input files here (awp-counters.txt, creom-coins.txt, scanner-codes.txt) and read
    ''' their output (awp.log, printer-out.txt) through Testo.
    ''' </summary>
    Public ReadOnly Dati As String = Path.Combine(Path.GetTempPath(), "jalraria-serial-" & Process.GetCurrentProcess().Id)

    Public Sub New()
        ' The working folder is passed because the COMn entries the program opens must appear
        ' there. Dispositivi asserts a zero exit code, so a failed start fails the fixture and
        ' with it every test in SerialTests.
        Dispositivi("start " & Environment.CurrentDirectory & " " & Dati)
    End Sub

    Public Function Testo(ByVal Nome As String) As String
        ' Code page 28591 maps each byte to the character of the same value. Escape bytes such as
        ' Chr(27) and bytes above 127 therefore come back unchanged and can be compared with
        ' strings built by Chr.
        Return File.ReadAllText(Path.Combine(Dati, Nome), Text.Encoding.GetEncoding(28591))
    End Function

    Private Sub Dispositivi(ByVal Argomenti As String)
        ' Cartella is the program folder from Dispositivo. The relative part climbs five folders
        ' from it to reach the stubs folder.
        Dim avvio As New ProcessStartInfo("sh", Path.Combine(Cartella, "../../../../../stubs/serial/devices.sh") & " " & Argomenti) With {.UseShellExecute = False}
        ' Keeps the preload the test host runs with from being inherited by the shell and the
        ' device processes it starts.
        avvio.EnvironmentVariables.Remove("LD_PRELOAD")
        ' The names and ports match the MyLocalSettings ports set in the SerialTests constructor.
        ' Each entry is split at "=" into variable name and value.
        For Each porta As String In {"PORTLETT=91", "PORTCONT=92", "PORTSCAN=93", "PORTPRN=94"}
            avvio.EnvironmentVariables(porta.Split("="c)(0)) = porta.Split("="c)(1)
        Next
        Using p As Process = Process.Start(avvio)
            p.WaitForExit()
            Assert.Equal(0, p.ExitCode)
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The stop command gets only the data folder. The COM91 to COM94 entries left in the
        ' working folder are then deleted, and after them the data folder.
        Dispositivi("stop " & Dati)
        For n As Integer = 91 To 94
            File.Delete("COM" & n)
        Next
        Directory.Delete(Dati, True)
    End Sub
End Class

''' <summary>
''' IClassFixture shares one Periferiche across all tests in this class. The constructor below
''' resets the program's state for each test.
''' </summary>
Public Class SerialTests
    Implements IClassFixture(Of Periferiche), IDisposable

    Private ReadOnly Dev As Periferiche
    ''' <summary>
    ''' The script is empty, so U only records and closes message boxes (Risposta stays None).
    ''' U.Messaggi therefore counts the boxes shown during one test.
    ''' </summary>
    Private ReadOnly U As New Utente(Sub(f)
                                     End Sub)

    Public Sub New(ByVal Dev As Periferiche)
        Me.Dev = Dev
        ' The order matters. Azzera deletes the stuff folder, ScriviParametri then writes the
        ' encrypted parameter file into it, and loadFileParameter reads that file back.
        Azzera()
        ScriviParametri(Parametri)
        MyParameters.loadFileParameter(GenFileManager.AppPath & "\stuff\data\parameter.lstc")
        ' These ports match the COM91 to COM94 entries set up by the fixture.
        MyLocalSettings.PortaLetture = 91 : MyLocalSettings.PortaContadividi = 92
        MyLocalSettings.PortaScan = 93 : MyLocalSettings.PortaPrn = 94
        ' Fresh collections make counts such as MyJobLetture.Count = 1 refer only to what this
        ' test saved.
        MyJobLetture = New md_colLetture : MyJobQrCode = New md_colQrCodes
        MyJobLocali = New md_colLocali : MyJobSacchi = New md_colSacchi
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        U.Dispose()
    End Sub

    ''' <summary>
    ''' Keeps the screen alive until the device has answered, or the seconds are up.
    ''' </summary>
    Private Shared Function Attendi(ByVal Condizione As Func(Of Boolean), Optional ByVal Secondi As Integer = 10) As Boolean
        ' The loop pumps the message loop, so serial events and U's timer still run while the test
        ' waits. The condition is tested once more after the deadline, so one that turns true at
        ' the last moment still passes. On a timeout it returns False, which the callers hand to
        ' Assert.True.
        Dim fine As Date = Date.Now.AddSeconds(Secondi)
        While Not Condizione() AndAlso Date.Now < fine
            Application.DoEvents()
            Thread.Sleep(20)
        End While
        Return Condizione()
    End Function

    <Fact>
    Public Sub AReadingByCableIsParsedAcknowledgedAndSaved()
        ' Each line is a KEY=value pair ended by LF. The asserts below expect CODE, IN and OUT to
        ' become Identificativo, CNTOTIN and CNTOTOUT.
        File.WriteAllText(Path.Combine(Dev.Dati, "awp-counters.txt"), "CODE=MN77000042Z" & vbLf & "IN=4100" & vbLf & "OUT=2300" & vbLf)
        Dim schermo As New fDtlLettura
        schermo.AttivaForm(New md_clsLettura)
        schermo.CmdLeggi.PerformClick()
        ' Asserted right after the click, so the reading must be done by the time PerformClick
        ' returns.
        Assert.Equal("MN77000042Z", schermo.txtIdentificativo.Text)
        schermo.cmdSalva.PerformClick()

        Assert.Equal(1, MyJobLetture.Count)
        ' The collection is indexed from 1.
        Assert.Equal(New String() {"MN77000042Z", "4100", "2300"}, New String() {MyJobLetture(1).Identificativo, MyJobLetture(1).CNTOTIN, MyJobLetture(1).CNTOTOUT})
        Assert.Contains("MN77000042Z", File.ReadAllText(Percorso("stuff", MyLocalSettings.Seriale & "_work.lst")))
        ' The device logs the acknowledgement on its own, so this waits instead of reading at
        ' once.
        Assert.True(Attendi(Function() Dev.Testo("awp.log").Contains("acknowledged")))

        ' A reading whose code holds an ampersand is saved and read back as sent.
        Directory.CreateDirectory(Percorso("stuff", "recovery"))
        File.WriteAllText(Path.Combine(Dev.Dati, "awp-counters.txt"), "CODE=MN77&42" & vbLf & "IN=4100" & vbLf & "OUT=2300" & vbLf)
        schermo = New fDtlLettura
        schermo.AttivaForm(New md_clsLettura)
        schermo.CmdLeggi.PerformClick()
        schermo.cmdSalva.PerformClick()
        ' The ampersand must survive the saved work file and the reload, so item 2 is checked
        ' after LoadFileWork.
        GenFileManager.LoadFileWork(0, 100)
        Assert.Equal("MN77&42", MyJobLetture(2).Identificativo)
    End Sub

    ''' <summary>
    ''' Conta Soldi: switch on, start, coins go through, stop, read the totals, switch off, and save
    ''' them as one bag per coin (the unregistered version books them with no progressive).
    ''' </summary>
    <Fact>
    Public Sub TheCoinCounterCountsAndTheCountIsBookedAsBags()
        MyJobLocali.Add(101).Nome = "Bar Centrale"
        Dim c As New dtlConteggio
        c.AttivaForm("L101", "")
        c.Show()
        ' Counts log lines ending in a text. One "Comando accettato OK" after start and two after
        ' stop tell the two acknowledgements apart.
        Dim voci = Function(t As String) c.Lstlog.Items.Cast(Of String).Count(Function(x) x.EndsWith(t))
        c.cmdON.PerformClick()
        Assert.True(Attendi(Function() voci("Device OK") = 1))
        c.cmdStart.PerformClick()
        Assert.True(Attendi(Function() voci("Comando accettato OK") = 1))
        ' Each line is a coin value and a count: 10 × 2.00, 7 × 1.00, 3 × 0.50, 4 × 0.20. The bag
        ' asserts below expect 1.00, 2.00 and 0.50 in that order, with no bag for the 0.20 line.
        File.AppendAllText(Path.Combine(Dev.Dati, "creom-coins.txt"), "2.00 10" & vbLf & "1.00 7" & vbLf & "0.50 3" & vbLf & "0.20 4" & vbLf)
        ' A condition that never holds makes this a plain one-second wait that still pumps events
        ' while the coins are counted.
        Attendi(Function() False, 1)
        c.cmdStop.PerformClick()
        Assert.True(Attendi(Function() voci("Comando accettato OK") = 2))
        c.cmdLeggi.PerformClick()
        Assert.True(Attendi(Function() voci("Acquisito importo") = 1))
        ' This second click on cmdON switches the counter off.
        c.cmdON.PerformClick()
        Assert.DoesNotContain(c.Lstlog.Items.Cast(Of String), Function(x) x.Contains("Errore") OrElse x.Contains("non accettato"))
        c.cmdSalva.PerformClick()
        Assert.Equal(3, U.Messaggi.Count)

        Dim sacchi = Enumerable.Range(1, MyJobSacchi.Count).Select(Function(i) MyJobSacchi(i)).ToList()
        Assert.Equal(New Double() {1, 2, 0.5}, sacchi.Select(Function(s) s.ImportoUnitario))
        Assert.Equal(New Integer() {7, 10, 3}, sacchi.Select(Function(s) s.Quantità))
        Assert.All(sacchi, Sub(s) Assert.Equal(CByte(1), s.Automatico))

        ' Leaving with the device on frees its port.
        Dim d As New dtlConteggio
        d.AttivaForm("L101", "")
        d.Show()
        d.cmdON.PerformClick()
        d.cmdAnnulla.PerformClick()
        ' serialPort is private, so it is read through reflection. After Annulla with the device
        ' on, the port must be closed.
        Assert.False(CType(GetType(dtlConteggio).GetProperty("serialPort", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(d), IO.Ports.SerialPort).IsOpen)
    End Sub

    <Fact>
    Public Sub AScannedQrCodeIsAdded()
        MyLocalSettings.LettoreQR = "Seriale"
        Dim schermo As New fdtlQrCode
        schermo.AttivaForm(New md_clsQrCode)
        schermo.CmdLeggi.PerformClick()
        ' Written after CmdLeggi, so the screen is already listening. The asserts expect the first
        ' comma field as Tipo and the third as Identificativo.
        File.AppendAllText(Path.Combine(Dev.Dati, "scanner-codes.txt"), "QRPER,15.12.26,CS0000000HG,12.11.33,08.12.26,11.10.30,26300,41900,24700,49800,NA,NA,0,0,26300,41900,89096b8bf4" & vbLf)
        Assert.True(Attendi(Function() schermo.txtIdentificativo.Text <> ""))
        schermo.cmdSalva.PerformClick()

        Assert.Equal(1, MyJobQrCode.Count)
        Assert.Equal(New String() {"QRPER", "CS0000000HG"}, New String() {MyJobQrCode(1).Tipo, MyJobQrCode(1).Identificativo})
    End Sub

    <Fact>
    Public Sub AReceiptGoesToTheSerialPrinterWithItsEscapeCodes()
        Dim modello As New md_clsStampe
        modello.SetNumColPrinter("MPP")
        modello.CreatePrintManual()
        modello.AddLine("L", modello.CreateString("", "RICEVUTA", "C"))
        modello.AddLine("N", modello.CreateString("Totale: ", "28,50", "R"))
        Dim stampa As New clsPrint With {.Stampante = "MPP", .PortaPrn = 94, .OutPutStream = modello.GetText,
            .Cmd_AltezzaNormale = modello.Cmd_AltezzaNormale, .Cmd_DoppiaAltezza = modello.Cmd_DoppiaAltezza}
        stampa.Print()

        ' Both lines fill 32 columns. RICEVUTA has (32 − 8) / 2 = 12 spaces before it, and the
        ' total line is 8 + 19 + 5 = 32. The "L" line is preceded by ESC "!A" and the "N" line by
        ' ESC "!" Chr(1).
        Dim atteso As String = Chr(27) & "!A" & Space(12) & "RICEVUTA" & vbLf & Chr(27) & "!" & Chr(1) & "Totale: " & Space(19) & "28,50" & vbLf
        ' On failure the message shows what the printer actually received.
        Assert.True(Attendi(Function() Dev.Testo("printer-out.txt").Contains(atteso)), Dev.Testo("printer-out.txt"))
    End Sub

    <Fact>
    Public Sub ADeviceThatDoesNotAnswerTimesOut()
        ' Port 93 is served by the scanner device, so the counters request gets no reply.
        ' ClosePort frees it for the scanner test.
        Dim porta As New Seriale With {.PortNumber = "93"}
        Assert.False(porta.ReadContatori(md_clsLettura.ASK_All, New Label))
        Assert.Equal("Errore nella lettura (time out)", porta.LastError)
        porta.ClosePort()
    End Sub

    ''' <summary>
    ''' A reply frame as the counter sends it is read; a wrong CRC, a missing ETX or a cut frame is
    ''' refused.
    ''' </summary>
    <Fact>
    Public Sub CounterRepliesAreCheckedBeforeTheyAreRead()
        Dim creom As New ClsCreom_XL4_protocol
        Dim stato As Byte() = creom.simulateRcvPacket(ClsCreom_XL4_protocol.CMD_STATUS_COMMAND_REQUEST)
        Assert.True(creom.parsePacket(stato))
        Assert.Equal(New Byte() {1, 0, 64}, New Byte() {creom.deviceStatus, creom.deviceFault, creom.whichHoleStop})

        Dim guasti As New List(Of Byte())
        ' Each faulty packet is a copy, so stato stays intact. Flipping the low bit of the byte
        ' before last must give "CRC errato", and zeroing the last byte must give "pacchetto senza
        ' ETX".
        guasti.Add(stato.Clone()) : guasti(0)(stato.Length - 2) = guasti(0)(stato.Length - 2) Xor CByte(1)
        guasti.Add(stato.Clone()) : guasti(1)(stato.Length - 1) = 0
        ' Dropping the last two bytes must give "pacchetto non valido". Split keeps only the text
        ' before the first colon of lastError.
        guasti.Add(stato.Take(stato.Length - 2).ToArray())
        Dim esiti = guasti.Select(Function(p) If(creom.parsePacket(p), "letto", creom.lastError.Split(":"c)(0)))
        Assert.Equal(New String() {"CRC errato", "pacchetto senza ETX", "pacchetto non valido"}, esiti)
    End Sub

    ''' <summary>
    ''' With no COM99, a reading says why, and the scanner screen stays empty after the warning.
    ''' </summary>
    <Fact>
    Public Sub AMissingPortIsReportedAndNothingIsRead()
        ' The fixture creates only COM91 to COM94, so COM99 cannot be opened.
        Dim porta As New Seriale With {.PortNumber = "99"}
        Assert.False(porta.ReadContatori(md_clsLettura.ASK_All, New Label))
        Assert.Equal("Errore nella apertura della porta seriale", porta.LastError)

        MyLocalSettings.LettoreQR = "Seriale" : MyLocalSettings.PortaScan = 99
        Dim schermo As New fdtlQrCode
        schermo.AttivaForm(New md_clsQrCode)
        schermo.CmdLeggi.PerformClick()
        Assert.Equal("", schermo.txtLettura.Text)
        schermo.Close()
        Assert.Equal(2, U.Messaggi.Count)
        ' Two boxes are expected by the time the screen closes, each starting with the opening
        ' error for COM99.
        Assert.All(U.Messaggi, Sub(m) Assert.StartsWith("Porta Seriale [COM99] errore apertura", m))
    End Sub
End Class
