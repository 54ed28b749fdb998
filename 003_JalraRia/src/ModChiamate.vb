''' <summary>
''' Each Do routine creates a new form, so no state carries over from one opening to the next. A
''' dialog is disposed when it closes: under Mono it keeps the screen it was opened from as its
''' owner, and one left to the finalizer lays that screen out on the finalizer's thread.
''' </summary>
Module ModChiamate

    Public Sub DoConteggio(ByVal LocaleKey As String, Optional ByVal ApparecchioKey As String = "")
        Dim MyFormConteggio As New dtlConteggio()
        MyFormConteggio.AttivaForm(LocaleKey, ApparecchioKey)
        MyFormConteggio.ShowDialog()
        MyFormConteggio.Dispose()

    End Sub

    Public Sub DoFoglioMissione()
        Dim MyFormMissione As New fMissione
        MyFormMissione.AttivaForm()
        MyFormMissione.ShowDialog()
        MyFormMissione.Dispose()
    End Sub
    Public Sub DoSincronizzazione()
        Dim MyFormSincronizzazione As New fSincronizzazione
        MyFormSincronizzazione.AttivaForm(False)
        MyFormSincronizzazione.ShowDialog()
        MyFormSincronizzazione.Dispose()
    End Sub

    Public Sub DoRiepilogo()
        Dim MyFormRiepilogo As New fRiepilogo
        ' No ShowDialog is called here, unlike the other routines.
        MyFormRiepilogo.AttivaRiepilogo()
    End Sub

    Public Sub DoListaSacchi()
        Dim MyFormRiepilogo As New fRiepilogo
        MyFormRiepilogo.AttivaListaSacchi()
    End Sub

    Public Sub DoSetup()
        Dim MyFormSetup As New fSetup
        MyFormSetup.AttivaForm()
    End Sub
    Private Dialoghi As Form() = New Form() {}
    Private Sub EsciSenzaDialoghi(ByVal sender As Object, ByVal e As EventArgs)
        If Dialoghi.Any(Function(f) f.IsHandleCreated) Then Exit Sub
        RemoveHandler Application.Idle, AddressOf EsciSenzaDialoghi
        Dialoghi = New Form() {}
        Application.Exit()
    End Sub
    Public Sub DoExit()
        ' Both log entries are written before Application.Exit starts shutting down the program.
        MyLocalSettings.Logger.Trace("Programma", "Chiusura programma", "G", 0, "", "")
        MyLocalSettings.Logger.WriteLog("*) Chiusura Programma")
        ' Under Mono, Application.Exit in a dialog's loop ends only that loop and the program goes
        ' on running: the open dialogs are closed, and the exit waits until their loops have ended.
        If Dialoghi.Length > 0 Then Exit Sub
        Dialoghi = Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal).Reverse().ToArray()
        If Dialoghi.Length = 0 Then Application.Exit() : Exit Sub
        For Each f As Form In Dialoghi
            f.Close()
        Next
        AddHandler Application.Idle, AddressOf EsciSenzaDialoghi
    End Sub
    ''' <summary>
    ''' The login form is modal; this call returns only after it has been closed.
    ''' </summary>
    Public Sub DoLogin(ByRef frmCaller As System.Windows.Forms.Form)
        Dim frmLogin As New fLogin
        frmLogin.ShowDialog()
        frmLogin.Dispose()

    End Sub

    Public Sub DoStampaIncassi(ByVal Curlocale As md_clsLocale)
        Dim MyFormStampaIncassi As New fStampa
        MyFormStampaIncassi.AttivaStampaIncassi(Curlocale)
        MyFormStampaIncassi.ShowDialog()
        MyFormStampaIncassi.Dispose()
    End Sub

    Public Sub DoStampa(ByVal Tipo As String, ByVal Elemento As Integer)
        Dim MyMySelectStampa As New fStampa
        MyMySelectStampa.AttivaStampaGenerica(Tipo, Elemento)
        MyMySelectStampa.ShowDialog()
        MyMySelectStampa.Dispose()
    End Sub

End Module
