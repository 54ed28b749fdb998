''' <summary>
''' Reports an error when created: the procedure, the message and the text of Err go to the log,
''' and when MostraMessaggio is set the user is also told with a message box.
''' </summary>
Public Class md_clsErrore

    Public Sub New(ByVal Procedura As String, ByVal Messaggio As String, ByVal MostraMessaggio As Boolean, ByVal Errore As ErrObject)
        Dim Descrizione As String = ""
        If Errore IsNot Nothing Then Descrizione = Errore.Description
        MyLocalSettings.Logger.WriteLog("ERRORE " & Procedura & ": " & Messaggio & " [" & Descrizione & "]")
        If MostraMessaggio Then MsgBox(Messaggio & vbCrLf & Descrizione, MsgBoxStyle.Critical, Procedura)
    End Sub

End Class
