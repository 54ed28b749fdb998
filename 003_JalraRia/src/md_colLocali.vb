''' <summary>
''' Keyed collections here are built on the VB Collection and hold locali, locale list items,
''' sconti, acconti, authorization codes and legge stabilità entries, plus the classes for a single
''' sconto, sospeso or list item; each collection wraps a private Collection behind Add, Remove,
''' KeyExist, Count and key or 1-based index accessors. Keys are strings built from ids or type
''' codes ("L" &amp; IdDb, or Tipo with suffixes), and the Collection rejects a duplicate key with
''' an error. Several collections keep running sums beside the Collection that Add updates and
''' RefreshProgressivo or Add recompute. BuildTotali turns the locali held here into a fresh
''' TotaleCol of named totals.
''' </summary>
Public Class md_colLocali
    ''' <summary>
    ''' Positions in this Collection are 1-based; each locale's Index field is kept equal to its
    ''' position by Add and Remove.
    ''' </summary>
    Private mcol As New Collection
    ''' <summary>
    ''' Holds the totals from the last BuildTotali call; before any call it is an empty TotaleCol.
    ''' </summary>
    Public Totali As New TotaleCol
    ''' <summary>
    ''' Named totals keyed by a short code such as "TINC"; a second Add with the same Key raises the
    ''' Collection's duplicate-key error.
    ''' </summary>
    Public Class TotaleCol
        Private mcol As New Collection
        Public Function Add(ByVal Key As String, ByVal Etichetta As String) As TotaleCls
            Dim newObj As New TotaleCls
            newObj.Key = Key
            newObj.Etichetta = Etichetta
            mcol.Add(newObj, newObj.Key)
            Return newObj
        End Function
        ''' <summary>
        ''' A key that is not present makes the Collection raise an error rather than return
        ''' Nothing.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal Key As String) As TotaleCls
            Get
                Return mcol(Key)
            End Get
        End Property
        Default Public ReadOnly Property Item(ByVal Index As Integer) As TotaleCls
            Get
                Return mcol(Index)
            End Get
        End Property
        Public Function Count()
            Return mcol.Count
        End Function
    End Class

    ''' <summary>
    ''' Importo starts at 0 and changes only through AddImporto, so a total is the plain sum of
    ''' every value passed in.
    ''' </summary>
    Public Class TotaleCls
        Public Key As String
        Public Etichetta As String
        Public Importo As Double
        Public Sub AddImporto(ByVal mValue As Double)
            Importo = Importo + mValue
        End Sub
    End Class

    ''' <summary>
    ''' The key is "L" plus the id, e.g. IdDb 42 gives "L42"; Index is set before the insert to the
    ''' position the item will take.
    ''' </summary>
    Public Function Add(ByVal IdDb As Long) As md_clsLocale
        Dim newObj As New md_clsLocale
        newObj.IdDb = IdDb
        newObj.Index = mcol.Count + 1
        mcol.Add(newObj, "L" & IdDb)
        Return newObj
    End Function
    ''' <summary>
    ''' The caller must already have set newObj.Key; any Index it carried is overwritten with its
    ''' new 1-based position.
    ''' </summary>
    Public Function Add(ByVal newObj As md_clsLocale) As md_clsLocale
        newObj.Index = mcol.Count + 1
        mcol.Add(newObj, newObj.Key)
        Return newObj
    End Function

    ''' <summary>
    ''' After the removal every remaining locale is renumbered, e.g. removing the second of three
    ''' gives the old third Index 2, so Index stays usable with Item(Index).
    ''' </summary>
    Public Sub Remove(ByVal Key As String)
        Dim idx As Integer
        mcol.Remove(Key)

        For idx = 1 To mcol.Count
            Me.Item(idx).Index = idx
        Next

    End Sub

    Default Public ReadOnly Property Item(ByVal Key As String) As md_clsLocale
        Get
            Return mcol(Key)
        End Get
    End Property
    Default Public ReadOnly Property Item(ByVal Index As Integer) As md_clsLocale
        Get
            Return mcol(Index)
        End Get

    End Property
    ''' <summary>
    ''' Existence is tested by reading the key and catching the error raised when it is missing; the
    ''' fetched object is not used.
    ''' </summary>
    Public Function KeyExist(ByVal Key As String) As Boolean
        Dim FakeObj As md_clsLocale
        Dim FakeRes As Boolean
        Try
            FakeObj = CType(mcol.Item(Key), md_clsLocale)
            FakeRes = True
        Catch FakeEx As Exception
            FakeRes = False
        End Try

        Return FakeRes
    End Function

    Public Function Count()
        Return mcol.Count
    End Function
    ''' <summary>
    ''' Counts locali whose StatoAttivita is not empty; the empty first branch skips the others.
    ''' </summary>
    Public Function CountIncasso()
        Dim idx As Integer
        Dim FakeElaborati As Integer
        For idx = 1 To Me.Count
            If Me.Item(idx).StatoAttivita = "" Then

            Else
                FakeElaborati = FakeElaborati + 1
            End If
        Next

        Return FakeElaborati

    End Function

    ''' <summary>
    ''' Marks every locale with ToSend = 1, which BuildTotali(True) and CheckSend then read.
    ''' </summary>
    Public Sub SetSend()
        Dim idx As Integer
        For idx = 1 To mcol.Count
            Me.Item(idx).ToSend = 1
        Next

    End Sub

    ''' <summary>
    ''' Starts as True, so an empty collection, or a SENTOB setting of 0, passes without checking
    ''' any locale.
    ''' </summary>
    Public Function CheckSend() As Boolean
        Dim idx As Integer

        CheckSend = True

        If MAIN_GetSetting("SENTOB") = 0 Then Exit Function

        ' Stops at the first locale that has a DataIncasso but ToSend 0, shows its Nome in a
        ' message box and returns False; later locali are not checked.
        For idx = 1 To Me.Count
            If Me.Item(idx).DataIncasso <> "" And Me.Item(idx).ToSend = 0 Then
                CheckSend = False
                MsgBox("Inviare locale: " & Me.Item(idx).Nome)
                Exit For
            End If

        Next
    End Function

    ''' <summary>
    ''' Rebuilds Totali from scratch so repeated calls do not add the same amounts twice; with
    ''' JustToSend True only locali marked ToSend = 1 are summed.
    ''' </summary>
    Public Sub BuildTotali(ByVal JustToSend As Boolean)
        Dim idx As Integer

        Totali = New TotaleCol

        ' Every code must be registered before the loop, because Item by key on a missing code
        ' raises an error inside AddImporto's caller.
        Totali.Add("TINC", "Incasso Totale")
        Totali.Add("TSOC", "Parte Societa")
        Totali.Add("TLOC", "Parte Locale")
        Totali.Add("TPREU", "Preu")
        Totali.Add("TRETE", "Rete")
        Totali.Add("TAAMS", "AAMS")
        Totali.Add("TTASSE", "Tasse")
        Totali.Add("TESA", "Totale Esattore")

        Totali.Add("BONI", "Bonifici")

        Totali.Add("TENT", "Entrate")
        Totali.Add("TUSC", "Uscite")

        Totali.Add("TACC", "Saldo Acconti")
        Totali.Add("TREF", "Saldo Refill")

        Totali.Add("ACCN", "Acconti Nuovi")
        Totali.Add("ACCU", "Acconti Utilizzati")

        Totali.Add("SOSP", "Sospesi")
        Totali.Add("RIEN", "Rientri")
        Totali.Add("SCON", "Sconti")

        Totali.Add("TREFE", "Refill Effettuati")
        Totali.Add("TREFR", "Refill Recuperati")

        Totali.Add("NAPPA", "Apparecchi Tot")
        Totali.Add("NAPIN", "Apparecchi Incassati")
        Totali.Add("IMPAS", "Assegni")
        Totali.Add("IMPSE", "Sede")


        ' A locale counts only when StatoAttivita is not empty and either it is marked to send or
        ' JustToSend is False; e.g. ToSend 0 with JustToSend True skips it.
        For idx = 1 To Me.Count
            If (Me(idx).ToSend = 1 Or JustToSend = False) And Me.Item(idx).StatoAttivita <> "" Then

                ' New and used acconti add the locale-level total for type "N" or "U" to the total
                ' kept by its Apparecchi.
                Totali.Item("ACCN").AddImporto(Me.Item(idx).Acconti.Totale("N") + Me.Item(idx).Apparecchi.TotaleAcconti("N"))
                Totali.Item("ACCU").AddImporto(Me.Item(idx).Acconti.Totale("U") + Me.Item(idx).Apparecchi.TotaleAcconti("U"))

                ' Sospesi of types "S", "R" and "I" go to three separate totals.
                Totali.Item("SOSP").AddImporto(Me.Item(idx).Sospesi.Totale("S"))
                Totali.Item("RIEN").AddImporto(Me.Item(idx).Sospesi.Totale("R"))
                Totali.Item("BONI").AddImporto(Me.Item(idx).Sospesi.Totale("I"))
                Totali.Item("SCON").AddImporto(Me.Item(idx).Sconti.Totale)

                '' TESA
                Totali.Item("TESA").AddImporto((Me.Item(idx).IncassoEsattore))

                Totali.Item("TSOC").AddImporto(Me.Item(idx).IncassoSocieta)

                Totali.Item("TLOC").AddImporto((Me.Item(idx).IncassoLocale))

                ' TINC is the sum of the two parts, e.g. IncassoLocale 30 and IncassoSocieta 70
                ' add 100.
                Totali.Item("TINC").AddImporto((Me.Item(idx).IncassoLocale + Me.Item(idx).IncassoSocieta))


                Totali.Item("TENT").AddImporto(Me.Item(idx).TotaleEntrate)
                Totali.Item("TUSC").AddImporto(Me.Item(idx).TotaleUscite)

                Totali.Item("TACC").AddImporto(Me.Item(idx).SaldoAcconti)
                Totali.Item("TREF").AddImporto(Me.Item(idx).TotaleRefillSocieta)
                Totali.Item("TPREU").AddImporto(Me.Item(idx).TotalePREU)
                Totali.Item("TAAMS").AddImporto(Me.Item(idx).TotaleAAMS(0))
                Totali.Item("TRETE").AddImporto(Me.Item(idx).TotaleRete)
                Totali.Item("TTASSE").AddImporto(Me.Item(idx).TotaleTasse)

                Totali.Item("TREFE").AddImporto(Me.Item(idx).Apparecchi.TotaleRefillEffettuati)
                Totali.Item("TREFR").AddImporto(Me.Item(idx).Apparecchi.TotaleRefillRecuperati)

                ' Apparatus counts are accumulated as Double amounts in the same Importo field.
                Totali.Item("NAPIN").AddImporto(Me.Item(idx).Apparecchi.IncassatiCount)
                Totali.Item("NAPPA").AddImporto(Me.Item(idx).Apparecchi.Count)
                Totali.Item("IMPAS").AddImporto(Me.Item(idx).ImportoAssegni)
                ' IMPSE receives TotaleAgenzia only from locali whose TipoUtilizzo is "AGE".
                If Me.Item(idx).TipoUtilizzo = "AGE" Then Totali.Item("IMPSE").AddImporto(Me.Item(idx).TotaleAgenzia)

            End If
        Next


    End Sub





