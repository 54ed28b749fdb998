''' <summary>
''' Stores md_clsSacco entries under keys "S1", "S2" and so on from an internal counter, replacing
''' any Key the object already carried, and offers a filtered view. Filter rebuilds mcolfiltered
''' with the entries matching IdLocale, IdApparecchio and TipoApparecchio. CountFiltered and
''' ItemFiltered read that view, so Filter must run before them, and the view is not updated by
''' later Add or Remove calls.
''' </summary>
Public Class md_colSacchi
    Private mcol As New Collection
    Private mcolfiltered As Collection
    ''' <summary>
    ''' Only ever increases, so a removed entry's key is not reused by this instance.
    ''' </summary>
    Private NextIndex As Integer

    Public Function Add() As md_clsSacco
        ' create a new object
        Dim objnewmember As New md_clsSacco
        NextIndex += 1
        objnewmember.Key = "S" & NextIndex
        mcol.Add(objnewmember, objnewmember.Key)
        Add = objnewmember
        objnewmember = Nothing
    End Function
    Public Function Add(ByVal newObj As md_clsSacco) As md_clsSacco
        NextIndex += 1
        newObj.Key = "S" & NextIndex
        mcol.Add(newObj, newObj.Key)
        Add = newObj
    End Function
    Public Sub Remove(ByVal Key As String)
        mcol.Remove(Key)
    End Sub
    Default Public ReadOnly Property Item(ByVal Key As String) As md_clsSacco
        Get
            Item = mcol.Item(Key)
        End Get
    End Property
    Default Public ReadOnly Property Item(ByVal Index As Integer) As md_clsSacco
        Get
            Item = mcol.Item(Index)
        End Get
    End Property
    Public Function Count()
        Count = mcol.Count
    End Function
    Public Sub Filter(ByVal IdLocale As Long, ByVal IdApparecchio As Long, ByVal TipoApparecchio As String)
        mcolfiltered = New Collection
        Dim cnt As Integer
        For cnt = 1 To mcol.Count
            If Me.Item(cnt).IdApparecchio = IdApparecchio And Me.Item(cnt).IdLocale = IdLocale And Me.Item(cnt).TipoApparecchio = TipoApparecchio Then
                ' The same objects under the same keys, so changes made through ItemFiltered show
                ' in the main collection.
                mcolfiltered.Add(Me.Item(cnt), Me.Item(cnt).Key)
            End If
        Next cnt
    End Sub
    Public Function CountFiltered()
        CountFiltered = mcolfiltered.Count
    End Function
    Public ReadOnly Property ItemFiltered(ByVal Key As String) As md_clsSacco
        Get
            ItemFiltered = mcolfiltered.Item(Key)
        End Get
    End Property
    Public ReadOnly Property ItemFiltered(ByVal Index As Integer) As md_clsSacco
        Get
            ItemFiltered = mcolfiltered.Item(Index)
        End Get
    End Property


End Class
