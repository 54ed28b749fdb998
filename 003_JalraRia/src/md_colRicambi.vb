''' <summary>
''' Keeps spare parts in insertion order without keys, so the same Codice may appear more than once
''' and items are reached only by 1-based index. Removing by index shifts later items down one
''' place.
''' </summary>
Public Class md_colRicambi
    Private mcol As New Collection

    Public Function Add(ByVal Codice As String) As md_clsRicambio
        Dim objnewmember As New md_clsRicambio
        objnewmember.Codice = Codice
        mcol.Add(objnewmember)
        Add = objnewmember
        objnewmember = Nothing
    End Function
    Public Function Add(ByVal newObj As md_clsRicambio) As md_clsRicambio
        mcol.Add(newObj)
        Add = newObj
    End Function
    Public Sub Remove(ByVal Index As Integer)
        mcol.Remove(Index)
    End Sub
    Default Public ReadOnly Property Item(ByVal Index As Integer) As md_clsRicambio
        Get
            Item = mcol.Item(Index)
        End Get
    End Property
    Public Function Count()
        Count = mcol.Count
    End Function

End Class
