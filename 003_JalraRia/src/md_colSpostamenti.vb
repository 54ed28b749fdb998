''' <summary>
''' Keeps md_clsSpostamento items in a Collection keyed "S" plus a counter that only grows, so keys
''' stay unique after removals. Both Add overloads assign the key, overwriting any Key the passed
''' object had. IndexById returns the 1-based position of the first item with the given
''' PianificazioneId, or 0 when none matches. KeyExist reports presence by catching the failed
''' lookup. Item by key reads the Collection directly, so a missing key throws.
''' </summary>
Public Class md_colSpostamenti
    Private mcol As Collection
    Private NextIndex As Integer
    Public Sub New()
        mcol = New Collection()
    End Sub
    Public Function Add(ByVal PianficazioneId As Long, ByVal Progressivo As Long) As md_clsSpostamento

        Dim objNewMember As md_clsSpostamento
        objNewMember = New md_clsSpostamento()

        objNewMember.PianificazioneId = PianficazioneId
        objNewMember.Progressivo = Progressivo
        NextIndex = NextIndex + 1
        objNewMember.Key = "S" & NextIndex

        mcol.Add(objNewMember, objNewMember.Key)

        Add = objNewMember
    End Function
    Public Function Add(ByVal newObj As md_clsSpostamento) As md_clsSpostamento
        NextIndex = NextIndex + 1
        newObj.Key = "S" & NextIndex
        mcol.Add(newObj, newObj.Key)
        Add = newObj
    End Function
    Public Function IndexById(ByVal Id As Long) As Integer
        Dim i As Integer

        Try
            For i = 1 To Me.Count()
                If Me(i).PianificazioneId = Id Then
                    Return i
                End If
            Next
            Return 0
        Catch ex As Exception
            Return 0
        End Try

    End Function
    Public Sub Remove(ByVal Key As String)
        mcol.Remove(Key)
    End Sub

    Public Function KeyExist(ByVal Key As String) As Boolean
        Dim obj As md_clsSpostamento
        Try
            'non è necessario castare ma lo faccio per non avere una variabile inusata
            obj = CType(mcol.Item(Key), md_clsSpostamento)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    Default Public ReadOnly Property Item(ByVal Key As String) As md_clsSpostamento
        Get
            Item = CType(mcol.Item(Key), md_clsSpostamento)
        End Get
    End Property
    Default Public ReadOnly Property Item(ByVal Index As Integer) As md_clsSpostamento
        Get
            Item = CType(mcol.Item(Index), md_clsSpostamento)
        End Get
    End Property
    Public Function Count() As Object

        Count = mcol.Count()
    End Function

End Class
