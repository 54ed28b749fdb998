''' <summary>
''' Keyed collection of gateways. Unlike the other collections, Add does not build the key: it uses
''' the Key already set on the object, which the loader reads from the file.
''' </summary>
Public Class md_colGateway

    Private mcol As New Collection

    Public Function Add(ByVal newObj As md_clsGateway) As md_clsGateway
        mcol.Add(newObj, newObj.Key)
        Return newObj
    End Function

    Default Public ReadOnly Property Item(ByVal vntIndexKey As Integer) As md_clsGateway
        Get
            Return CType(mcol.Item(vntIndexKey), md_clsGateway)
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal Key As String) As md_clsGateway
        Get
            Return CType(mcol.Item(Key), md_clsGateway)
        End Get
    End Property

    ''' <summary>
    ''' Returns False when the lookup throws and True otherwise.
    ''' </summary>
    Public Function KeyExist(ByVal Key As String) As Boolean
        Try
            Dim MyTest As md_clsGateway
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
