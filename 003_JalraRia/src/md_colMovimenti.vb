''' <summary>
''' Keeps md_clsMovimento items in a Collection keyed by Tipo plus a counter that only grows, so
''' keys stay unique after removals; adding P then S gives "P1" and "S2". Index is the 1-based
''' position, and Remove renumbers it. KeyExist reports presence by catching the failed lookup.
''' Totale with a type sums that type's amounts. With no type it nets them: P adds, U subtracts, and
''' V and S subtract only when IdLocale is 0. TotaleLocale filters by IdLocale and an optional type,
''' then subtracts V, P and S and adds U.
''' </summary>
Public Class md_colMovimenti
    Private mcol As Collection
    Private NextIndex As Integer

    Public Sub New()
        mcol = New Collection()
    End Sub

    Public Function Add(ByVal Progressivo As Long, ByVal Tipo As String) As md_clsMovimento

        Dim objNewMember As md_clsMovimento
        objNewMember = New md_clsMovimento()

        objNewMember.Progressivo = Progressivo
        objNewMember.Tipo = Tipo
        NextIndex = NextIndex + 1
        objNewMember.Key = Tipo & NextIndex

        objNewMember.Index = mcol.Count + 1

        mcol.Add(objNewMember, objNewMember.Key)


        'return the object created
        Add = objNewMember

    End Function
    Public Function Add(ByVal newObj As md_clsMovimento) As md_clsMovimento
        NextIndex = NextIndex + 1
        newObj.Key = newObj.Tipo & NextIndex

        newObj.Index = mcol.Count + 1

        mcol.Add(newObj, newObj.Key)
        Add = newObj
    End Function

    Public Sub Remove(ByVal Key As String)
        Dim i As Integer
        mcol.Remove(Key)
        For i = 1 To mcol.Count
            Me(i).Index = i
        Next
    End Sub

    Public Function KeyExist(ByVal Key As String) As Boolean
        Dim obj As md_clsMovimento
        Try
            'non è necessario castare ma lo faccio per non avere una variabile inusata
            obj = mcol.Item(Key)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    Default Public ReadOnly Property Item(ByVal Key As String) As md_clsMovimento
        Get
            Item = mcol.Item(Key)
        End Get
    End Property
    Default Public ReadOnly Property Item(ByVal Index As Integer) As md_clsMovimento
        Get
            Item = mcol.Item(Index)
        End Get
    End Property
    Public Function Count() As Object

        Count = mcol.Count()
    End Function

    Public ReadOnly Property CountTipo(ByVal Tipo As String) As Integer
        Get
            Dim i As Integer
            For i = 1 To mcol.Count()
                If Me(i).Tipo = Tipo Then
                    CountTipo = CountTipo + 1
                End If
            Next
        End Get
    End Property
    Public ReadOnly Property Totale(Optional ByVal Tipo As String = "") As Double
        Get
            Dim oMov As md_clsMovimento
            Totale = 0
            For Each oMov In mcol
                If oMov.Tipo = Tipo Then Totale = Totale + oMov.Importo
                If Tipo = "" Then
                    Select Case oMov.Tipo
                        Case "U"
                            Totale = Totale - oMov.Importo
                        Case "V", "S"
                            If oMov.IdLocale = 0 Then Totale = Totale - oMov.Importo
                        Case "P"
                            Totale = Totale + oMov.Importo
                    End Select
                End If
            Next
        End Get
    End Property
    Public ReadOnly Property TotaleLocale(ByVal IdLocale As Long, Optional ByVal Tipo As String = "") As Double
        Get
            Dim oMov As md_clsMovimento
            For Each oMov In mcol
                If oMov.IdLocale = IdLocale And (Tipo = oMov.Tipo Or Tipo = "") Then
                    Select Case oMov.Tipo
                        Case "V", "P"
                            'anticipo del locale = movimento negativo
                            TotaleLocale = TotaleLocale - oMov.Importo
                        Case "S"
                            TotaleLocale = TotaleLocale - oMov.Importo
                        Case "U"
                            TotaleLocale = TotaleLocale + oMov.Importo
                    End Select
                End If
            Next
        End Get
    End Property

End Class
