''' <summary>
''' Plain data holder: string Id, Targa, Modello and Key fields, no behaviour.
''' </summary>
Public Class md_clsAutomezzo
    Public Id As String
    Public Targa As String
    Public Modello As String
    Public Key As String
End Class
