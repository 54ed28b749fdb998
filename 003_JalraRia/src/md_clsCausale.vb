''' <summary>
''' Data holder pairing a Long IdCausale with Tipo, Descrizione and Key strings.
''' </summary>
Public Class md_clsCausale
    Public IdCausale As Long
    Public Tipo As String
    Public Descrizione As String
    Public Key As String

End Class
