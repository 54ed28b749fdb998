''' <summary>
''' Provides one AddLog entry point that takes a procedure, a method, a current value and a new
''' value as strings.
''' </summary>
Public Class md_Log

    Public Sub AddLog(ByVal Procedura As String, ByVal Metodo As String, ByVal CurVal As String, ByVal NewVal As String)
    End Sub
End Class
