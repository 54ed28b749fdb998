''' <summary>
''' Keyed collection of associati, each stored under "A" plus the id; for example, id 9 gives "A9".
''' A string lookup on a missing key returns a new blank associato instead of throwing.
''' </summary>
Public Class md_colAssociati

    Private mcol As New Collection

    Public Function Add(ByVal newObj As md_clsAssociato)
        newObj.Key = "A" & newObj.IdAssociato
        mcol.Add(newObj, newObj.Key)
        Return newObj
    End Function

    ''' <summary>
    ''' Position lookup is 1-based and throws when the position is out of range.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal vntIndexKey As Integer) As md_clsAssociato

        Get
            Return CType(mcol.Item(vntIndexKey), md_clsAssociato)
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal vntIndexKey As String) As md_clsAssociato
        Get
            Dim agTemp As md_clsAssociato
            Try
                agTemp = CType(mcol.Item(vntIndexKey), md_clsAssociato)
            Catch ex As Exception
                agTemp = New md_clsAssociato
                ' Only a miss on a key other than "A0" is written to the log.
                If vntIndexKey <> "A0" Then
                    MyLocalSettings.Logger.WriteLog("Errore, Associato non trovato " & vntIndexKey)
                End If
            End Try
            Return agTemp
        End Get
    End Property

    Public Function Count()
        Return mcol.Count
    End Function

End Class
