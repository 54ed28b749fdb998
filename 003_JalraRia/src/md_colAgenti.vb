''' <summary>
''' Keyed collection of agents, each stored under "A" plus the agent id. String lookups never throw:
''' a missing key returns a new blank agent.
''' </summary>
Public Class md_colAgenti

    Private mcol As New Collection

    Public Function Add(ByVal newObj As md_clsAgente)
        newObj.Key = "A" & newObj.IdAgente
        mcol.Add(newObj, newObj.Key)
        Return newObj
    End Function

    ''' <summary>
    ''' Position lookup is 1-based and throws when the position is out of range.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal vntIndexKey As Integer) As md_clsAgente

        Get
            Return CType(mcol.Item(vntIndexKey), md_clsAgente)
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal vntIndexKey As String) As md_clsAgente

        Get
            Dim agTemp As md_clsAgente
            Try
                agTemp = CType(mcol.Item(vntIndexKey), md_clsAgente)
            Catch ex As Exception
                agTemp = New md_clsAgente
                ' A missing "A0" returns the blank agent without a log entry; any other missing
                ' key is logged.
                If vntIndexKey <> "A0" Then
                    MyLocalSettings.Logger.WriteLog("Errore, Agente non trovato " & vntIndexKey)
                End If
            End Try
            Return agTemp
        End Get

    End Property


    Public Function Count()
        Return mcol.Count
    End Function

End Class