End Class
''' <summary>
''' List items are keyed "L" &amp; IdDb like md_colLocali; the Guasti, TodDo and Spostamenti
''' counters are not updated by any method in this class.
''' </summary>
Public Class md_colLocaliList
    Private mcol As New Collection
    Public Guasti As Integer
    Public TodDo As Integer
    Public Spostamenti As Integer
    ''' <summary>
    ''' The string id is converted to the item's Long IdDb; Index is left at 0 by this overload.
    ''' </summary>
    Public Function Add(ByVal IdDb As String) As md_clsLocaliListItem
        Dim NewObj As New md_clsLocaliListItem
        NewObj.IdDb = IdDb
        mcol.Add(NewObj, "L" & IdDb)
        Return NewObj
    End Function

    ''' <summary>
    ''' Index is set after the insert to the new Count, i.e. the item's 1-based position at the time
    ''' of adding.
    ''' </summary>
    Public Function Add(ByVal LocaleItem As md_clsLocaliListItem) As md_clsLocaliListItem
        mcol.Add(LocaleItem, "L" & LocaleItem.IdDb)
        Me.Item("L" & LocaleItem.IdDb).Index = mcol.Count
        Return LocaleItem
    End Function
    Public Sub Remove(ByVal Key As String)
        mcol.Remove(Key)
    End Sub
    ''' <summary>
    ''' A missing key does not raise: an md_clsErrore is built with the key in its message, its
    ''' reference is dropped, and a new empty item with IdDb 0 is returned without being added.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Key As String) As md_clsLocaliListItem
        Get
            Dim FakeObj As md_clsLocaliListItem
            Try
                FakeObj = mcol(Key)
            Catch fakeEx As Exception
                Dim FakeErrore As New md_clsErrore("LocaleList", "Locale non trovato con chiave: " & Key, False, Err)
                FakeErrore = Nothing
                FakeObj = New md_clsLocaliListItem

            End Try

            Return FakeObj
        End Get
    End Property
    Default Public ReadOnly Property Item(ByVal Index As Integer) As md_clsLocaliListItem
        Get
            Return mcol(Index)
        End Get

    End Property
    ''' <summary>
    ''' Unlike the other KeyExist methods, a missing key is also written to the log.
    ''' </summary>
    Public Function KeyExist(ByVal Key As String) As Boolean
        Dim FakeObj As md_clsLocaliListItem
        Dim FakeRes As Boolean
        Try
            FakeObj = CType(mcol.Item(Key), md_clsLocaliListItem)
            FakeRes = True
        Catch FakeEx As Exception
            MyLocalSettings.Logger.WriteLog("Chiave locale: [" & Key & "] non trovata in LocaliLst")
            FakeRes = False
        End Try
        Return FakeRes
    End Function
    Public Function Count()
        Return mcol.Count
    End Function
End Class

Public Class md_clsLocaliListItem
    Public IdDb As Long
    Public Index As Integer
    Public Nome As String
    Public Indirizzo As String
    Public Localita As String
    Public Apparecchi As Integer
    Public Guasti As Integer
    Public Todo As Integer
    Public Spostamenti As Integer
    Public Utilizzato As Byte
    Public TipoUtilizzo As String
    Public Note As String
    Public HasRefill As Byte
    Public HasSospesi As Byte
    ''' <summary>
    ''' Later checks override earlier ones, so the order decides the result: refill alone gives 2,
    ''' sospesi alone 3, both 4, no apparecchi 1, and TipoUtilizzo "WEB" gives 3 whatever else is
    ''' set; e.g. HasRefill 1, HasSospesi 1, Apparecchi 0 gives 1.
    ''' </summary>
    Public Function getIcona() As String
        Dim FakeRes As String

        FakeRes = 0
        If HasRefill > 0 Then FakeRes = 2
        If HasSospesi > 0 Then FakeRes = 3
        If HasSospesi > 0 And HasRefill > 0 Then FakeRes = 4

        If Apparecchi = 0 Then FakeRes = 1

        If TipoUtilizzo = "WEB" Then
            FakeRes = 3
        End If

        Return FakeRes
    End Function
    ''' <summary>
    ''' Returns "LOC" plus IdDb left-padded with zeros to 8 digits, e.g. IdDb 123 gives
    ''' "LOC00000123"; an id longer than 8 digits makes the StrDup count negative, which raises an
    ''' error.
    ''' </summary>
    Public ReadOnly Property GetBarCode() As String
        Get
            Dim FakeRes As String

            FakeRes = ""

            If FakeRes = "" Then FakeRes = "LOC" & StrDup(8 - Len(CStr(IdDb)), "0") & IdDb

            Return FakeRes
        End Get
    End Property
End Class

Public Class md_clsSconto
    Public Key As String
    Public IdSocieta As Long
    Public IdConcessionario As Long
    Public IdCausale As Long
    Public Tipo As String
    Public Progressivo As Long
    Public Importo As Double

    Public Sub CreateKey()
        Key = GetKey()
    End Sub
    ''' <summary>
    ''' Tipo is followed by a suffix for each non-zero id, e.g. Tipo "C6", IdSocieta 3,
    ''' IdConcessionario 0, IdCausale 7 gives "C6_S3_P7"; md_colSconti.Add and GetNewKey build the
    ''' same format.
    ''' </summary>
    Public Function GetKey() As String
        GetKey = Tipo
        If IdSocieta > 0 Then GetKey = GetKey & "_S" & IdSocieta
        If IdConcessionario > 0 Then GetKey = GetKey & "_C" & IdConcessionario
        If IdCausale > 0 Then GetKey = GetKey & "_P" & IdCausale

    End Function
    ''' <summary>
    ''' Any Tipo outside the four listed codes gives "(Nessuno)".
    ''' </summary>
    ReadOnly Property TipoText() As String
        Get
            Dim FakeRes As String
            FakeRes = "(Nessuno)"

            Select Case Tipo
                Case "C7"
                    FakeRes = "Altri Giochi"
                Case "C6"
                    FakeRes = "New Slot"
                Case "BN"
                    FakeRes = "Generico"
                Case "BA"
                    FakeRes = "Generico App."
            End Select

            Return FakeRes
        End Get
    End Property

End Class

Public Class md_colSconti
    Public SommaProgressivo As Single
    Public SocietaDefault As Long
    Public IsChanged As Byte
    Private mcol As New Collection
    ''' <summary>
    ''' The key is built like md_clsSconto.GetKey, so two sconti with the same type and ids collide;
    ''' a new progressivo is drawn from MyLocalSettings and added to SommaProgressivo.
    ''' </summary>
    Public Function Add(ByVal Tipo As String, ByVal IdSocieta As Long, ByVal IdConcessionario As Long, ByVal IdCausale As Long, ByVal Importo As Double) As md_clsSconto
        Dim FakeKey As String
        Dim newObj As New md_clsSconto

        FakeKey = Tipo
        If IdSocieta > 0 Then FakeKey = FakeKey & "_S" & IdSocieta
        If IdConcessionario > 0 Then FakeKey = FakeKey & "_C" & IdConcessionario
        If IdCausale > 0 Then FakeKey = FakeKey & "_P" & IdCausale

        newObj.Tipo = Tipo
        newObj.IdSocieta = IdSocieta
        newObj.IdConcessionario = IdConcessionario
        newObj.IdCausale = IdCausale
        newObj.Importo = Importo
        newObj.Key = FakeKey
        newObj.Progressivo = MyLocalSettings.getNextProgessivo

        SommaProgressivo = SommaProgressivo + newObj.Progressivo
        mcol.Add(newObj, FakeKey)
        Return newObj
    End Function
    ''' <summary>
    ''' The object keeps its own Key and Progressivo; only the running sum is updated here.
    ''' </summary>
    Public Function Add(ByVal newObj As md_clsSconto) As md_clsSconto
        SommaProgressivo = SommaProgressivo + newObj.Progressivo
        mcol.Add(newObj, newObj.Key)
        Return newObj
    End Function
    ''' <summary>
    ''' Gives the key Add would use, so callers can test KeyExist or read Item before adding.
    ''' </summary>
    Public Function GetNewKey(ByVal Tipo As String, ByVal IdSocieta As Long, ByVal IdConcessionario As Long, ByVal IdCausale As Long) As String
        Dim FakeKey As String
        FakeKey = Tipo
        If IdSocieta > 0 Then FakeKey = FakeKey & "_S" & IdSocieta
        If IdConcessionario > 0 Then FakeKey = FakeKey & "_C" & IdConcessionario
        If IdCausale > 0 Then FakeKey = FakeKey & "_P" & IdCausale

        Return FakeKey
    End Function
    ''' <summary>
    ''' Removal leaves SommaProgressivo unchanged; RefreshProgressivo recomputes it from the
    ''' remaining items.
    ''' </summary>
    Public Sub Remove(ByVal Key As String)
        mcol.Remove(Key)
    End Sub
    Public Sub RefreshProgressivo()
        Dim idx As Integer
        SommaProgressivo = 0
        For idx = 1 To mcol.Count
            SommaProgressivo = SommaProgressivo + Me.Item(idx).Progressivo
        Next
    End Sub
    Public Function KeyExist(ByVal Key As String) As Boolean
        Dim FakeObj As md_clsSconto
        Dim FakeRes As Boolean
        Try
            FakeObj = CType(mcol.Item(Key), md_clsSconto)
            FakeRes = True
        Catch FakeEx As Exception
            FakeRes = False
        End Try


        Return FakeRes
    End Function
    ''' <summary>
    ''' A missing key returns a new blank sconto that is not stored, so its Importo reads as 0.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Key As String) As md_clsSconto
        Get
            If KeyExist(Key) Then
                Return mcol(Key)
            Else
                Dim FakeObj As New md_clsSconto
                Return FakeObj
            End If
        End Get
    End Property
    Default Public ReadOnly Property Item(ByVal Index As Integer) As md_clsSconto
        Get
            Return mcol(Index)
        End Get

    End Property
    Public Function Count()
        Return mcol.Count
    End Function

    ''' <summary>
    ''' An empty Tipo matches any type; a stored sconto with IdSocieta 0 matches every requested
    ''' società, while the concessionario must match exactly once one is requested; e.g. asking for
    ''' società 2 counts entries with società 2 or 0.
    ''' </summary>
    Private Function CheckCoerenza(ByVal Key As String, ByVal Tipo As String, ByVal IdSocieta As Long, ByVal IdConcessionario As Long) As Boolean
        CheckCoerenza = True
        If Tipo <> "" And Me(Key).Tipo <> Tipo Then CheckCoerenza = False
        If IdSocieta > 0 And Not Me(Key).IdSocieta = IdSocieta And Me(Key).IdSocieta > 0 Then CheckCoerenza = False
        If IdConcessionario > 0 And Not Me(Key).IdConcessionario = IdConcessionario Then CheckCoerenza = False

    End Function

    ''' <summary>
    ''' With every argument left at its default the result is the sum of all Importo values.
    ''' </summary>
    Public ReadOnly Property Totale(Optional ByVal Tipo As String = "", Optional ByVal IdSocieta As Long = 0, Optional ByVal IdConcessionario As Long = 0) As Double
        Get
            Dim FakeTotale As Double
            Dim FakeObj As md_clsSconto

            For Each FakeObj In mcol
                If CheckCoerenza(FakeObj.Key, Tipo, IdSocieta, IdConcessionario) Then FakeTotale = FakeTotale + FakeObj.Importo
            Next

            Return FakeTotale

        End Get
    End Property



End Class

Public Class md_clsSospeso
    Public Key As String
    Public IdSocieta As Long
    Public Macro As Long = 0
    Public Categoria As Long
    Public Importo As Double
    Public Progressivo As Long
    Public Tipo As String = ""
    Public Caption As String
    Public NoPrint As Byte

    Public Sub CreateKey()
        Key = GetKey()
    End Sub
    ''' <summary>
    ''' Unlike the sconto key, parts use colons, e.g. Tipo "S", Categoria 5, Macro 0, IdSocieta 2
    ''' gives "S_C:5_S:2".
    ''' </summary>
    Public Function GetKey() As String
        GetKey = Tipo
        If Categoria > 0 Then GetKey = GetKey & "_C:" & Categoria
        If Macro > 0 Then GetKey = GetKey & "_M:" & Macro
        If IdSocieta > 0 Then GetKey = GetKey & "_S:" & IdSocieta

    End Function

    ''' <summary>
    ''' The type label is extended with the Macro causale name and then with the categoria: plain
    ''' for "D", the Caption for "L", and in parentheses for any other type.
    ''' </summary>
    ReadOnly Property TipoText() As String
        Get
            Dim FakeRes As String
            FakeRes = "(Nessuno)"

            Select Case Tipo
                Case "S"
                    FakeRes = "Sospeso"
                Case "R"
                    FakeRes = "Rientro"
                Case "B"
                    FakeRes = "Bonifico in attesa"
                Case "P"
                    FakeRes = "Precendente"
                Case "I"
                    FakeRes = "Bonifico da effettuare"
                Case "H"
                    FakeRes = "Rientro hopper"
                Case "G"
                    FakeRes = "Precedente generale"
                Case "D"
                    FakeRes = "Dettaglio"
                Case "L"
                    FakeRes = "Recupero LDS"
            End Select

            If Macro <> 0 Then FakeRes = FakeRes & " " & MyParameters.Causali.Find(Macro, "SOG")
            If Categoria <> 0 Then
                If Tipo = "D" Then
                    FakeRes = FakeRes & " " & MyParameters.Causali.Find(Categoria, "SOS")
                Else
                    If Tipo = "L" Then
                        FakeRes = FakeRes & " " & Caption
                    Else
                        FakeRes = FakeRes & " (" & MyParameters.Causali.Find(Categoria, "SOS") & ")"
                    End If
                End If
            End If

            Return FakeRes
        End Get
    End Property
    ''' <summary>
    ''' Only types "P", "B", "G" and "D" return True; every other type returns False.
    ''' </summary>
    ReadOnly Property Locked() As Boolean
        Get
            Dim FakeRes As Boolean = "false"
            Select Case Tipo
                Case "P"
                    FakeRes = True
                Case "B"
                    FakeRes = True
                Case "G"
                    FakeRes = True
                Case "D"
                    FakeRes = True
            End Select
            Return FakeRes
        End Get
    End Property
