''' <summary>
''' Keyed collection of concessionari, each stored under "C" plus the id.
''' </summary>
Public Class md_colConcessionari

    Private mcol As New Collection

    Public Function Add(ByVal newObj As md_clsConcessionario)
        newObj.Key = "C" & newObj.IdConcessionario
        mcol.Add(newObj, newObj.Key)
        Return newObj
    End Function

    ''' <summary>
    ''' Position lookup is 1-based and throws when the position is out of range.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Index As Integer) As md_clsConcessionario
        Get
            Return CType(mcol.Item(Index), md_clsConcessionario)
        End Get
    End Property

    ''' <summary>
    ''' A missing key yields a new blank concessionario with no log entry, so a caller sees an empty
    ''' object rather than an error.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Key As String) As md_clsConcessionario
        Get
            Dim MyReturn As md_clsConcessionario
            Try
                MyReturn = CType(mcol.Item(Key), md_clsConcessionario)
            Catch ex As Exception
                MyReturn = New md_clsConcessionario
            End Try
            Return MyReturn
        End Get
    End Property

    Public Function Count()
        Return mcol.Count
    End Function

End Class
