''' <summary>
''' Keeps machine objects in a keyed Collection, builds each key from IdDb, Tipo and a suffix for
''' suspended collections, and keeps SommaProgressivo as the sum of the Progressivo values added.
''' Every other member walks the items by 1-based index to produce a read-only figure: distinct id
''' lists for companies and concessionaires, counts under optional id and category filters, and
''' totals of advances, refills and change. A lookup by missing key returns a new empty machine
''' instead of failing, while a lookup by a bad index throws.
''' </summary>
Public Class md_colApparecchi
    ''' <summary>
    ''' Add adds each stored item's Progressivo here and RefreshProgressivo rebuilds it from the
    ''' current items.
    ''' </summary>
    Public SommaProgressivo As Single
    Public IsChanged As Byte
    Private mcol As New Collection
    Private NextIndex As Integer
    Public Sub ResetAll()
        Dim i As Integer
        For i = 1 To Count()
            ' Calls Reset with the "Manuale" argument on each item, walking the collection from
            ' index 1 to Count.
            Item(i).Reset("Manuale")
        Next

    End Sub
    Public Function KeyExist(ByVal Key As String) As Boolean
        Dim ret As Boolean
        Try
            ' Collection.Item throws when the key is absent, so the exception is the not-found
            ' signal.
            Dim x As md_clsApparecchio = mcol.Item(Key)
            ret = True
        Catch ex As Exception
            ret = False
        End Try
        KeyExist = ret
    End Function
    Public Sub RefreshProgressivo()
        Dim i As Integer
        SommaProgressivo = 0
        For i = 1 To mcol.Count
            SommaProgressivo = SommaProgressivo + Item(i).Progressivo
        Next
    End Sub
    Public Function Add(ByVal NewObj As md_clsApparecchio) As md_clsApparecchio
        Dim Cosa As String = ""
        Try

            Cosa = " Inizio"
            ' Progressivo is captured before Refresh, so the sum below uses the value the object
            ' arrived with even if Refresh changes it.
            Dim Prog As Single = NewObj.Progressivo
            If NewObj.Progressivo > 0 Then
                Cosa = "Refresh"
                NewObj.Refresh()
            End If

            Cosa = "Creazione Key"
            ' IdDb 42 gives "A42_" followed by Tipo; the "_S" suffix lets the same machine sit in
            ' the collection once normal and once suspended.
            NewObj.Key = "A" & NewObj.IdDb & "_" & NewObj.Tipo
            If NewObj.IdIncassoSospeso > 0 Then
                NewObj.Key = NewObj.Key & "_S"
            End If
            Cosa = "Add Element"
            ' A duplicate key makes Collection.Add throw, which skips the sum update and leaves
            ' the object out of the collection.
            mcol.Add(NewObj, NewObj.Key)
            'Aggiorna Il somma progressivo 
            SommaProgressivo = SommaProgressivo + Prog
        Catch ex As Exception
            ' Cosa holds the last step reached, so the log line shows where Add failed, tagged KEY
            ' DUPLICATA when the key is already taken.
            If KeyExist(NewObj.Key) Then
                Cosa = Cosa & " KEY DUPLICATA"
            End If

            MyLocalSettings.Logger.WriteLog("Errore ADD Apparecchi: [" & NewObj.Key & "] [" & NewObj.Nome & "] " & Cosa & " " & ex.Message)
        End Try

        ' The object is returned whether or not it was stored.
        Add = NewObj

    End Function

    Public Sub Remove(ByVal Index As Integer)
        mcol.Remove(Index)
    End Sub
    ''' <summary>
    ''' 1-based, like the underlying Collection; an index outside 1 to Count throws.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Index As Integer) As md_clsApparecchio
        Get

            Item = mcol.Item(Index)

        End Get
    End Property
    Default Public ReadOnly Property Item(ByVal Key As String) As md_clsApparecchio
        Get
            Dim x As md_clsApparecchio
            Try
                x = mcol.Item(Key)
            Catch ex As Exception
                ' A missing key records an md_clsErrore built from the current Err and returns a
                ' new empty md_clsApparecchio instead of throwing.
                Dim errore As New md_clsErrore("GetApparecchio", "Apparecchio non presente", True, Err)
                errore = Nothing
                x = New md_clsApparecchio
            End Try
            Return x
        End Get
    End Property
    Public Function Count()
        Count = mcol.Count
    End Function
    Public Function SocietaID() As String
        Dim n As Integer
        Dim ret As String = ""
        'Cerca una stringa di Idsocieta senza ripetizioni
        For n = 1 To mcol.Count
            ' Wrapping both the list and the id in commas keeps id 1 from matching inside 12; ids
            ' 3, 12, 3, 0 produce ",3,12" here.
            If InStr(ret & ",", "," & Me.Item(n).IdSocieta & ",") = 0 And Me.Item(n).IdSocieta > 0 Then
                ret = ret & "," & Me.Item(n).IdSocieta
            End If
        Next n
        ' Mid from position 2 drops the leading comma, giving "3,12"; with no positive ids the
        ' result is empty.
        Return Mid(ret, 2)

    End Function
    Public Function ConcessionariID() As String
        Dim n As Integer
        Dim ret As String = ""
        'Cerca una stringa di IdConcessionario senza ripetizioni
        For n = 1 To mcol.Count
            ' Same distinct-id technique as SocietaID, applied to IdConcessionario.
            If InStr(ret & ",", "," & Me.Item(n).IdConcessionario & ",") = 0 And Me.Item(n).IdConcessionario > 0 Then
                ret = ret & "," & Me.Item(n).IdConcessionario
            End If
        Next n
        Return Mid(ret, 2)

    End Function
    Public Function Find(ByVal Id As Long, ByVal Tipo As Integer) As String
        Dim n As Integer
        ' Returns the Nome of the first item matching both id and type, or "(Nessuno)" when none
        ' matches.
        Dim ret As String = "(Nessuno)"
        For n = 1 To mcol.Count
            If Me.Item(n).IdDb = Id And Me.Item(n).Tipo = Tipo Then
                ret = Me.Item(n).Nome
                Exit For
            End If
        Next
        Return ret
    End Function
    Public Function FindByCat(ByVal Id As Long, ByVal Categoria As String) As String
        Dim n As Integer
        ' Same first-match search as Find, but matching Categoria exactly.
        Dim ret As String = "(Nessuno)"
        For n = 1 To mcol.Count
            If Me.Item(n).IdDb = Id And Me.Item(n).Categoria = Categoria Then
                ret = Me.Item(n).Nome
                Exit For
            End If
        Next
        Return ret
    End Function

    Public ReadOnly Property MacchineNonIncassate() As Integer
        Get
            Dim cnt As Integer
            Dim n As Integer
            For cnt = 1 To mcol.Count
                ' Counts machines still to be collected: each Continue For drops one that already
                ' has a Progressivo, has an automatic reading, is not nolDedicato, has a positive
                ' "N" advance or has any nonzero refill.
                If Me.Item(cnt).Progressivo > 0 Then Continue For 'Già incassata, salta
                If Me.Item(cnt).LetturaAutomatica > 0 Then Continue For
                If Me.Item(cnt).Tipo <> ndEnumCls.nolTipoEnum.nolDedicato Then Continue For 'Se non è una macchina ad Hoc salta
                If Me.Item(cnt).Acconti.Item("N").Importo > 0 Then Continue For 'Macchina effettivamente installata
                If (Me.Item(cnt).RefillSocieta + Me.Item(cnt).RefillLocale <> 0) Then Continue For
                n = n + 1
            Next
            Return n
        End Get
    End Property
    Public ReadOnly Property CountSpecial(Optional ByVal IdSocieta As Long = 0, Optional ByVal IdConcessionario As Long = 0, Optional ByVal Categoria As String = "") As Integer
        Get
            Dim n, k As Integer
            For k = 1 To mcol.Count
                ' Each filter is off at its default, 0 for the ids and "" for Categoria; Categoria
                ' matches as a substring, so "A" also counts items in category "AB".
                If (IdSocieta = 0 Or IdSocieta = Me.Item(k).IdSocieta) And (IdConcessionario = 0 Or IdConcessionario = Me.Item(k).IdConcessionario) And (InStr(Me.Item(k).Categoria, Categoria) > 0 Or Categoria = "") Then n = n + 1
            Next
            Return n
        End Get
    End Property
    Public ReadOnly Property IncassatiCount(Optional ByVal IdSocieta As Long = 0, Optional ByVal IdConcessionario As Long = 0) As Integer
        Get
            Dim n, k As Integer
            For k = 1 To mcol.Count
                ' A machine counts as collected when it has a Progressivo or an automatic reading.
                If (Me.Item(k).Progressivo > 0 Or Me.Item(k).LetturaAutomatica > 0) And (IdSocieta = 0 Or IdSocieta = Me.Item(k).IdSocieta) And (IdConcessionario = 0 Or IdConcessionario = Me.Item(k).IdConcessionario) Then n = n + 1
            Next
            Return n
        End Get
    End Property
    Public ReadOnly Property IncassatiSospesiCount(Optional ByVal IdSocieta As Long = 0, Optional ByVal IdConcessionario As Long = 0) As Integer
        Get
            Dim n, k As Integer
            For k = 1 To mcol.Count
                ' Counts items carrying a suspended collection id, under the same optional
                ' filters.
                If Me.Item(k).IdIncassoSospeso > 0 And (IdSocieta = 0 Or IdSocieta = Me.Item(k).IdSocieta) And (IdConcessionario = 0 Or IdConcessionario = Me.Item(k).IdConcessionario) Then n = n + 1
            Next
            Return n
        End Get
    End Property
    Public ReadOnly Property IncassatiSospesiFreeCount(Optional ByVal IdSocieta As Long = 0, Optional ByVal IdConcessionario As Long = 0) As Integer
        Get
            Dim n, k As Integer
            For k = 1 To mcol.Count
                ' Like IncassatiSospesiCount but only for items whose Progressivo is still 0.
                If Me.Item(k).IdIncassoSospeso > 0 And (IdSocieta = 0 Or IdSocieta = Me.Item(k).IdSocieta) And (IdConcessionario = 0 Or IdConcessionario = Me.Item(k).IdConcessionario) And Me.Item(k).Progressivo = 0 Then n = n + 1
            Next
            Return n
        End Get
    End Property
    Public ReadOnly Property TotaleAcconti(ByVal Tipo As String, Optional ByVal IdSocieta As Long = 0) As Double
        Get
            Dim n As Integer
            Dim k As Double
            For n = 1 To mcol.Count
                ' IdSocieta 0 means every item; each item's Acconti sums the given Tipo with 0 as
                ' second argument.
                If Me.Item(n).IdSocieta = IdSocieta Or IdSocieta = 0 Then
                    k = k + Me.Item(n).Acconti.Totale(Tipo, 0)
                End If
            Next
            Return k
        End Get
    End Property
    Public ReadOnly Property SaldoAcconti(Optional ByVal IdSocieta As Long = 0) As Double
        Get
            Dim n As Integer
            Dim k As Double
            For n = 1 To mcol.Count
                If Me.Item(n).IdSocieta = IdSocieta Or IdSocieta = 0 Then
                    ' The filter id itself, not the item's IdSocieta, is passed to Saldo, so with
                    ' the default 0 each item is asked for Saldo(0).
                    k = k + Me.Item(n).Acconti.Saldo(IdSocieta)
                End If
            Next
            SaldoAcconti = k
        End Get
    End Property
    Public ReadOnly Property TotaleRefillEffettuati() As Double
        Get
            Dim n As Integer
            Dim k As Double

            For n = 1 To mcol.Count
                ' Positive RefillSocieta values are summed here and negative ones in
                ' TotaleRefillRecuperati; RefillLocale enters neither total.
                If Me.Item(n).RefillSocieta > 0 Then
                    k = k + Me.Item(n).RefillSocieta
                End If
            Next
            Return k
        End Get
    End Property
    Public ReadOnly Property TotaleRefillRecuperati() As Double
        Get
            Dim n As Integer
            Dim k As Double

            For n = 1 To mcol.Count
                ' The result is zero or negative, since only negative values are summed.
                If Me.Item(n).RefillSocieta < 0 Then
                    k = k + Me.Item(n).RefillSocieta
                End If
            Next
            Return k
        End Get
    End Property

    Public Sub ClearUnused()
        Dim cnt As Integer
        ' Walks backwards so removing an item does not shift the indexes still to be visited.
        For cnt = Count() To 1 Step -1
            If Me.Item(cnt).Progressivo = 0 Then
                Me.Remove(cnt)
            End If
        Next cnt
    End Sub
    Public ReadOnly Property ChangeCambiato() As Double
        Get
            Dim n As Integer
            Dim i As Double
            For n = 1 To Count()
                ' Sums only the "I" entries of each item's change list.
                If Me.Item(n).Change.Count > 0 Then
                    i = i + Me.Item(n).Change.Totale("I")
                End If

            Next

            Return i
        End Get
    End Property
    Public ReadOnly Property AllarmeSospesi(ByVal ID As String, ByVal bComma6 As ndEnumCls.nolTipoStampa, ByVal IdConcessionario As Long) As Integer
        Get
            Dim cnt As Integer
            Dim sosp As Integer
            Dim incas As Integer
            For cnt = 1 To Me.Count
                If Me.Item(cnt).Progressivo > 0 Then
                    incas += 1
                End If
                If Me.Item(cnt).IdIncassoSospeso > 0 Then
                    sosp += 1
                End If
            Next
            ' CInt of True is -1 in Visual Basic, so this returns -1 when no item has a
            ' Progressivo yet at least one is suspended, and 0 otherwise.
            Return CInt(((incas = 0) And (sosp > 0)) = True)
        End Get
    End Property

End Class
