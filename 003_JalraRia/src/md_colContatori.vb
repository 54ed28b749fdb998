''' <summary>
''' Holds meters keyed by their Tipo code, so each code appears once. The first Add overload returns
''' the meter already stored under that code instead of adding a duplicate, while the second lets
''' Collection.Add throw on one. Item by key returns a blank, unstored meter for an unknown code.
''' Saldo, CountTipo and ContatoriUtilizzabili select meters by substring of Tipo.
''' </summary>
Public Class md_colContatori
    Private mcol As New Collection


    Public Function Add(ByVal Tipo As String, ByVal cnOld As Single, ByVal cnNew As Single, ByVal Prezzo As Double) As Object
        ' create a new object
        Dim objnewmember As New md_clsContatore
        With objnewmember
            .Tipo = Tipo
            .cnOld = cnOld
            .cnNew = cnNew
            .Prezzo = Prezzo
            ' When the code already exists, the values just set on the new object are discarded
            ' and the stored meter is returned unchanged.
            If Not KeyExist(Tipo) Then


                ' set the properties passed into the method
                objnewmember.Key = Tipo
                ' Index records the position at insertion; Remove does not renumber the rest.
                objnewmember.Index = mcol.Count + 1
                mcol.Add(objnewmember, objnewmember.Key)

                ' return the object created
                Add = objnewmember
                objnewmember = Nothing
            Else
                Add = Me.Item(Tipo)
            End If

        End With

    End Function
    Public Function Add(ByVal NewObj As md_clsContatore) As Object

        ' set the properties passed into the method
        NewObj.Key = NewObj.Tipo
        NewObj.Index = mcol.Count + 1
        mcol.Add(NewObj, NewObj.Key)

        ' return the object created
        Add = NewObj

    End Function

    Public Sub Remove(ByVal Key As String)
        mcol.Remove(Key)
    End Sub
    Public Sub Clear()
        ' Replaces the collection with a new empty one rather than removing items one by one.
        mcol = New Collection
    End Sub
    Public Function KeyExist(ByVal Key As String) As Boolean
        Dim ret As Boolean
        Try
            Dim x As md_clsContatore = mcol.Item(Key)
            ret = True
        Catch ex As Exception
            ret = False
        End Try
        KeyExist = ret
    End Function
    Default Public ReadOnly Property Item(ByVal Key As String) As md_clsContatore
        Get
            If KeyExist(Key) Then
                Item = mcol.Item(Key)
            Else
                ' The blank meter is not stored; its Valore and Parziale are 0 because its cnNew
                ' is 0.
                Item = New md_clsContatore
            End If

        End Get
    End Property
    Default Public ReadOnly Property Item(ByVal Index As Integer) As md_clsContatore
        Get
            Item = mcol.Item(Index)
        End Get
    End Property

    Public ReadOnly Property Saldo(ByVal Tipo As String) As Double
        Get
            Dim n As Integer
            Dim tot As Double = 0
            For n = 1 To Count()
                ' Substring match: Tipo "C" sums every meter whose code contains C, such as "C1"
                ' and "C2".
                If InStr(Me.Item(n).Tipo, Tipo) > 0 Then
                    tot = tot + Me.Item(n).Valore
                End If
            Next
            Return tot
        End Get
    End Property
    Public ReadOnly Property ContatoriUtilizzabili() As Byte
        Get
            Dim n As Integer
            Dim ret As Byte = 1
            For n = 1 To Count()
                ' Returns 0 as soon as any meter whose code contains C is unread (cnNew 0) or has
                ' cnNew below cnOld; with no such meters it stays 1.
                If InStr(Me.Item(n).Tipo, "C") > 0 Then
                    If Me.Item(n).cnNew = 0 Or Not Me.Item(n).Coerente Then
                        ret = 0
                        Exit For
                    End If
                End If
            Next

            ContatoriUtilizzabili = ret
        End Get
    End Property
    Public ReadOnly Property CountTipo(ByVal Tipo As String) As Integer
        Get
            Dim n As Integer
            Dim ret As Integer

            For n = 1 To Count()
                ' Same substring rule as Saldo, so a short code also counts longer codes that
                ' contain it.
                If InStr(Me.Item(n).Tipo, Tipo) > 0 Then
                    ret = ret + 1
                End If
            Next
            CountTipo = ret
        End Get
    End Property
    Public Function Count()
        Count = mcol.Count
    End Function


End Class
