''' <summary>
''' Keyed collection of giri, each stored under "G" plus its ID. It can also report which giri are
''' flagged as loaded.
''' </summary>
Public Class md_colGiri

    Private mcol As New Collection

    Public Function Add(ByVal newObj As md_clsGiro) As md_clsGiro
        ' For example, ID "5" gives key "G5"; adding a second giro with the same ID throws.
        newObj.Key = "G" & newObj.ID
        mcol.Add(newObj, newObj.Key)
        Return newObj
    End Function

    Default Public ReadOnly Property Item(ByVal vntIndexKey As Integer) As md_clsGiro
        Get
            Return CType(mcol.Item(vntIndexKey), md_clsGiro)
        End Get
    End Property


    ''' <summary>
    ''' Throws when the key is missing; KeyExist can be checked first.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Key As String) As md_clsGiro
        Get
            Return CType(mcol.Item(Key), md_clsGiro)
        End Get
    End Property

    Public Function KeyExist(ByVal Key As String) As Boolean
        Try
            Dim MyTest As md_clsGiro
            MyTest = mcol.Item(Key)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns the comma-separated IDs of the giri whose Loaded is True, in collection order. With
    ''' IDs 3 and 7 loaded, the loop builds ",3,7" and Mid drops the leading comma to give "3,7".
    ''' With none loaded, the result is an empty string.
    ''' </summary>
    Public ReadOnly Property GiriSelezionati() As String
        Get
            Dim Index As Integer
            Dim sRet As String = ""
            For Index = 1 To Count()
                If Me.Item(Index).Loaded = True Then
                    sRet = sRet & "," & Me.Item(Index).ID
                End If
            Next
            Return Mid(sRet, 2)
        End Get
    End Property

    Public Function Count()
        Return mcol.Count
    End Function

End Class
