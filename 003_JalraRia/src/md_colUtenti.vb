''' <summary>
''' Users are keyed by Tipo followed by ID, so Tipo MAN with ID 0 gives MAN0.
''' </summary>
Public Class md_colUtenti

    Private mcol As New Collection

    Public Function Add(ByVal newObj As md_clsUtente)
        newObj.Key = newObj.Tipo & newObj.ID
        ' Collection throws on a key already present, so a second user with the same Tipo and ID
        ' is not added.
        mcol.Add(newObj, newObj.Key)
        Return newObj
    End Function

    Default Public ReadOnly Property Item(ByVal vntIndexKey As Integer) As md_clsUtente
        Get
            ' An Integer looks up by position, counting from 1 as Visual Basic collections do.
            Return CType(mcol.Item(vntIndexKey), md_clsUtente)
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal vntIndexKey As String) As md_clsUtente
        Get
            Return CType(mcol.Item(vntIndexKey), md_clsUtente)
        End Get
    End Property

    Public Function KeyExist(ByVal Key As String) As Boolean
        Try
            Dim MyTest As md_clsUtente
            ' A missing key makes this lookup throw, and the Catch turns that into False.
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
