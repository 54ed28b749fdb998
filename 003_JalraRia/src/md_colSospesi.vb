''' <summary>
''' Keeps md_clsSospeso items keyed by Tipo plus "_C:", "_M:" and "_S:" parts, each added only when
''' that value is above 0; Tipo P, Categoria 5 and company 2 give "P_C:5_S:2". The Add methods add
''' each item's Progressivo to SommaProgressivo, and RefreshProgressivo rebuilds that sum.
''' AddIfNotExist returns the first item of the type, or else creates one under SocietaDefault with
''' the next progressive number. Totale sums matching amounts rounded to 2 decimals; company, macro
''' and category filter only when above 0, and an item with company 0 still passes. Saldo is P plus
''' S minus R. Item by a missing key returns a new empty object.
''' </summary>
Public Class md_colSospesi
    Private mcol As Collection
    Public IsChanged As Byte 'serve a sapere se fare il salvataggio o no nella classe magazzino
    Public SocietaDefault As Long
    Public SommaProgressivo As Single

    Public Sub New()
        mcol = New Collection()
    End Sub

    Public Function Add(ByVal Tipo As String, ByVal Categoria As Long, ByVal Importo As Double, ByVal IdSocieta As String, Optional ByVal Macro As Long = 0) As md_clsSospeso
        'create a new object
        Dim objNewMember As New md_clsSospeso
        Dim Key As String = Tipo 'chiave che specifica il sospeso soli in base ai dati passati qui

        If Categoria > 0 Then Key = Key & "_C:" & Categoria
        If Macro > 0 Then Key = Key & "_M:" & Macro
        If IdSocieta > 0 Then Key = Key & "_S:" & IdSocieta

        'set the properties passed into the method
        objNewMember.Tipo = Tipo
        objNewMember.Importo = Importo
        objNewMember.Categoria = Categoria
        objNewMember.Macro = Macro
        objNewMember.IdSocieta = CType(IdSocieta, Long)
        objNewMember.Key = Key
        SommaProgressivo = SommaProgressivo + objNewMember.Progressivo
        mcol.Add(objNewMember, objNewMember.Key)


        'return the object created
        Add = objNewMember

    End Function
    Public Function Add(ByVal newObj As md_clsSospeso) As md_clsSospeso
        SommaProgressivo = SommaProgressivo + newObj.Progressivo
        mcol.Add(newObj, newObj.Key)
        Add = newObj
    End Function

    Public Function AddIfNotExist(ByVal Tipo As String) As md_clsSospeso
        '27/04/13 schitarrata bruttissima, vogliono a tutti i costi accreditare sospesi solo con tipi magari senza altre 
        'info e se trovano un altro tipo lo sommano.  Questa funziona aggiunge un sospeso soli se il tipo non esiste
        '(di solito destinata ad accrediti incasso)

        Dim Key As String = Tipo
        Dim Esiste As Boolean
        Dim sp As md_clsSospeso
        Dim nSp As md_clsSospeso
        Dim i As Integer

        If Me.SocietaDefault > 0 Then Key = Key & "_S:" & Me.SocietaDefault

        For i = 1 To Me.Count()
            If Me(i).Tipo = Tipo Then
                sp = Me(i)
                Esiste = True
                Exit For
            End If
        Next
        If Not Esiste Then
            nSp = New md_clsSospeso
            nSp.Key = Key
            nSp.Tipo = Tipo
            nSp.IdSocieta = Me.SocietaDefault
            nSp.Progressivo = MyLocalSettings.getNextProgessivo
            SommaProgressivo = SommaProgressivo + nSp.Progressivo
            mcol.Add(nSp, nSp.Key)
            Return nSp
        Else
            Return sp
        End If


    End Function
    Public Sub RefreshProgressivo()
        Dim i As Integer
        SommaProgressivo = 0
        For i = 1 To mcol.Count()
            SommaProgressivo = SommaProgressivo + Me(i).Progressivo
        Next
    End Sub
    Public Sub Remove(ByVal Key As String)
        mcol.Remove(Key)
    End Sub
    Public Function KeyExist(ByVal Key As String) As Boolean
        Dim obj As md_clsSospeso
        Try
            'non è necessario castare ma lo faccio per non avere una variabile inusata
            obj = CType(mcol.Item(Key), md_clsSospeso)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Default Public ReadOnly Property Item(ByVal Key As String) As md_clsSospeso
        Get
            'used when referencing an element in the collection
            If KeyExist(Key) Then
                Item = CType(mcol.Item(Key), md_clsSospeso)
            Else
                Item = New md_clsSospeso
            End If

        End Get
    End Property
    Default Public ReadOnly Property Item(ByVal Index As Integer) As md_clsSospeso
        Get
            Item = CType(mcol.Item(Index), md_clsSospeso)
        End Get
    End Property
    Public Function Count() As Object
        'used when retrieving the number of elements in the
        'collection. Syntax: Debug.Print x.Count
        Count = mcol.Count()
    End Function
    Private Function CheckCoerenza(ByVal Key As String, ByVal Tipo As String, ByVal IdSocieta As Long, ByVal Macro As Long, ByVal Categoria As Long) As Boolean
        CheckCoerenza = True
        If Me(Key).Tipo <> Tipo Then CheckCoerenza = False
        If (IdSocieta > 0 And Me(Key).IdSocieta <> IdSocieta) And Me(Key).IdSocieta > 0 Then CheckCoerenza = False
        If Macro > 0 And Me(Key).Macro <> Macro Then CheckCoerenza = False
        If Categoria > 0 And Me(Key).Categoria <> Categoria Then CheckCoerenza = False
    End Function

    Public ReadOnly Property Totale(ByVal Tipo As String, Optional ByVal IdSocieta As Long = 0, Optional ByVal Macro As Long = 0, Optional ByVal Categoria As Long = 0) As Double
        Get
            Totale = 0
            Dim o As md_clsSospeso
            For Each o In mcol
                If CheckCoerenza(o.Key, Tipo, IdSocieta, Macro, Categoria) Then
                    Totale = Totale + o.Importo
                End If
            Next
            Totale = Math.Round(Totale, 2)
        End Get
    End Property
    Public Sub ClearTipo(ByVal Tipo As String)
        Dim i As Integer
        For i = Me.Count() To 1 Step -1
            If Me(i).Tipo = Tipo Then
                Me.Remove(Me(i).Key)
            End If
        Next
    End Sub
    Public Sub ClearUnused()
        Dim i As Integer
        For i = Me.Count() To 1 Step -1
            If Me(i).Progressivo = 0 Then
                Me.Remove(Me(i).Key)
            End If
        Next
    End Sub

    Public ReadOnly Property Saldo(Optional ByVal IdSocieta As Long = 0, Optional ByVal Macro As Long = 0, Optional ByVal Categoria As Long = 0) As Double
        Get
            Saldo = Me.Totale("P", IdSocieta, Macro, Categoria) + Me.Totale("S", IdSocieta, Macro, Categoria) - Me.Totale("R", IdSocieta, Macro, Categoria)
        End Get
    End Property

    Public Sub PrintDebugList()
        Dim i As Integer
        Dim txt As String
        For i = 1 To Me.Count()
            txt = "Sospeso Dettaglio " & i & " "
            txt = txt & "[Tipo Testo:" & Me(i).TipoText & "],"
            txt = txt & "[Tipo:" & Me(i).Tipo & "],"
            txt = txt & "[Macro:" & Me(i).Macro & "],"
            txt = txt & "[Societa:" & Me(i).IdSocieta & "],"
            txt = txt & "[Categoria:" & Me(i).Categoria & "],"
            txt = txt & "[Progressivo:" & Me(i).Progressivo & "],"
            txt = txt & "[Importo:" & Me(i).Importo & "]"
            MyLocalSettings.Logger.WriteLog(txt)
        Next
    End Sub

End Class
