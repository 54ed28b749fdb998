''' <summary>
''' Plain data holder: string IdAgente, NomeAgente, Telefono and Key fields, no behaviour.
''' </summary>
Public Class md_clsAgente
    Public IdAgente As String
    Public NomeAgente As String
    Public Telefono As String
    Public Key As String

End Class
