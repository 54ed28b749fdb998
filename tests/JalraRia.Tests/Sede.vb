Imports System.IO
Imports System.Net
Imports System.Threading
Imports Xunit

''' <summary>
''' The head office for the tests: the MoneyGate stand-in, started on 127.0.0.1 with a free port and a
''' copy of its sample data whose gateway URL points at that port. Each test starts from the sample
''' data again (Ripristina) and may change its copy, which the stand-in reads on every call.
''' </summary>
Public Class Sede
    Implements IDisposable

    Public ReadOnly Porta As Integer
    Public ReadOnly Dati As String = Path.Combine(Path.GetTempPath(), "moneygate-" & Process.GetCurrentProcess().Id)
    Private ReadOnly Campione As String = Path.Combine(Dispositivo.Cartella, "MoneyGate", "data")
    Private ReadOnly Servizio As Process

    Public Sub New()
        Dim libera As New Sockets.TcpListener(IPAddress.Loopback, 0)
        libera.Start()
        Porta = CType(libera.LocalEndpoint, IPEndPoint).Port
        libera.Stop()
        Ripristina()
        Dim avviato As New ManualResetEvent(False)
        Servizio = New Process With {.StartInfo = New ProcessStartInfo("mono", """" & Path.Combine(Dispositivo.Cartella, "MoneyGate.exe") & """ """ & Dati & """ " & Porta) With {.UseShellExecute = False, .RedirectStandardOutput = True}}
        AddHandler Servizio.OutputDataReceived, Sub(s, e) If e.Data IsNot Nothing AndAlso e.Data.StartsWith("MoneyGate stand-in at") Then avviato.Set()
        Servizio.Start()
        Servizio.BeginOutputReadLine()
        Assert.True(avviato.WaitOne(20000), "MoneyGate non avviato")
    End Sub

    Public ReadOnly Property Indirizzo As String
        Get
            Return "127.0.0.1:" & Porta
        End Get
    End Property

    Public Sub Ripristina()
        If Directory.Exists(Dati) Then Directory.Delete(Dati, True)
        Directory.CreateDirectory(Dati)
        For Each f As String In Directory.GetFiles(Campione, "*.xml")
            File.Copy(f, Path.Combine(Dati, Path.GetFileName(f)))
        Next
        Modifica("PARAM", Function(x) x.Replace("127.0.0.1:8731", Indirizzo))
    End Sub

    ''' <summary>
    ''' Changes the head office's copy of one section, e.g. Modifica("LOCALI", ...).
    ''' </summary>
    Public Sub Modifica(ByVal Sezione As String, ByVal Cambio As Func(Of String, String))
        Dim f As String = Path.Combine(Dati, Sezione & ".xml")
        File.WriteAllText(f, Cambio(File.ReadAllText(f)))
    End Sub

    ''' <summary>
    ''' The uploads the head office has stored, oldest first.
    ''' </summary>
    Public Function Ricevuti() As String()
        Dim cartella As String = Path.Combine(Dati, "received")
        If Not Directory.Exists(cartella) Then Return New String() {}
        Return Directory.GetFiles(cartella, "*.xml").OrderBy(Function(f) f).ToArray()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not Servizio.HasExited Then Servizio.Kill()
        Servizio.WaitForExit()
        Directory.Delete(Dati, True)
    End Sub
End Class