End Class

Public Class md_colAcconti
    Public SommaProgressivo As Single
    Public IsChanged As Byte
    Public SocietaDefault As Long
    Private mcol As New Collection
    ''' <summary>
    ''' The key comes from md_clsAcconto.GetKey; no new progressivo is drawn here, so the sum grows
    ''' only by whatever Progressivo the new object already has.
    ''' </summary>
    Public Function Add(ByVal Tipo As String, ByVal ID As Long, ByVal Importo As Double, ByVal IdSocieta As String, ByVal Data As String) As md_clsAcconto
        Dim newObj As New md_clsAcconto

        newObj.Tipo = Tipo
        newObj.Importo = Importo
        newObj.Data = Data
        newObj.ID = ID
        newObj.IdSocieta = IdSocieta
        newObj.Key = newObj.GetKey

        SommaProgressivo = SommaProgressivo + newObj.Progressivo
        mcol.Add(newObj, newObj.Key)
        Return newObj
    End Function
    Public Function Add(ByVal NewObj As md_clsAcconto) As md_clsAcconto

        SommaProgressivo = SommaProgressivo + NewObj.Progressivo
        mcol.Add(NewObj, NewObj.Key)
        Return NewObj
    End Function
    ''' <summary>
    ''' The key is Tipo alone, or Tipo &amp; "_S:" &amp; SocietaDefault when a default società is
    ''' set, e.g. "N" with SocietaDefault 4 gives "N_S:4"; an existing entry is returned unchanged
    ''' and the sum is not touched.
    ''' </summary>
    Public Function AddIfNotExist(ByVal Tipo As String) As md_clsAcconto
        Dim FakeKey As String
        Dim FakeObj As md_clsAcconto
        FakeKey = Tipo
        If SocietaDefault > 0 Then FakeKey = FakeKey & "_S:" & SocietaDefault

        If Not KeyExist(FakeKey) Then
            FakeObj = New md_clsAcconto
            FakeObj.Key = FakeKey
            FakeObj.Tipo = Tipo
            FakeObj.IdSocieta = SocietaDefault
            FakeObj.Progressivo = MyLocalSettings.getNextProgessivo
            SommaProgressivo = SommaProgressivo + FakeObj.Progressivo
            mcol.Add(FakeObj, FakeObj.Key)
            Return FakeObj
        Else
            Return mcol(FakeKey)
        End If

    End Function

    ''' <summary>
    ''' Recomputes the sum from the stored items, needed after Remove or ClearUnused, which leave it
    ''' stale.
    ''' </summary>
    Public Sub RefreshProgressivo()
        Dim idx As Integer
        SommaProgressivo = 0
        For idx = 1 To mcol.Count
            SommaProgressivo = SommaProgressivo + Me.Item(idx).Progressivo
        Next
    End Sub
    Public Sub Remove(ByVal Key As String)
        MyLocalSettings.Logger.WriteLogDebug("Rimosso acconto:" & Key)
        mcol.Remove(Key)
    End Sub
    Public Function KeyExist(ByVal Key As String) As Boolean
        Dim FakeObj As md_clsAcconto
        Dim FakeRes As Boolean
        Try
            FakeObj = CType(mcol.Item(Key), md_clsAcconto)
            FakeRes = True
        Catch FakeEx As Exception
            FakeRes = False
        End Try


        Return FakeRes
    End Function
    Default Public ReadOnly Property Item(ByVal Index As Integer) As md_clsAcconto
        Get
            Return mcol(Index)
        End Get

    End Property
    ''' <summary>
    ''' A missing key returns a new blank acconto that is not stored.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Key As String) As md_clsAcconto
        Get
            If KeyExist(Key) Then
                Return mcol(Key)
            Else
                Dim FakeObj As New md_clsAcconto
                Return FakeObj
            End If
        End Get


    End Property
    ''' <summary>
    ''' Tipo must match exactly here, with no empty wildcard; a stored acconto with IdSocieta 0
    ''' matches every requested società.
    ''' </summary>
    Private Function CheckCoerenza(ByVal Key As String, ByVal Tipo As String, ByVal IdSocieta As Long) As Boolean
        CheckCoerenza = True
        If Me.Item(Key).Tipo <> Tipo Then CheckCoerenza = False
        If IdSocieta > 0 And Not Me.Item(Key).IdSocieta = IdSocieta And Me.Item(Key).IdSocieta > 0 Then CheckCoerenza = False

    End Function

    ''' <summary>
    ''' The sum is rounded to 2 decimals before it is returned.
    ''' </summary>
    Public ReadOnly Property Totale(ByVal Tipo As String, Optional ByVal IdSocieta As Long = 0) As Double
        Get
            Dim FakeTotale As Double
            Dim FakeObj As md_clsAcconto

            For Each FakeObj In mcol
                If CheckCoerenza(FakeObj.Key, Tipo, IdSocieta) Then FakeTotale = FakeTotale + FakeObj.Importo
            Next
            FakeTotale = Math.Round(FakeTotale, 2)

            Return FakeTotale

        End Get
    End Property
    ''' <summary>
    ''' Balance is previous plus new minus used, each rounded separately, e.g. P 100, N 50, U 30
    ''' gives 120.
    ''' </summary>
    Public ReadOnly Property Saldo(Optional ByVal IdSocieta As Long = 0) As Double
        Get
            Dim FakeValue As Double

            FakeValue = Totale("P", IdSocieta) + Totale("N", IdSocieta) - Totale("U", IdSocieta)

            Return FakeValue
        End Get

    End Property

    ''' <summary>
    ''' Walks from the end so removing an item does not shift the indexes still to be visited;
    ''' entries whose Progressivo equals the default value are removed.
    ''' </summary>
    Public Sub ClearUnused()
        Dim idx As Integer
        For idx = Count() To 1 Step -1
            If Item(idx).Progressivo = Nothing Then
                Me.Remove(Item(idx).Key)
            End If
        Next


    End Sub
    Public Function Count()
        Count = mcol.Count
    End Function

