''' <summary>
''' Holds one company record; md_colSocieta.Add sets Key to "S" plus IdSocieta.
''' </summary>
Public Class md_clsSocieta

    Public Key As String
    Public IdSocieta As String
    Public NomeSocieta, Indirizzo, Localita, PI As String

End Class
