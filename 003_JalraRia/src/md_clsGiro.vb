''' <summary>
''' Data holder for a Giro: string fields, a Long EsattoreId and a Loaded flag.
''' </summary>
Public Class md_clsGiro
    Public Key As String
    Public ID As String
    Public Giorno As String
    Public Descrizione As String
    Public EsattoreId As Long
    Public IdLocali As String
    Public Loaded As Boolean
End Class
