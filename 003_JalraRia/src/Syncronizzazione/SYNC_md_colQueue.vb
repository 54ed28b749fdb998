' Keeps queue messages in a VB Collection under generated keys. Reading the Add property creates a
' message, stores it and returns it. Items are read by 1-based position and removed by key.
Namespace Syncronizzazione
Public Class SYNC_md_colQueue
    Inherits System.MarshalByRefObject

    Private mcol As New Collection
    ''' <summary>
    ''' Only ever increases, so keys run S1, S2, S3 and are not reused after a removal.
    ''' </summary>
    Private nextItem As Integer

    Public ReadOnly Property Add() As SYNC_md_clsQueueMessage
        Get
            Add = New SYNC_md_clsQueueMessage

            'incrementa la chiave
            nextItem = nextItem + 1

            'set the properties passed into the method
            Add.Key = "S" + CStr(nextItem)
            mcol.Add(Add, Add.Key)

            Return mcol(mcol.Count())
            'return the object created
        End Get
    End Property

    Public Sub Remove(ByVal Key As String)
        mcol.Remove(Key)
    End Sub

    Public ReadOnly Property Item(ByVal index As Integer) As SYNC_md_clsQueueMessage
        Get
            Return mcol.Item(index)
        End Get
    End Property
    Public ReadOnly Property Count() As Object
        Get
            Return mcol.Count()
        End Get
    End Property
End Class
End Namespace
