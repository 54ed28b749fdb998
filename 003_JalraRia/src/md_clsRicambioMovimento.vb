''' <summary>
''' Records one spare-part movement between a source code and a destination code, defaulting to one
''' unit, Carico, stamped at creation.
''' </summary>
Public Class md_clsRicambioMovimento
    Public Key As String
    Public CodiceProvenienza As String
    Public CodiceDestinazione As String
    Public CodiceRicambio As String
    Public Quantita As Single = 1
    Public DataOra As String = Format(Date.Now, "yyyyMMddHHmm")
    Public TipoMovimento As String = "Carico"

    'Sync
    Public IdGuasto As Long
    Public ToSend As Byte

    'Propriety
    Public ReadOnly Property GetIcona() As String
        Get
            Dim appo As String = ""
            ' Scarico gives icon text 1, Carico gives 0, and any other type an empty string.
            Select Case TipoMovimento
                Case "Scarico"
                    appo = 1
                Case "Carico"
                    appo = 0
            End Select
            Return appo
        End Get
    End Property
End Class
