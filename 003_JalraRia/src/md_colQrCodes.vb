''' <summary>
''' Stores QR codes in a VB Collection under keys built from Tipo, Identificativo and a running
''' counter. Items can be read by key or by 1-based position.
''' </summary>
Public Class md_colQrCodes
    Private mcol As New Collection
    Private nextItem As Integer

    Public Function Add(ByVal Identificativo As String, ByVal Tipo As String) As md_clsQrCode
        Dim lQrCode As New md_clsQrCode
        lQrCode.Identificativo = Identificativo
        lQrCode.Tipo = Tipo
        nextItem = nextItem + 1
        ' For Tipo QR1, Identificativo A7 and a third insert, the key is QR1A7_3. The counter
        ' keeps keys unique even for repeated codes, and the key does not follow later changes to
        ' Tipo.
        lQrCode.Key = lQrCode.Tipo & lQrCode.Identificativo & "_" & CStr(nextItem)
        mcol.Add(lQrCode, lQrCode.Key)
        Return lQrCode
    End Function

    ''' <summary>
    ''' Overwrites any Key the object already had.
    ''' </summary>
    Public Function Add(ByVal newObj As md_clsQrCode) As md_clsQrCode
        nextItem = nextItem + 1
        newObj.Key = (newObj.Tipo & newObj.Identificativo & "_" & CStr(nextItem))
        mcol.Add(newObj, newObj.Key)
        Return newObj
    End Function

    Public Sub Remove(ByVal Key As String)
        mcol.Remove(Key)
    End Sub

    ''' <summary>
    ''' A missing key makes the Collection lookup throw, and that exception is turned into False.
    ''' </summary>
    Public Function KeyExist(ByVal Key As String) As Boolean
        Try
            Dim appo As md_clsQrCode = mcol.Item(Key)
            Return True
        Catch
            Return False
        End Try
    End Function

    Default Public ReadOnly Property Item(ByVal Key As String) As md_clsQrCode
        Get
            Return mcol.Item(Key)
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal Index As Integer) As md_clsQrCode
        Get
            Return mcol.Item(Index)
        End Get
    End Property

    Public Function Count() As Object
        Return mcol.Count()
    End Function
End Class
