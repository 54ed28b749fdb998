''' <summary>
''' Keyed collection of local profiles, each stored under "P" plus the profile id. Both indexers
''' return a default profile instead of throwing on a miss.
''' </summary>
Public Class md_colProfiliLocale

    Private mcol As New Collection

    ''' <summary>
    ''' CType throws for a non-numeric ID. The key uses ID exactly as passed, so "07" gives key
    ''' "P07" and IdProfilo 7, while the other overload would store that profile as "P7".
    ''' </summary>
    Public Overloads Function Add(ByVal ID As String, ByVal Descrizione As String) As md_clsProfiloLocale
        Dim newObj As New md_clsProfiloLocale
        newObj.Key = "P" & ID
        newObj.IdProfilo = CType(ID, Long)
        newObj.Descrizione = Descrizione
        mcol.Add(newObj, newObj.Key)
        Return newObj
    End Function

    Public Overloads Function Add(ByVal newObj As md_clsProfiloLocale) As md_clsProfiloLocale
        ' The key is built from the numeric IdProfilo; for example, 4 gives "P4".
        newObj.Key = "P" & newObj.IdProfilo
        mcol.Add(newObj, newObj.Key)
        Return newObj
    End Function

    ''' <summary>
    ''' An out-of-range position returns a new profile with the constructor defaults, with no
    ''' exception and no log entry.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal vntIndexKey As Integer) As md_clsProfiloLocale

        Get
            Dim MyReturn As md_clsProfiloLocale
            Try
                MyReturn = CType(mcol.Item(vntIndexKey), md_clsProfiloLocale)
            Catch ex As Exception
                MyReturn = New md_clsProfiloLocale
            End Try
            Return MyReturn
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal vntIndexKey As String) As md_clsProfiloLocale
        Get
            Dim MyReturn As md_clsProfiloLocale
            Try
                MyReturn = CType(mcol.Item(vntIndexKey), md_clsProfiloLocale)
            Catch ex As Exception
                ' An unknown key also returns a new default profile silently.
                MyReturn = New md_clsProfiloLocale
            End Try
            Return MyReturn
        End Get
    End Property

    Public Function Count()
        Return mcol.Count
    End Function

End Class
