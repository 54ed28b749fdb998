''' <summary>
''' Form that takes a six-character customer code, stores it in the local settings and sets the
''' shared IsRegistered flag from the result of the licence check. cmdSalva_Click checks the code
''' length, saves it, then calls getInfoLicense, where an empty reply means success and closes the
''' form. Any other reply is shown in the label. Cancel clears the flag and closes.
''' </summary>
Public Class fLicenza

    Private Sub cmdAnnulla_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAnnulla.Click
        IsRegistered = False
        Me.Close()
    End Sub

    Private Sub fLicenza_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LblMessaggio.Text = ""
        txtPnr.Text = ""

    End Sub
    Public Function getInfoLicense() As String
        ' Starts as a failure message, so a checkInstall result other than 0, 1 or 2 still counts
        ' as unregistered.
        Dim myResp As String = "Procedura licenza non valida!"
        Dim [myClass] As New plm_clsLiveUpdateProtocol
        Dim myLic As md_clsLicenza
        [myClass].setNewPNRValue(MyLocalSettings.CodiceCliente)
        Select Case [myClass].checkInstall
            Case 0 ' Errore misto
                myResp = [myClass].lastError
            Case 1 ' installazione OK
                myLic = New md_clsLicenza
                myResp = myLic.isLicenseValid(True)
                If myResp = "" Then
                    ' The serial is stored only when the licence check returns an empty string.
                    MyLocalSettings.Seriale = myLic.licenseCode
                End If
            Case 2 ' Codice cliente non valido
                myResp = "Codice cliente non valido !"
            Case Else
        End Select
        If myResp <> "" Then
            IsRegistered = False
        End If
        getInfoLicense = myResp
    End Function
    Private Sub cmdSalva_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSalva.Click

        LblMessaggio.Text = "Richiesta attivazione"
        ' Lets the label repaint before the blocking server call.
        Application.DoEvents()
        ' Only the character count is checked, so any six characters pass.
        If txtPnr.Text.Length <> 6 Then
            MsgBox("Il codice cliente deve essere una parola di 6 lettere", MsgBoxStyle.Information, "MoneyPalm")
            LblMessaggio.Text = "Codice utente non valido"
        Else
            LblMessaggio.Text = "Attivazione in corso, server contattato, in attesa di risposta.."
            Application.DoEvents()
            ' The code is saved to the ini file before the check, so it stays saved even when
            ' activation fails.
            MyLocalSettings.CodiceCliente = txtPnr.Text
            MyLocalSettings.saveFileIni()

            Dim myResponse As String = ""
            myResponse = getInfoLicense()
            If myResponse = "" Then
                IsRegistered = True
                MsgBox("Licenza attivata!", MsgBoxStyle.Exclamation, "JalraRia")
                Me.Close()
            Else
                LblMessaggio.Text = myResponse
                IsRegistered = False
            End If
        End If

    End Sub

    Private Sub txtPnr_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPnr.GotFocus
        ' Enabled while the code box has focus and disabled again when the save button loses
        ' focus.
        MyInput.Enabled = True
    End Sub
    Private Sub cmdSalva_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSalva.LostFocus
        MyInput.Enabled = False
    End Sub
End Class
