''' <summary>
''' Plain data holder for one spare part kept in md_colRicambi.
''' </summary>
Public Class md_clsRicambio
    Public Codice As String
    Public CodiceOriginale As String
    Public Descrizione As String
    Public Tipo As String
    Public Quantita As Single
End Class
