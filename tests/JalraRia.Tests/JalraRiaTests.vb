Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The tests share module-level state: MyLocalSettings, MyParameters, GenFileManager, IsRegistered
''' and the thread culture. The assembly attribute above therefore runs them one at a time, and each
''' test calls Azzera before it touches that state.
''' </summary>
Public Class JalraRiaTests

    <Fact>
    Public Sub SettingsSavedWithoutAQrReaderLoadTheBuiltInOne()
        Azzera()
        ' The ini is saved with no QR reader chosen. A fresh md_clsLocalSetting then reads it back
        ' from the same path, so the assertion checks what the file yields and not the object
        ' still in memory.
        MyLocalSettings.saveFileIni()
        Dim letto As New md_clsLocalSetting
        letto.loadFileIni(GenFileManager.PathIniFile)
        Assert.Equal("Integrato", letto.LettoreQR)
    End Sub

    <Fact>
    Public Sub EncryptedParametersLoadWithUsersGatewaysAndRounds()
        Azzera()
        ScriviParametri(Parametri)
        ' The user code held in Parametri must not appear as plain text in the written file, so a
        ' readable dump of the parameters would fail here.
        Assert.DoesNotContain("MROSSI", File.ReadAllText(Percorso("stuff", "data", "parameter.lstc")))

        ' The path is built by plain concatenation with a backslash, so AppPath must not end with
        ' one.
        MyParameters.loadFileParameter(GenFileManager.AppPath & "\stuff\data\parameter.lstc")
        Assert.True(MyParameters.paramFileLoaded)
        Assert.Equal(2, MyParameters.Utenti.Count)
        Assert.Equal("1234", MyParameters.Utenti("E7").PIN)
        Assert.Equal("SEDE-01", MyParameters.Gateways("G1").SiteKey)
        ' The venue list keeps its leading and trailing commas exactly as stored.
        Assert.Equal(",101,102,", MyParameters.Giri("G3").IdLocali)
    End Sub

    <Fact>
    Public Sub LoginChecksThePinThenGivesTheUserHisFloat()
        Azzera()
        ScriviParametri(Parametri)
        MyParameters.loadFileParameter(GenFileManager.AppPath & "\stuff\data\parameter.lstc")
        ' This test covers login on a registered device; the unregistered start is exercised
        ' through Main in the next test.
        IsRegistered = True
        ' No window needs answering here. The handler is empty and u only gathers the messages
        ' shown during the login.
        Using u As New Utente(Sub(f)
                              End Sub)
            Dim login As New fLogin
            login.Show()
            login.CmbUtenti.SelectedIndex = 0
            login.TxtPin.Text = "4321"
            login.cmdLogin.PerformClick()
            ' A wrong PIN leaves the login form open and no collector set: CurEsattore stays 0.
            Assert.True(login.Visible)
            Assert.Equal(0, MyLocalSettings.CurEsattore)

            login.TxtPin.Text = "1234"
            login.cmdLogin.PerformClick()
            ' The right PIN closes the form, records the user's key as the default collector and
            ' his id 7 as the current one. It also adds the float of 150 as the first item of
            ' MyJobMovimenti, which is 1-based.
            Assert.False(login.Visible)
            Assert.Equal("E7", MyLocalSettings.DefEsattore)
            Assert.Equal(7, MyLocalSettings.CurEsattore)
            Assert.Equal(150, MyJobMovimenti.Item(1).Importo)
            ' Exactly two messages: the wrong-PIN error from the first attempt, then the notice of
            ' the new float.
            Assert.Equal(2, u.Messaggi.Count)
            Assert.Equal(Global.JalraRia.My.Resources.LoginErrato, u.Messaggi(0))
            Assert.StartsWith("Hai un nuovo fondo cassa assegnato", u.Messaggi(1))
        End Using
    End Sub

    ''' <summary>
    ''' Sub Main with a user who declines the licence, logs in, opens a menu row he may not use
    ''' and one he may, then leaves through Uscita.
    ''' </summary>
    <Fact>
    Public Sub UnregisteredStartReachesTheMainMenuWhoseRowsFollowTheAuthorisations()
        Azzera()
        ScriviParametri(Parametri)
        ' The work file's authorisations enable only G, so of the two menu rows tapped below one
        ' is refused and one opens.
        ScriviLavoro("I:0|G:1|S:0|A:0|C:0|M:0|")
        Dim righe As New List(Of String), etichetta As String = "", aperte As New List(Of String)
        ' Italian culture fixes the formats the screens use during the run.
        Thread.CurrentThread.CurrentCulture = New CultureInfo("it-IT")
        ' The handler reacts to each window by its type name: it declines the licence, logs in as
        ' the second user, then records the menu, taps rows 0 and 1 and leaves.
        Dim u As New Utente(Sub(f)
                                Select Case f.GetType().Name
                                    Case "fLicenza" : CType(f, fLicenza).cmdAnnulla.PerformClick()
                                    Case "fLogin"
                                        Dim login As fLogin = f
                                        login.CmbUtenti.SelectedIndex = 1
                                        login.TxtPin.Text = "4321"
                                        login.cmdLogin.PerformClick()
                                    Case "fMain"
                                        Dim menu As fMain = f
                                        For Each riga As Renvaren.Controls.AdvancedList.Row In menu.aListMenu.DataRows
                                            ' Each recorded row is columns 0 and 3 joined, so a
                                            ' row with an empty column 3 reads as its title alone,
                                            ' as in "Incassi".
                                            righe.Add(riga(0) & riga(3))
                                        Next
                                        etichetta = menu.LblUser.Text
                                        Utente.ToccaRiga(menu, menu.aListMenu, 0)
                                        Utente.ToccaRiga(menu, menu.aListMenu, 1)
                                        ' The open windows are captured before Uscita closes them,
                                        ' so the venue list opened by row 1 can still be seen.
                                        aperte.AddRange(Application.OpenForms.Cast(Of Form).Select(Function(x) x.GetType().Name))
                                        menu.MnuUscita.PerformClick()
                                End Select
                            End Sub, Function(f) Not TypeOf f Is fMain OrElse CType(f, fMain).aListMenu.DataRows.Count > 0)
        Using u
            ' Main runs the whole start and returns once Uscita ends the program; only then is u
            ' disposed.
            ModNoleggio.Main()
        End Using
        Assert.Equal(New String() {"fLicenza", "fStart", "fLogin", "fMain"}, u.Finestre.Take(4))
        Assert.Equal(13, righe.Count)
        Assert.Equal("Incassi", righe(0))
        Assert.Equal("Sincronizzazione", righe(12))
        Assert.Equal("NON REGISTRATO", etichetta)
        ' Cancelling the licence leaves the device unregistered, and the menu's user label says
        ' so.
        Assert.False(IsRegistered)
        ' Row 0 yields the one refusal, trailing line break included; row 1 yields no message.
        Assert.Equal(New String() {"Funzione non attivata per questo utente. " & vbCrLf}, u.Messaggi)
        Assert.Contains("fListaLocali", aperte)
    End Sub

    <Theory>
    <InlineData(False)>
    <InlineData(True)>
    Public Sub MissingOrUnreadableParametersLeadToTheGatewayDialog(ByVal Illeggibile As Boolean)
        Azzera()
        ' With False, no parameter file is written at all. With True, the file exists but holds
        ' only an empty PARAM root. Both must end in the gateway dialog.
        If Illeggibile Then File.WriteAllText(Percorso("stuff", "data", "parameter.lstc"), "<PARAM/>")
        Dim u As New Utente(Sub(f)
                                Select Case f.GetType().Name
                                    Case "fLicenza" : CType(f, fLicenza).cmdAnnulla.PerformClick()
                                    Case "fGatewayMan" : CType(f, fGatewayMan).cmdAnnulla.PerformClick()
                                End Select
                            End Sub)
        Using u
            ModNoleggio.Main()
        End Using
        Assert.Equal(New String() {"fLicenza", "fStart", "fGatewayMan"}, u.Finestre.Take(3))
        ' Cancelling the gateway dialog leaves the parameters unloaded in both cases.
        Assert.False(MyParameters.paramFileLoaded)
    End Sub
End Class
