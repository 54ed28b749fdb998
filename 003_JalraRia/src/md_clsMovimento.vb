''' <summary>
''' Holds one entry with a type code, an amount and a local id; the constructor stamps Data with the
''' current time as yyyyMMddHHmm, and getIcona maps type P, S and U to icon 1, 2 and 3, otherwise 0.
''' </summary>
Public Class md_clsMovimento

    Public Key As String
    Public Index As Integer

    Public Progressivo As Long
    Public Data As String
    Public IdLocale As Long
    Public Tipo As String
    Public IdCausale As Long
    Public Descrizione As String
    Public Riferimento As String
    Public Importo As Double
    Public ToSend As Byte
    Public Locked As Byte

    Public Function getIcona() As String
        getIcona = 0
        If Tipo = "P" Then getIcona = 1
        If Tipo = "S" Then getIcona = 2
        If Tipo = "U" Then getIcona = 3
    End Function

    Public Sub New()
        Me.Data = Format(Date.Now, "yyyyMMddHHmm")
    End Sub
End Class
