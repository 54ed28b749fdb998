' Holds one queued message with its key, text, a seconds count starting at zero, an event name and
' a send flag.
Namespace Syncronizzazione
Public Class SYNC_md_clsQueueMessage
    Inherits System.MarshalByRefObject

    Public Key As String
    Public Testo As String
    Public Secondi As Integer
    Public EventoDaApplicare As String = ""
    Public ToSend As Byte

    Public Sub New()
        Secondi = 0
    End Sub
End Class
End Namespace
