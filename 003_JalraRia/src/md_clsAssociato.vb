''' <summary>
''' Plain data holder: string IdAssociato, NomeAssociato, Telefono and Key fields, no behaviour.
''' </summary>
Public Class md_clsAssociato
    Public IdAssociato As String
    Public NomeAssociato As String
    Public Telefono As String
    Public Key As String
End Class
