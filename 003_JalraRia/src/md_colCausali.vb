''' <summary>
''' Keyed collection of causali, each stored under its Tipo followed by its id; for example, Tipo
''' "V" with id 3 gives key "V3".
''' </summary>
Public Class md_colCausali

    Private mcol As New Collection

    Public Function Add(ByVal newObj As md_clsCausale)
        newObj.Key = newObj.Tipo & newObj.IdCausale
        mcol.Add(newObj, newObj.Key)
        Return newObj
    End Function

    Default Public ReadOnly Property Item(ByVal Index As Integer) As md_clsCausale
        Get
            Return CType(mcol.Item(Index), md_clsCausale)
        End Get
    End Property

    ''' <summary>
    ''' Throws when the key is missing.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Key As String) As md_clsCausale
        Get
            Return CType(mcol.Item(Key), md_clsCausale)
        End Get
    End Property

    Public Function Count()
        Return mcol.Count
    End Function

    ''' <summary>
    ''' Scans every item by 1-based position and counts those whose Tipo equals sTipo. Returns 0
    ''' when none match or the collection is empty.
    ''' </summary>
    Public Function CountTipo(ByVal sTipo As String)
        Dim Index As Integer
        Dim rVal As Integer
        For Index = 1 To mcol.Count
            If Me.Item(Index).Tipo = sTipo Then
                rVal = rVal + 1
            End If
        Next
        Return rVal
    End Function

    ''' <summary>
    ''' Linear search for the first item matching both the id and the Tipo. Returns its Descrizione,
    ''' or "(Nessuno)" when nothing matches or the collection is empty.
    ''' </summary>
    Public Function Find(ByVal Id As Long, ByVal sTipo As String) As String
        Dim Index As Integer
        Dim rVal As String
        rVal = "(Nessuno)"
        For Index = 1 To mcol.Count
            If Me.Item(Index).IdCausale = Id And Me.Item(Index).Tipo = sTipo Then
                rVal = Me.Item(Index).Descrizione
                Exit For
            End If
        Next
        Return rVal
    End Function


End Class
