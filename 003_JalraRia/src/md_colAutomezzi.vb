''' <summary>
''' Keyed collection of vehicles, each stored under "A" plus Id; for example, Id 12 gives "A12".
''' Unlike the agent lookup, the string indexer throws on an unknown key.
''' </summary>
Public Class md_colAutomezzi

    Private mcol As New Collection

    Public Function Add(ByVal newObj As md_clsAutomezzo)
        newObj.Key = "A" & newObj.Id
        mcol.Add(newObj, newObj.Key)
        Return newObj
    End Function

    Default Public ReadOnly Property Item(ByVal vntIndexKey As Integer) As md_clsAutomezzo
        Get
            Return CType(mcol.Item(vntIndexKey), md_clsAutomezzo)
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal vntIndexKey As String) As md_clsAutomezzo
        Get
            Return CType(mcol.Item(vntIndexKey), md_clsAutomezzo)
        End Get
    End Property

    ''' <summary>
    ''' Tests a key by attempting the lookup and treating any exception as absence, so it can be
    ''' used before the throwing indexer.
    ''' </summary>
    Public Function KeyExist(ByVal Key As String) As Boolean
        Try
            Dim MyTest As md_clsAutomezzo
            MyTest = mcol.Item(Key)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function


    Public Function Count()
        Return mcol.Count
    End Function

End Class
