''' <summary>
''' Keyed collection of companies, each stored under "S" plus IdSocieta; for example, id 2 gives
''' "S2".
''' </summary>
Public Class md_colSocieta

    Private mcol As New Collection

    Public Function Add(ByVal newObj As md_clsSocieta)
        newObj.Key = "S" & newObj.IdSocieta
        mcol.Add(newObj, newObj.Key)
        Return newObj
    End Function

    ''' <summary>
    ''' Position lookup is 1-based and throws when the position is out of range.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal vntIndexKey As Integer) As md_clsSocieta
        Get
            Return CType(mcol.Item(vntIndexKey), md_clsSocieta)
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal vntIndexKey As String) As md_clsSocieta
        Get
            Dim agTemp As md_clsSocieta
            Try
                agTemp = CType(mcol.Item(vntIndexKey), md_clsSocieta)
            Catch ex As Exception
                ' Every miss returns a new blank company and is logged. Unlike the agent lookup,
                ' no key is exempt from logging.
                agTemp = New md_clsSocieta
                MyLocalSettings.Logger.WriteLog("Errore, Società non trovata " & vntIndexKey)
            End Try
            Return agTemp
        End Get
    End Property

    Public Function Count()
        Return mcol.Count
    End Function

End Class
