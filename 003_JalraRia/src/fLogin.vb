''' <summary>
''' Fills the user and vehicle pickers from shared parameters and local settings, and checks the
''' typed PIN against the selected user. On success it writes the chosen user, vehicle and kilometre
''' readings back to local settings, saves them and closes the form. The PIN and kilometre boxes
''' share one on-screen numeric keypad, which is placed under whichever box has focus and edits it
''' through the ActiveControl field. A timer started on load runs one file cleanup, and menu items
''' reset the licence or the stored parameters, reloading the pickers after a parameter reset.
''' </summary>
Public Class fLogin

    Private Sub fLogin_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Init_control()
        ' The timer's Tick handler disables it first, so the cleanup runs once per load and only
        ' after Init_control has filled the form.
        tmrClear.Enabled = True
    End Sub

    ''' <summary>
    ''' Both lists are cleared before filling, so calling this again after a parameter reset does
    ''' not duplicate entries.
    ''' </summary>
    Private Sub Init_control()
            Lbl.ForeColor = Tema.LabelColor
            LblAuto.ForeColor = Tema.LabelColor
            LblCodice.ForeColor = Tema.LabelColor
            cmdLogin.BackColor = Tema.ButtonColor
            cmdUscita.BackColor = Tema.ButtonColor
            cmdLogin.BorderColor = Tema.ButtonColor
            cmdUscita.BorderColor = Tema.ButtonColor

            LblCopy.Text = My.Resources.Resources.CopyRight & " - ver: " & My.Resources.Resources.Versione
            Pctlogo.Image = CType(My.Resources.Resources.ResourceManager.GetObject("md_LogoSmall"), Image)

            CmbUtenti.Items.Clear()
            Dim i As Integer
            Dim Def As Integer = -1
            ' Utenti is walked from 1 to Count while the combo is zero-based, so a match at i
            ' selects index i-1. For example, a default user at Utenti(3) selects index 2. With no
            ' match, Def stays -1 and nothing is selected. With several matches, the last one
            ' wins.
            For i = 1 To MyParameters.Utenti.Count
                CmbUtenti.Items.Add(MyParameters.Utenti(i).Code)
                If MyLocalSettings.DefEsattore = MyParameters.Utenti(i).Key Then
                    Def = i - 1
                End If
            Next

            CmbUtenti.SelectedIndex = Def


            CmbMezzo.Items.Clear()
            Def = 0
            ' The placeholder takes index 0, so the combo index equals the 1-based Automezzi index
            ' with no offset. A default plate at Automezzi(2) selects index 2, and no match leaves
            ' "(nessuno)" selected.
            CmbMezzo.Items.Add("(nessuno)")
            For i = 1 To MyParameters.Automezzi.Count
                CmbMezzo.Items.Add(MyParameters.Automezzi(i).Targa)
                If MyLocalSettings.DefAutomezzo = MyParameters.Automezzi(i).Targa Then
                    Def = i
                End If
            Next

            CmbMezzo.SelectedIndex = Def
            txtKMStart.Text = MyLocalSettings.KmStart
            txtKMEnd.Text = MyLocalSettings.KmEnd


            ' The expiry warning is shown in white on red only when isExpired is set.
            If isExpired Then
                LblError.ForeColor = Color.White
                LblError.BackColor = Color.Red
                LblError.Text = "Attenzione!" & vbCrLf & ExpireMessage
                LblError.Visible = True
            End If


    End Sub
    Private Sub TxtPin_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtPin.GotFocus
        ShowKeyBoard(TxtPin)
    End Sub

    Private Sub TxtPin_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtPin.LostFocus
        MyNumKeyB.Visible = False
    End Sub

    Private Sub cmdLogin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLogin.Click
        Try
            ' SelectedIndex + 1 maps the combo back to the 1-based Utenti. Any exception raised
            ' from here on, during lookup or saving, is reported as a login error by the Catch
            ' below.
            If (MyParameters.Utenti(CmbUtenti.SelectedIndex + 1).PIN = TxtPin.Text) Then


                    ' Logging in as a different user clears the stored work start and end dates,
                    ' while the same user keeps them.
                    If MyLocalSettings.CurEsattore <> MyParameters.Utenti(CmbUtenti.SelectedIndex + 1).ID Then
                        MyLocalSettings.WorkStartDate = ""
                        MyLocalSettings.WorkEndDate = ""
                    End If

                    MyLocalSettings.CurEsattore = MyParameters.Utenti(CmbUtenti.SelectedIndex + 1).ID

                    ' Index 0 is the "(nessuno)" entry, so only a higher index names a real
                    ' vehicle. The same index reads Automezzi directly.
                    If CmbMezzo.SelectedIndex > 0 Then
                        MyLocalSettings.CurAutomezzo = MyParameters.Automezzi(CmbMezzo.SelectedIndex).Id
                        MyLocalSettings.DefAutomezzo = MyParameters.Automezzi(CmbMezzo.SelectedIndex).Targa

                    Else
                        MyLocalSettings.CurAutomezzo = 0
                        MyLocalSettings.DefAutomezzo = ""

                    End If

                    ' The trace file is named after the user ID, so it is set only after
                    ' CurEsattore is assigned and before the first Trace call.
                    MyLocalSettings.Logger.fileTrace = GenFileManager.AppPath & "\stuff\log\" & "TR_" & MyLocalSettings.CurEsattore & ".xml"
                    MyLocalSettings.Logger.Trace("Avvio", "Effettuato il login", "G")

                    MyLocalSettings.DefEsattore = MyParameters.Utenti(CmbUtenti.SelectedIndex + 1).Key
                    MyLocalSettings.CurEsattoreNome = MyParameters.Utenti(CmbUtenti.SelectedIndex + 1).Nome

                    MyLocalSettings.UpdateDataStart()

                    MyLocalSettings.KmStart = txtKMStart.Text
                    MyLocalSettings.KmEnd = txtKMEnd.Text

                    ' Settings are saved once, after every field above is updated.
                    MyLocalSettings.saveFileIni()

                    DoCreazioneFondoCassa()

                Me.Close()
            Else
                MsgBox(My.Resources.LoginErrato)
            End If
        Catch Ex As Exception
            MsgBox(My.Resources.LoginErrato & " (Errore Utente)")
        End Try
    End Sub

    Private Sub cmdUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUpdate.Click
        ModNoleggio.StartLiveUpdate()

    End Sub

    Private Sub cmdUscita_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUscita.Click
        ModChiamate.DoExit()
    End Sub

    Private Sub CmdInfoPwd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdInfoPwd.Click
        MsgBox("Pin inserito:" & vbCrLf & TxtPin.Text, MsgBoxStyle.Information)
    End Sub

    Private Sub txtKMStart_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtKMStart.GotFocus
        ShowKeyBoard(txtKMStart)
    End Sub

    Private Sub txtKMStart_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtKMStart.LostFocus
        MyNumKeyB.Visible = False
    End Sub


    Private Sub txtKMEnd_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtKMEnd.GotFocus
        ShowKeyBoard(txtKMEnd)
    End Sub
    Private Sub txtKMEnd_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtKMEnd.LostFocus
        MyNumKeyB.Visible = False
    End Sub

    ''' <summary>
    ''' Holds the box that the keypad currently edits. ShowKeyBoard sets it, and the keypad handler
    ''' reads it.
    ''' </summary>
    Private ActiveControl As Control
    Private Sub ShowKeyBoard(ByRef CurControl As Control)
        ' The keypad sits 2 pixels below the box, with its right edge aligned to the box's right
        ' edge. For example, a box with Left 10 and Width 100 and a keypad 150 wide gives Left =
        ' 110 - 150 = -40, which is then clamped to 2.
        MyNumKeyB.Top = CurControl.Bottom + 2
        MyNumKeyB.Left = (CurControl.Left + CurControl.Width) - MyNumKeyB.Width
        If MyNumKeyB.Left <= 0 Then MyNumKeyB.Left = 2


        ActiveControl = CurControl
        MyNumKeyB.Visible = True
    End Sub

    Private Sub MyNumKeyB_KeyboardKeyUp(ByVal sender As Object, ByVal e As Renvaren.Controls.Keyboard.KeyPressedEventArgs) Handles MyNumKeyB.KeyboardKeyUp

        ' Only the C, CE and OK key texts act in this handler.
        If e.Key.Text = "C" Then
            ActiveControl.Text = ""
        End If

        If e.Key.Text = "CE" Then
            ActiveControl.Text = Strings.Left(ActiveControl.Text, Len(ActiveControl.Text) - 1)
            ' ActiveControl is typed as Control, so SelectionStart is set through late binding.
            CallByName(ActiveControl, "SelectionStart", CallType.Let, ActiveControl.Text.Length - 1)
        End If

        If e.Key.Text = "OK" Then
            Me.MyNumKeyB.Visible = False
        End If
    End Sub

    Private Sub MnuResetLicenzaP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuResetLicenzaP.Click
        If MsgBox("Vuoi rimiovere la licenza da questa periferica?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            ModNoleggio.MyLocalSettings.Logger.WriteLog("RESET LICENZA: richiesto il rest della licenza")

            Dim frmLic As fLicenza
            ' The customer code is cleared and saved before the licence is removed. The form then
            ' marks the device unregistered and shows the licence dialog modally.
            ModNoleggio.MyLocalSettings.CodiceCliente = ""
            ModNoleggio.MyLocalSettings.saveFileIni()
            With New md_clsLicenza
                .removeLicense()
            End With

            ModNoleggio.IsRegistered = False
            frmLic = New fLicenza
            frmLic.ShowDialog()
        End If
    End Sub

    Private Sub MnuResetGiroP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuResetGiroP.Click
        If MsgBox("Vuoi cancellare i parametri e i dati da questo palmare?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            ModNoleggio.MyLocalSettings.Logger.WriteLog("RESET GIRO: richiesto il rest dei dati del giro e dei parametro")
            ' After the parameters are reset, the gateway dialog runs modally. The pickers are
            ' then rebuilt, and any error during the rebuild is swallowed so the login form stays
            ' open.
            ModNoleggio.GenFileManager.ResetParameters()
            Dim fgm As fGatewayMan = New fGatewayMan
            fgm.ShowDialog()
            Try
                Init_control()
            Catch ex As Exception

            End Try
        End If

    End Sub

    Private Sub tmrClear_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrClear.Tick
        tmrClear.Enabled = False
        ' Old files are deleted by extension in the log, recovery and backup folders under the
        ' application path, using the same argument of 4 for each.
        ModNoleggio.GenFileManager.DeleteFilesOld(ModNoleggio.GenFileManager.AppPath & "\stuff\log", "txt", 4)
        ModNoleggio.GenFileManager.DeleteFilesOld(ModNoleggio.GenFileManager.AppPath & "\stuff\recovery", "lbk", 4)
        ModNoleggio.GenFileManager.DeleteFilesOld(ModNoleggio.GenFileManager.AppPath & "\stuff\backup", "zip", 4)
        ModNoleggio.GenFileManager.UpdateLiveUpdate()
    End Sub

    Private Sub MnuAggiornaLicenza_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuAggiornaLicenza.Click
        ModNoleggio.ControllaStatoLicenza(True)
    End Sub
End Class
