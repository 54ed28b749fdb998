''' <summary>
''' Wraps one scanned QR code. Check and Read both decode through clsQRCode and copy Tipo. Check
''' validates a given string and fills only Identificativo, while Read decodes Info and also copies
''' the total IN and OUT counters as text.
''' </summary>
Public Class md_clsQrCode
    Public Key As String
    Public Identificativo As String
    Public ContatoreIN As String
    Public ContatoreOUT As String
    Public Tipo As String = "Nessuno"
    ''' <summary>
    ''' Set once, when the object is created.
    ''' </summary>
    Public Data As String = Format(Date.Now, "yyyyMMddHHmm")
    Public Info As String

    'Sync
    Public ToSend As Byte


    'Decodifica
    Public Function Check(ByVal QrString As String) As Boolean
        Dim QRDecoder As New JalraRia.clsQRCode
        QRDecoder.ReadFromString(QrString)
        Me.Tipo = QRDecoder.Tipo
        If QRDecoder.Tipo <> "Nessuno" Then
            Me.Identificativo = QRDecoder.CodeID
            Return True
        Else
            Return False
        End If
    End Function
    Public Sub Read()
        Dim QRDecoder As New clsQRCode
        QRDecoder.ReadFromString(Me.Info)
        Me.Tipo = QRDecoder.Tipo
        If QRDecoder.Tipo <> "Nessuno" Then
            Me.Identificativo = QRDecoder.CodeID
            Me.ContatoreIN = QRDecoder.CNTTOTIN
            Me.ContatoreOUT = QRDecoder.CNTTOTOT
        End If
    End Sub
End Class
