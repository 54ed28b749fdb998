''' <summary>
''' Holds one logged activity, timestamped at creation in yyyyMMddHHmm form and marked for sending.
''' </summary>
Public Class md_clsAttivita
    Public Key As String
    Public Progressivo, ApparecchioId, Idlocale, IdCausale As Long
    Public ApparecchioTipo, Descrizione, Tipo, DataOra As String
    Public TempoImpiegato As Integer
    Public ToSend As Byte
    Public Sub New()
        DataOra = Format(DateTime.Now, "yyyyMMddHHmm")
        ToSend = 1
    End Sub
End Class
