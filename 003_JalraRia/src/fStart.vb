''' <summary>
''' Splash form that shows the version and logo, then, on the first timer tick, applies the color
''' theme and runs the file manager's scan. The scan's messages and steps are shown in a label and
''' progress bar, and the form closes once the scan returns.
''' </summary>
Public Class fStart

#Region "ATTRIBUTI"
    Private WithEvents MyFileManager As New md_clsFileManager

#End Region

#Region "EVENTI"
    Private Sub fStart_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Lbl.Text = "VERSIONE: " & My.Resources.Versione & "   "
        Me.PctLogo.Image = CType(My.Resources.ResourceManager.GetObject("md_LogoBig"), System.Drawing.Image)
        ' A 36-pixel-high progress bar gives a ZoomFactor of 2.
        ZoomFactor = Me.PBStart.Height / 18
        ' Deferring the scan to the timer lets Load finish and the form appear before the scan
        ' blocks the UI thread.
        TmrLoad.Enabled = True
    End Sub

    Private Sub MyFileManager_OnProcess(ByVal Funzione As String, ByVal FriendlyMessage As String) Handles MyFileManager.OnProcess
        Try
            Me.LblData.Text = FriendlyMessage & " ..."
            ' DoEvents repaints the label while the scan is still running on the UI thread.
            Application.DoEvents()
        Catch ex As Exception
            MyLocalSettings.Logger.WriteLog("ERRORE: Aggiornamento Label info " & Err.Description)
        End Try
    End Sub

    Private Sub MyFileManager_OnProgress(ByVal CurStep As Integer, ByVal StepsTotal As Integer) Handles MyFileManager.OnProgress
        Try
            ' Maximum is set before Value so that a step beyond the old maximum does not throw.
            PBStart.Maximum = StepsTotal
            PBStart.Value = CurStep
            Application.DoEvents()
        Catch ex As Exception
            MyLocalSettings.Logger.WriteLog("ERRORE: Aggiornamento progress bar " & Err.Description)
        End Try
    End Sub

    Private Sub TmrLoad_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TmrLoad.Tick
        ' Disabling the timer first stops the DoEvents calls inside the scan from raising another
        ' tick and starting a second scan.
        TmrLoad.Enabled = False
        Me.PBStart.Visible = True
        Tema.Init(MyLocalSettings.TemaColori)

        Me.MyFileManager.ScanFile()
        Me.Close()
    End Sub
#End Region
End Class
