''' <summary>
''' Holds change movements keyed by Tipo plus Taglio, so each kind and denomination pair appears at
''' most once, and adding a second one makes Collection.Add throw. Each entry's Index mirrors its
''' 1-based position and Remove renumbers after deleting. Totale sums amounts for one kind or nets
''' "I" against everything else. DoMovimento puts a single amount on the coin entry "I_MG" and the
''' banknote entry "R_BG", creating either one when it is absent.
''' </summary>
Public Class md_colChange
    Private mcol As New Collection

    Public Function Add(ByVal Taglio As String, ByVal Importo As Double, ByVal Tipo As String) As md_clsChange
        ' create a new object
        Dim objnewmember As New md_clsChange
        With objnewmember
            .Taglio = Taglio
            .Importo = Importo
            .Tipo = Tipo
            .CreateKey()
        End With

        ' set the properties passed into the method
        objnewmember.Index = mcol.Count + 1
        mcol.Add(objnewmember, objnewmember.Key)

        ' return the object created
        Add = objnewmember
        objnewmember = Nothing

    End Function
    Public Function Add(ByVal newObj As md_clsChange) As md_clsChange

        ' set the properties passed into the method
        newObj.CreateKey()
        newObj.Index = mcol.Count + 1

        mcol.Add(newObj, newObj.Key)

        ' return the object created
        Add = newObj

    End Function
    Public Sub Remove(ByVal Key As String)
        mcol.Remove(Key)
        'Aggiorna indici 
        Dim cnt As Integer
        ' Removing shifts later items down one place, so every Index is rewritten to match its new
        ' position.
        For cnt = 1 To mcol.Count
            Me.Item(cnt).Index = cnt
        Next cnt
    End Sub
    Public Function KeyExist(ByVal Key As String) As Boolean
        Dim ret As Boolean
        Try
            Dim x As md_clsChange = mcol.Item(Key)
            ret = True
        Catch ex As Exception
            ret = False
        End Try
        KeyExist = ret
    End Function
    Default Public ReadOnly Property Item(ByVal Key As String) As md_clsChange
        Get
            Item = mcol.Item(Key)
        End Get
    End Property
    Default Public ReadOnly Property Item(ByVal Index As Integer) As md_clsChange
        Get

            Item = mcol.Item(Index)

        End Get
    End Property
    Public Function Count()
        Count = mcol.Count
    End Function
    Public ReadOnly Property Totale(Optional ByVal Tipo As String = "") As Double
        Get
            Dim n As Integer
            Dim tot As Double = 0
            For n = 1 To Count()
                If Me.Item(n).Tipo = Tipo Then
                    tot = tot + Me.Item(n).Importo
                End If
                ' With Tipo empty, "I" amounts are added and every other kind subtracted: I 100
                ' and R 30 give 70.
                If Tipo = "" Then
                    If Me.Item(n).Tipo = "I" Then
                        tot = tot + Me.Item(n).Importo
                    Else
                        tot = tot - Me.Item(n).Importo
                    End If
                End If
            Next
            Return tot
        End Get
    End Property
    Public Sub CheckTagli()
        Dim obj As md_clsChange
        For Each obj In mcol

            ' Only Taglio changes here; Key keeps the value built when the entry was added.
            If obj.Tipo = "I" And obj.Taglio = "" Then obj.Taglio = "Monete"
            If obj.Tipo = "R" And obj.Taglio = "" Then obj.Taglio = "Banconote"

        Next
    End Sub
    Public Sub DoMovimento(ByVal ImportoComplessivo As Double)
        'Cerca di automatizzare tutto in sintesi
        Dim Fdone, Rdone As Boolean
        Dim obj As md_clsChange
        For Each obj In mcol
            ' Any existing "I"/"MG" and "R"/"BG" entry receives the full amount: 250 gives both
            ' 250, netting 0 in Totale() when no other entries exist.
            If obj.Tipo = "I" And obj.Taglio = "MG" Then
                'Metti tutto lì
                obj.Importo = ImportoComplessivo
                Fdone = True
            End If
            If obj.Tipo = "R" And obj.Taglio = "BG" Then
                obj.Importo = ImportoComplessivo
                'Metti tutto lì
                Rdone = True
            End If
        Next
        ' Missing entries are created through Add, so they get keys "I_MG" and "R_BG" and the next
        ' positions.
        If Fdone = False Then
            Me.Add("MG", ImportoComplessivo, "I")
        End If
        If Rdone = False Then
            Me.Add("BG", ImportoComplessivo, "R")
        End If


    End Sub
End Class
