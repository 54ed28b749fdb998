''' <summary>
''' Data holder: Long IdConcessionario plus string name, Macro, Indirizzo, PI, CIG and Key.
''' </summary>
Public Class md_clsConcessionario
    Public IdConcessionario As Long
    Public NomeConcessionario As String
    Public Macro As String
    Public Indirizzo As String
    Public PI As String
    Public CIG As String
    Public Key As String
End Class
