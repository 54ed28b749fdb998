Imports System.IO
Imports System.Reflection
Imports Xunit

''' <summary>
''' Plays the user while a job runs: every timer tick it hands each newly shown window once to the
''' test's script (posted, so the script's own dialogs get ticks too; a window behind a dialog, or one
''' the test does not find ready yet, waits), and closes every message box after keeping its text.
''' </summary>
Friend Class Utente
    Implements IDisposable

    Private WithEvents Orologio As New Timer With {.Interval = 100}
    Private ReadOnly Visti As New List(Of Form)
    Private ReadOnly Copione As Action(Of Form)
    Private ReadOnly Pronta As Func(Of Form, Boolean)
    Public ReadOnly Messaggi As New List(Of String)
    Public ReadOnly Finestre As New List(Of String)
    ''' <summary>
    ''' The button that answers a message box; with none the box is only closed.
    ''' </summary>
    Public Risposta As DialogResult = DialogResult.None

    Public Sub New(ByVal Copione As Action(Of Form), Optional ByVal Pronta As Func(Of Form, Boolean) = Nothing)
        Me.Copione = Copione
        Me.Pronta = If(Pronta, Function(f) True)
        Orologio.Start()
    End Sub

    Private Sub Orologio_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Orologio.Tick
        Dim aperte As Form() = Application.OpenForms.Cast(Of Form)().ToArray()
        Dim modale As Boolean = aperte.Any(Function(x) x.Modal)
        For Each f As Form In aperte
            If Visti.Contains(f) OrElse Not f.Visible OrElse (modale And Not f.Modal) OrElse Not Pronta(f) Then Continue For
            Visti.Add(f)
            Dim testo As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
            If testo IsNot Nothing Then
                Messaggi.Add(CStr(testo.GetValue(f)))
                If Risposta = DialogResult.None Then f.Close() Else f.DialogResult = Risposta
            Else
                Finestre.Add(f.GetType().Name)
                Dim finestra As Form = f
                f.BeginInvoke(New MethodInvoker(Sub() Copione(finestra)))
            End If
        Next
    End Sub

    ''' <summary>
    ''' A tap on a list row, as the list raises it.
    ''' </summary>
    Public Shared Sub ToccaRiga(ByVal f As Form, ByVal Lista As Renvaren.Controls.AdvancedList.AdvancedList, ByVal Riga As Integer)
        f.GetType().GetMethod(Lista.Name & "_CellClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, New Object() {Lista, New Renvaren.Controls.AdvancedList.CellEventArgs(Lista.DataRows(Riga), Riga, 0)})
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Orologio.Dispose()
    End Sub
End Class

''' <summary>
''' The program's folder as a fresh device has it, and the data a test puts there: the settings,
''' a parameters file encrypted with the program's own md_clsAloCrypt, and a work file.
''' </summary>
Friend Module Dispositivo

    Public Const Parametri As String = "<PARAM>" &
        "<GW><GWI><KEY>G1</KEY><ETI>Sede</ETI><URL>127.0.0.1:8731</URL><SKEY>SEDE-01</SKEY></GWI></GW>" &
        "<AU><AUI><ID>1</ID><MOD>Furgone</MOD><TG>AB123CD</TG></AUI></AU>" &
        "<US><USI><ID>7</ID><NOME>Mario Rossi</NOME><PIN>1234</PIN><CASSA>150</CASSA><REMID>mrossi</REMID><REMPWD>segreta</REMPWD><TIPO>E</TIPO><CODE>MROSSI</CODE></USI>" &
        "<USI><ID>8</ID><NOME>Luca Bianchi</NOME><PIN>4321</PIN><CASSA>0</CASSA><TIPO>T</TIPO><CODE>LBIANCHI</CODE></USI></US>" &
        "<GR><GRI><ID>3</ID><GIORNO>MER</GIORNO><TEXT>Centro</TEXT><ESATTORE>7</ESATTORE><IDSLOC>,101,102,</IDSLOC></GRI></GR>" &
        "</PARAM>"

    Public ReadOnly Cartella As String = GenFileManager.AppPath

    Public Function Percorso(ByVal ParamArray Parti() As String) As String
        Return Path.Combine(Cartella, Path.Combine(Parti))
    End Function

    ''' <summary>
    ''' Empties the program's data and its in-memory state, as on a device with no data.
    ''' </summary>
    Public Sub Azzera()
        If Directory.Exists(Percorso("stuff")) Then Directory.Delete(Percorso("stuff"), True)
        Directory.CreateDirectory(Percorso("stuff", "data"))
        Directory.CreateDirectory(Percorso("stuff", "log"))
        MyLocalSettings = New md_clsLocalSetting
        MyLocalSettings.Logger.Active = True
        MyLocalSettings.Logger.fileName = Percorso("stuff", "log", "Log.txt")
        MyLocalSettings.FileName = GenFileManager.PathIniFile
        MyParameters = New md_clsParameters
        MyJobMovimenti = New md_colMovimenti
        IsRegistered = False
    End Sub

    Public Sub ScriviParametri(ByVal Xml As String)
        Dim chiaro As String = Percorso("stuff", "data", "parameter.lst")
        File.WriteAllText(chiaro, Xml)
        Assert.True(New md_clsAloCrypt().encrypt3DES(True, chiaro, Percorso("stuff", "data", "parameter.lstc")))
        File.Delete(chiaro)
    End Sub

    Public Sub ScriviLavoro(ByVal Autorizzazioni As String)
        File.WriteAllText(Percorso("stuff", MyLocalSettings.Seriale & "_work.lst"), "<?xml version=""1.0""?><WORK><CURESATTORE>0</CURESATTORE><AUTH>" & Autorizzazioni & "</AUTH><DEVICECFG>|</DEVICECFG></WORK>")
    End Sub
End Module