End Class


''' <summary>
''' Keyed by Tipo, so only one code per Tipo can be held; Item by key raises an error for a missing
''' Tipo.
''' </summary>
Public Class md_colCodiciAutorizzazione
    Private mcol As New Collection
    Public Function Add(ByVal Tipo As String, ByVal Codice As String) As md_clsCodiceAutorizzazione
        Dim newObj As New md_clsCodiceAutorizzazione
        newObj.Tipo = Tipo
        newObj.Codice = Codice

        mcol.Add(newObj, Tipo)
        Return newObj
    End Function

    Public Function Add(ByVal newObj As md_clsCodiceAutorizzazione) As md_clsCodiceAutorizzazione
        mcol.Add(newObj, newObj.Tipo)
        Return newObj
    End Function

    Public Sub Remove(ByVal Key As String)
        mcol.Remove(Key)
    End Sub

    Default Public ReadOnly Property Item(ByVal Key As String) As md_clsCodiceAutorizzazione
        Get
            Return mcol(Key)
        End Get
    End Property
    Public Function Count()
        Return mcol.Count
    End Function

End Class


''' <summary>
''' Keyed "I" &amp; ID; Add sets VersatoTotale to the Versato of the most recently added entry while
''' DebitoTotale accumulates every Debito.
''' </summary>
Public Class md_colLeggeStabilita
    Private mcol As New Collection
    Public VersatoTotale As Double
    Public DebitoTotale As Double

    Public Function Add(ByVal newObj As md_clsLeggeStabilita) As md_clsLeggeStabilita
        VersatoTotale = newObj.Versato
        DebitoTotale = DebitoTotale + newObj.Debito
        mcol.Add(newObj, "I" & newObj.ID)
        Return newObj
    End Function
    ''' <summary>
    ''' Example: DebitoTotale 500 and VersatoTotale 200 give 300.
    ''' </summary>
    Public ReadOnly Property Residuo() As Double
        Get
            Return DebitoTotale - VersatoTotale
        End Get
    End Property

    ''' <summary>
    ''' Describes only the first entry's calculation, as a percentage or a formatted amount; an
    ''' empty collection gives an empty string.
    ''' </summary>
    Public ReadOnly Property ModoRecupero() As String
        Get
            Dim FakeRes As String

            FakeRes = ""
            If Count() > 0 Then
                If Me.Item(1).TipoCalcoloIsPercentuale Then
                    FakeRes = Me.Item(1).TipoCalcoloText & " (" & Me.Item(1).ValoreCalcolo & "%)"
                Else
                    FakeRes = Me.Item(1).TipoCalcoloText & " (" & MAIN_Format(Me.Item(1).ValoreCalcolo) & "E.)"
                End If
            End If
            Return FakeRes

        End Get
    End Property
    Public Sub Remove(ByVal Key As String)
        mcol.Remove(Key)
    End Sub
    Public Function KeyExist(ByVal Key As String) As Boolean
        Dim FakeObj As md_clsLeggeStabilita
        Dim FakeRes As Boolean
        Try
            FakeObj = CType(mcol.Item(Key), md_clsLeggeStabilita)
            FakeRes = True
        Catch FakeEx As Exception
            FakeRes = False
        End Try


        Return FakeRes
    End Function

    ''' <summary>
    ''' A missing key returns a new blank entry that is not stored.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Key As String) As md_clsLeggeStabilita
        Get
            If KeyExist(Key) Then
                Return mcol(Key)
            Else
                Dim FakeObj As New md_clsLeggeStabilita
                Return FakeObj
            End If
        End Get
    End Property
    Default Public ReadOnly Property Item(ByVal Index As Integer) As md_clsLeggeStabilita
        Get
            Return mcol(Index)
        End Get

    End Property


    Public Function Count()

        Return mcol.Count
    End Function
End Class
