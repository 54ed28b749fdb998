''' <summary>
''' Stores spare-part movements in a VB Collection keyed M1, M2 and so on. The counter only grows,
''' so a removed key is not handed out again. The parameterless Add creates a default movement,
''' while the other overload rekeys a given one.
''' </summary>
Public Class md_colRicambioMovimenti
    Private mcol As New Collection
    Private NextIndex As Integer

    Public Function Add() As md_clsRicambioMovimento
        Dim lRicambioMovimento As New md_clsRicambioMovimento
        NextIndex = NextIndex + 1
        lRicambioMovimento.Key = "M" & CStr(NextIndex)
        mcol.Add(lRicambioMovimento, lRicambioMovimento.Key)
        Return lRicambioMovimento
    End Function

    Public Function Add(ByVal newObj As md_clsRicambioMovimento) As md_clsRicambioMovimento
        NextIndex = NextIndex + 1
        newObj.Key = "M" & CStr(NextIndex)
        mcol.Add(newObj, newObj.Key)
        Return newObj
    End Function

    Public Sub Remove(ByVal Key As String)
        mcol.Remove(Key)
    End Sub

    ''' <summary>
    ''' Reports whether Key is stored by trying the lookup and catching the exception that a missing
    ''' key raises.
    ''' </summary>
    Public Function KeyExist(ByVal Key As String) As Boolean
        Try
            Dim appo As md_clsRicambioMovimento = mcol.Item(Key)
            Return True
        Catch
            Return False
        End Try
    End Function

    Default Public ReadOnly Property Item(ByVal Key As String) As md_clsRicambioMovimento
        Get
            Return mcol.Item(Key)
        End Get
    End Property

    ''' <summary>
    ''' Index is 1-based, as in the VB Collection.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Index As Integer) As md_clsRicambioMovimento
        Get
            Return mcol.Item(Index)
        End Get
    End Property

    Public Function Count() As Object
        Return mcol.Count()
    End Function
End Class
