''' <summary>
''' Stores readings in a VB Collection under generated keys L1, L2 and so on. Both Add overloads
''' overwrite the reading's Key, and the counter never decreases, so keys are not reused.
''' </summary>
Public Class md_colLetture
    Private mcol As New Collection
    Private nextItem As Integer

    Public Function Add(ByVal StringaLetta As String) As md_clsLettura
        Dim lLettura As New md_clsLettura
        lLettura.StringaLetta = StringaLetta
        nextItem = nextItem + 1
        lLettura.Key = "L" & CStr(nextItem)
        mcol.Add(lLettura, lLettura.Key)
        Return lLettura
    End Function

    Public Function Add(ByVal newObj As md_clsLettura) As md_clsLettura
        nextItem = nextItem + 1
        newObj.Key = "L" & CStr(nextItem)
        mcol.Add(newObj, newObj.Key)
        Return newObj
    End Function

    Public Sub Remove(ByVal Key As String)
        mcol.Remove(Key)
    End Sub

    ''' <summary>
    ''' Returns the 1-based position of the first reading whose Identificativo, field 3 of its
    ''' record, equals CodeID. It returns 0 when nothing matches or the collection is empty.
    ''' </summary>
    Public Function Exist(ByVal CodeID As String) As Integer
        Dim returnValue As Integer = 0
        For I As Integer = 1 To Count()
            If Item(I).Identificativo = CodeID Then
                returnValue = I
                Exit For
            End If
        Next
        Return returnValue
    End Function

    Default Public ReadOnly Property Item(ByVal Index As Integer) As md_clsLettura
        Get
            Return mcol.Item(Index)
        End Get
    End Property

    Public Function Count() As Object
        Return mcol.Count()
    End Function
End Class
