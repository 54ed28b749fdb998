''' <summary>
''' Plain record for one user as filled from the PARAM/US/USI entries.
''' </summary>
Public Class md_clsUtente
    Public Key As String
    Public ID As String
    Public Nome, PIN, Code As String
    Public FondoCassa As Double
    Public RemoteId, RemotePwd As String
    Public Tipo As String
    Public Licenza As String
End Class
