''' <summary>
''' Pairs an authorisation code with its type as plain fields.
''' </summary>
Public Class md_clsCodiceAutorizzazione
    Public Tipo As String
    Public Codice As String
End Class
