''' <summary>
''' Lets the user enter the address, site key, user ID and password for the manual gateway, which
''' are kept under the gateway key MAN and the user key MAN0 in MyParameters. Load fills the fields
''' from any existing entries. Save checks that all four fields are filled, creates any missing
''' entries, writes the values and makes MAN0 the default in MyLocalSettings. It then shows
''' fSincronizzazione modally. Cancel calls ModChiamate.DoExit.
''' </summary>
Public Class fGatewayMan

    Private Sub cmdAnnulla_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAnnulla.Click
        ModChiamate.DoExit()
    End Sub

    Private Sub fGatewayMan_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If MyParameters.Gateways.KeyExist("MAN") Then
            txtAdress.Text = MyParameters.Gateways("MAN").URL
            TxtSK.Text = MyParameters.Gateways("MAN").SiteKey
        End If
        If MyParameters.Utenti.KeyExist("MAN0") Then
            txtUID.Text = MyParameters.Utenti("MAN0").RemoteId
            TxtUPWD.Text = MyParameters.Utenti("MAN0").RemotePwd
        End If
    End Sub

    Private Sub cmdSalva_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSalva.Click
        Dim sMSG As String = ""
        ' Fields are checked in this order, so only the first empty one is reported.
        If txtAdress.Text = "" Then
            sMSG = "Digitare un indirizzo"
        ElseIf txtUID.Text = "" Then
            sMSG = "Digitare un UserID"
        ElseIf TxtUPWD.Text = "" Then
            sMSG = "Digitare una password"
        ElseIf TxtSK.Text = "" Then
            sMSG = "Digitare una site Key"
        Else
            If Not MyParameters.Gateways.KeyExist("MAN") Then
                Dim newDS As New md_clsGateway
                newDS.Key = "MAN"
                newDS.Etichetta = "Gateway Manuale"
                MyParameters.Gateways.Add(newDS)
            End If
            MyParameters.Gateways("MAN").URL = txtAdress.Text
            MyParameters.Gateways("MAN").SiteKey = TxtSK.Text

            If Not MyParameters.Utenti.KeyExist("MAN0") Then
                Dim newDS As New md_clsUtente
                newDS.Tipo = "MAN"
                newDS.ID = 0
                MyParameters.Utenti.Add(newDS)
            End If
            MyParameters.Utenti("MAN0").RemoteId = txtUID.Text
            MyParameters.Utenti("MAN0").RemotePwd = TxtUPWD.Text
            MyLocalSettings.DefEsattore = "MAN0"

            Dim MGS As New fSincronizzazione
            MGS.AttivaForm(True)
            MGS.ShowDialog()

            ' If paramFileLoaded is still false after the dialog, the form stays open with the
            ' entered values.
            If MyParameters.paramFileLoaded Then
                Close()
            End If
            Exit Sub
        End If
        MsgBox(sMSG, MsgBoxStyle.Critical, "MoneyPalm")
    End Sub
End Class
