Imports System.Windows.Forms

' The updater's start (JalraRia runs this program from its Liveupdate button): a status label and a progress bar
' handed to plm_clsLiveUpdateProtocol, which updates the product once the window is on screen.
Public Class fLiveUpdate
    Inherits Form

    Private lblStatus As New Label With {.Dock = DockStyle.Fill}
    Private pbProgress As New ProgressBar With {.Dock = DockStyle.Bottom}
    Private WithEvents tmrStart As New Timer With {.Interval = 100, .Enabled = True}

    Public Sub New()
        Text = "PalmLiveUpdate"
        Controls.Add(lblStatus)
        Controls.Add(pbProgress)
    End Sub

    Private Sub tmrStart_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrStart.Tick
        Dim lu As New plm_clsLiveUpdateProtocol
        Dim ret As Integer

        tmrStart.Enabled = False
        lu.setUIObjects(lblStatus, pbProgress)
        Try
            ret = lu.upgradeProduct(plm_clsLiveUpdateProtocol.PRODUCT_NAME)
            If ret = 3 Then
                ' dispositivo non registrato: chiedo il codice cliente (PNR)
                Dim PNR As String = InputBox("Codice cliente:", Text)
                If PNR <> "" Then
                    lu.setNewPNRValue(PNR)
                    ret = lu.upgradeProduct(plm_clsLiveUpdateProtocol.PRODUCT_NAME)
                End If
            End If
        Catch ex As Exception
            lu.lastError = ex.Message
            ret = 0
        End Try

        Select Case ret
            Case 0
                MsgBox(lu.lastError, MsgBoxStyle.Critical, Text)
            Case 2
                MsgBox("Il prodotto e' gia' aggiornato !", MsgBoxStyle.Information, Text)
            Case Else
                MsgBox(lblStatus.Text, MsgBoxStyle.Information, Text)
        End Select
        Close()
    End Sub

    <STAThread()> _
    Public Shared Sub Main()
        Application.Run(New fLiveUpdate)
    End Sub

End Class
