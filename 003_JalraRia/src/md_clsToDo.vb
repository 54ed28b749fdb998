''' <summary>
''' Holds one to-do entry with its outcome, notes, done flag and send flag.
''' </summary>
Public Class md_clsToDo
    Public Key As String
    Public ID, Idlocale As Long
    Public Descrizione, Esito, Note, DataOra As String
    Public Fatto, ToSend As Byte
End Class
