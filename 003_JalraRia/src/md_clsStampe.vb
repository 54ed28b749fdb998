''' <summary>
''' Holds a print template made of ordered blocks of items, turns it into a line-per-row text buffer
''' sized for a fixed column width, and saves or loads both the template and the printed result as
''' XML. Templates come from LoadFile or are edited through the block and item collections, whose
''' Remove and Move keep each Index equal to its position. SaveFile writes templates back, and
''' GetHTMLPreview draws them as HTML. To print, a caller sets the width with SetNumColPrinter,
''' calls ClearData, calls AddData once per value, then calls CreatePrint, which matches each item's
''' Tag against the data keys and fills OutPut. GetText, AddLine and SaveSpool read or extend that
''' buffer, so CreatePrint or CreatePrintManual must run before them.
''' </summary>
Public Class md_clsStampe
    ''' <summary>
    ''' Values supplied by AddData, keyed "Tag_Index_SubIndex". It stays Nothing until ClearData
    ''' runs, so ClearData must come before any AddData or CreatePrint.
    ''' </summary>
    Private Data As colPrn_Data

    Public Class clsPrn_Item
        Implements ICloneable
        ''' <summary>
        ''' Used as the key inside colPrn_Items, so it must be unique within one block. VB
        ''' Collection keys ignore case.
        ''' </summary>
        Public Key As String
        Public Index As Integer
        Public Tag As String
        Public Caption As String
        Public DefaultValue As String
        Public isEtichetta As Boolean
        ''' <summary>
        ''' "L", "C" or "R". An empty value, which LoadFile can produce, is treated as "L" by every
        ''' branch that reads Align.
        ''' </summary>
        Public Align As String = "L"
        Public FontSize As String = "N"    'N Normal, L large
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return MemberwiseClone()
        End Function
        ''' <summary>
        ''' Caption when one is set, otherwise DefaultValue.
        ''' </summary>
        ReadOnly Property ListaTxt As String
            Get
                If Caption <> "" Then Return Caption
                Return DefaultValue
            End Get
        End Property
        ''' <summary>
        ''' EFTEXT and EFLINE items print from the template alone. CreatePrint never looks up data
        ''' for them.
        ''' </summary>
        ReadOnly Property Fixed() As Boolean
            Get
                If Tag = "EFTEXT" Or Tag = "EFLINE" Then Return True
                Return False
            End Get
        End Property

    End Class
    Public Class colPrn_Items
        ''' <summary>
        ''' Holds the items in print order. The 1-based position in this collection is what Index
        ''' mirrors.
        ''' </summary>
        Private mcol As New Collection
        ''' <summary>
        ''' Counts every Add since the collection was created. Remove does not lower it, so it can
        ''' exceed Count.
        ''' </summary>
        Private _NextIndex As Integer

        Public Function Add(ByVal newObj As clsPrn_Item) As clsPrn_Item
            _NextIndex += 1
            ' Index is set to the position the item is about to take. Collection.Add throws on a
            ' key already present, and the item is then not stored.
            newObj.Index = mcol.Count + 1
            mcol.Add(newObj, newObj.Key)
            Return newObj
        End Function

        ''' <summary>
        ''' Removing shifts later items up, so FixIndex renumbers them to keep Index equal to
        ''' position.
        ''' </summary>
        Public Sub Remove(ByVal Key As String)
            mcol.Remove(Key)
            FixIndex()
        End Sub

        ''' <summary>
        ''' Rewrites Index as 1..Count in collection order, after any removal or reinsertion.
        ''' </summary>
        Private Sub FixIndex()
            Dim A As Integer
            'Ripteso gli indici
            For A = 1 To mcol.Count
                Item(A).Index = A
            Next
        End Sub
        ''' <summary>
        ''' Swaps the item with its neighbour by removing it and reinserting it one slot up or down.
        ''' UP on the first item, DOWN on the last item, or any other Versus value leaves the list
        ''' unchanged.
        ''' </summary>
        Public Sub Move(ByVal Key As String, ByVal Versus As String)
            'UP=sposta su DOWN=Sposta giu
            Dim OldIndex As Integer = 0
            ' OldIndex is the target position. For example, with A,B,C, Move("C","UP") gives
            ' OldIndex 2, and Move("B","DOWN") gives OldIndex 3.
            If Versus = "UP" And Me.Item(Key).Index > 1 Then OldIndex = Me.Item(Key).Index - 1
            If Versus = "DOWN" And Me.Item(Key).Index < mcol.Count Then OldIndex = Me.Item(Key).Index + 1
            If OldIndex > 0 Then
                ' The copy carries the same field values and is what gets reinserted, since the
                ' original entry is removed next.
                Dim Temp = DirectCast(Me.Item(Key).Clone, clsPrn_Item)
                mcol.Remove(Key)
                ' Collection.Add's Before argument must name an existing position. When the target
                ' is one past the shortened list, the item is appended instead. For example, B
                ' moving DOWN in A,B,C: after removal the count is 2, target 3 equals 2+1, so it
                ' is appended, giving A,C,B.
                If OldIndex = mcol.Count + 1 Then
                    mcol.Add(Temp, Temp.Key)
                Else
                    mcol.Add(Temp, Temp.Key, OldIndex)
                End If

                FixIndex()
            End If
        End Sub

        ''' <summary>
        ''' Lookup by key throws if the key is absent, and by integer index if the position is out
        ''' of range.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal Key As String) As clsPrn_Item
            Get
                Return CType(mcol.Item(Key), clsPrn_Item)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Integer) As clsPrn_Item
            Get
                Return CType(mcol.Item(Index), clsPrn_Item)
            End Get
        End Property
        Public Function Count()
            Return mcol.Count
        End Function
        Public ReadOnly Property NextIndex As Integer
            Get
                Return _NextIndex
            End Get
        End Property
    End Class

    ''' <summary>
    ''' One section of the template, holding its own ordered item list.
    ''' </summary>
    Public Class clsPrn_Block
        Implements ICloneable
        Public Index As Integer
        Public Key As String
        Public Tag As String
        Public Name As String
        ''' <summary>
        ''' Each block owns its item list. Clone is a shallow MemberwiseClone, so a cloned block
        ''' shares this same colPrn_Items instance.
        ''' </summary>
        Public Elementi As New colPrn_Items
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return MemberwiseClone()
        End Function
        ''' <summary>
        ''' True when the second character of Tag is "M". For example, "DM" gives True and "MT"
        ''' gives False. CreatePrint repeats such blocks once per data row.
        ''' </summary>
        ReadOnly Property isDtl As Boolean
            Get
                Return Mid(Tag, 2, 1) = "M"
            End Get
        End Property
    End Class
    ''' <summary>
    ''' Same add, remove, renumber and move rules as colPrn_Items, applied to whole blocks.
    ''' </summary>
    Public Class colPrn_Blocks
        Private mcol As New Collection
        Private _NextIndex As Integer

        Public Function Add(ByVal newObj As clsPrn_Block) As clsPrn_Block
            newObj.Index = mcol.Count + 1
            _NextIndex += 1
            mcol.Add(newObj, newObj.Key)
            Return newObj
        End Function
        Default Public ReadOnly Property Item(ByVal Key As String) As clsPrn_Block
            Get
                Return CType(mcol.Item(Key), clsPrn_Block)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Integer) As clsPrn_Block
            Get
                Return CType(mcol.Item(Index), clsPrn_Block)
            End Get
        End Property
        Public Sub Remove(ByVal Key As String)
            mcol.Remove(Key)
            FixIndex()
        End Sub

        Private Sub FixIndex()
            Dim A As Integer
            'Ripteso gli indici
            For A = 1 To mcol.Count
                Item(A).Index = A
            Next
        End Sub
        ''' <summary>
        ''' Moving a block moves its whole item list with it, because the clone shares Elementi.
        ''' </summary>
        Public Sub Move(ByVal Key As String, ByVal Versus As String)
            'UP=sposta su DOWN=Sposta giu
            Dim OldIndex As Integer = 0
            If Versus = "UP" And Me.Item(Key).Index > 1 Then OldIndex = Me.Item(Key).Index - 1
            If Versus = "DOWN" And Me.Item(Key).Index < mcol.Count Then OldIndex = Me.Item(Key).Index + 1
            If OldIndex > 0 Then
                Dim Temp = DirectCast(Me.Item(Key).Clone, clsPrn_Block)
                mcol.Remove(Key)
                If OldIndex = mcol.Count + 1 Then
                    mcol.Add(Temp, Temp.Key)
                Else
                    mcol.Add(Temp, Temp.Key, OldIndex)
                End If
                FixIndex()
            End If
        End Sub
        Public Function Count()
            Return mcol.Count
        End Function
        Public ReadOnly Property NextIndex As Integer
            Get
                Return _NextIndex
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Builds a stylesheet, then one bordered div per block and one row div per item. The block
    ''' whose Key equals SelectedBlock gets the highlighted "selected" style.
    ''' </summary>
    Public Function GetHTMLPreview(ByVal SelectedBlock As String) As String
        'Anteprima HTML dello schema di stampa
        Dim CssAlign As String
        Dim CssBlock As String
        Dim a As Integer
        Dim b As Integer
        Dim Html As New System.Text.StringBuilder()
        Html.Append("<style>")
        Html.Append("body {font-family:courier new; font-size:11px; margin: 0px}")
        Html.Append(".lbl {float: left; width:48%}")
        Html.Append(".data {font-style: italic; color: gray; float: right; width:48%}")
        Html.Append(".dataf {font-style: italic; color: gray; }")
        Html.Append("div.selected {border: 1px dotted gray; background-color: #FFFEC7; margin-top:1px;margin-bottom:1px;}")
        Html.Append("div.normal {border: 1px dotted silver;margin-top:0px;margin-bottom:0px}")
        Html.Append("div.row {width: 100%; padding-top:1px; padding-bottom:1px}")
        Html.Append(".pLeft {text-align: left}")
        Html.Append(".pCenter {text-align: center}")
        Html.Append(".pRight {text-align: right}")
        Html.Append(".double {font-size: 13px}")
        Html.Append("</style>")
        CssAlign = ""
        ' Blocks and items are emitted in collection order, which is the same order CreatePrint
        ' uses.
        For b = 1 To Blocks.Count
            If SelectedBlock = Blocks.Item(b).Key Then
                CssBlock = "selected"
            Else
                CssBlock = "normal"
            End If
            Html.Append("<div class=""" & CssBlock & """>")
            For a = 1 To Blocks.Item(b).Elementi.Count
                ' Maps the template alignment codes L, empty, R and C to the CSS classes defined
                ' above.
                Select Case Blocks.Item(b).Elementi.Item(a).Align
                    Case "L", ""
                        CssAlign = "pLeft"
                    Case "R"
                        CssAlign = "pRight"
                    Case "C"
                        CssAlign = "pCenter"
                End Select
                ' Large-font items add the "double" class on top of the alignment class.
                If Blocks.Item(b).Elementi.Item(a).FontSize = "L" Then CssAlign += " double"
                Html.Append("<div class=""Row " & CssAlign & """>")
                ' Lines become a rule and fixed text shows its DefaultValue. Data items show
                ' DefaultValue as sample data, with the caption on the left when there is one.
                ' Items flagged isEtichetta render as an empty row.
                If Blocks.Item(b).Elementi.Item(a).Tag = "EFLINE" Then
                    Html.Append("<hr size=1>")
                ElseIf Blocks.Item(b).Elementi.Item(a).Tag = "EFTEXT" Then
                    Html.Append(Blocks.Item(b).Elementi.Item(a).DefaultValue)
                ElseIf Not Blocks.Item(b).Elementi.Item(a).isEtichetta Then
                    If Blocks.Item(b).Elementi.Item(a).Caption <> "" Then
                        Html.Append("<span class=""lbl pLeft"">" & Blocks.Item(b).Elementi.Item(a).Caption & "</span>")
                        Html.Append("<span class=""data " & CssAlign & """>" & Blocks.Item(b).Elementi.Item(a).DefaultValue & "</span>")
                    Else
                        Html.Append("<span class=""dataf " & CssAlign & """>" & Blocks.Item(b).Elementi.Item(a).DefaultValue & "</span>")
                    End If
                End If
                Html.Append("</div>")
            Next
            Html.Append("</div>")
        Next
        Return Html.ToString
    End Function

    ''' <summary>
    ''' Writes the already built OutPut buffer as a SPOOL document. The document holds a
    ''' minute-resolution timestamp, the print number, the title and a checksum over all three.
    ''' </summary>
    Public Sub SaveSpool(ByVal fileName As String, ByVal Title As String)
        'Salva così com'è il file prodotto con la nuova logica di stampa intelligente
        Dim settings As New System.Xml.XmlWriterSettings()
        settings.Indent = True
        settings.IndentChars = " "
        ' Computed once and used for both DATA and the checksum, so a reader can recompute CS from
        ' the stored DATA, ID and PRN values.
        Dim DtTime As String = Format(Date.Now, "yyyyMMddHHmm")
        Using Writer As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(fileName, settings)
            Writer.WriteStartDocument()
            Writer.WriteStartElement("SPOOL")
            Writer.WriteElementString("DATA", DtTime)
            Writer.WriteElementString("ID", CStr(PrgressivoStampa))
            Writer.WriteElementString("TITLE", Title)
            Writer.WriteElementString("CS", Me.CheckSum(DtTime))
            Writer.WriteElementString("PRN", OutPut.ToString)
            Writer.WriteEndElement()
            Writer.WriteEndDocument()
        End Using
    End Sub
    ''' <summary>
    ''' MD5 of the buffer text, the print number and the timestamp, joined with underscores. It
    ''' throws if OutPut has not been created yet.
    ''' </summary>
    ReadOnly Property CheckSum(ByVal DataSave As String) As String
        Get
            Dim StringToCheck As String = OutPut.ToString & "_" & PrgressivoStampa & "_" & DataSave
            Using md5Hash As System.Security.Cryptography.MD5 = System.Security.Cryptography.MD5.Create()
                Dim rHash As String = GetMd5Hash(md5Hash, StringToCheck)
                Return rHash
            End Using
        End Get
    End Property

    ''' <summary>
    ''' Hashes the UTF-8 bytes of input and returns lowercase hex, two characters per byte, so an
    ''' MD5 result is always 32 characters.
    ''' </summary>
    Public Shared Function GetMd5Hash(ByVal md5Hash As System.Security.Cryptography.MD5, ByVal input As String) As String
        Dim data As Byte() = md5Hash.ComputeHash(System.Text.Encoding.UTF8.GetBytes(input))
        Dim sBuilder As New System.Text.StringBuilder()

        For I = 0 To data.Length - 1
            sBuilder.Append(data(I).ToString("x2"))
        Next I
        Return sBuilder.ToString()
    End Function

    ''' <summary>
    ''' Saves the template in the layout LoadFile reads: header fields, then BK/BKI per block with
    ''' KY, TG and NM, and EL/ELI per item. Index values are not stored, because file order restores
    ''' them on load.
    ''' </summary>
    Public Sub SaveFile(ByVal fileName As String)
        Dim settings As New System.Xml.XmlWriterSettings()
        settings.Indent = True
        settings.IndentChars = " "

        Using writer As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(fileName, settings)
            writer.WriteStartDocument()
            writer.WriteStartElement("PRN")
            writer.WriteElementString("TITLE", Title)
            writer.WriteElementString("TEXT", Description)
            writer.WriteElementString("AREA", Area)
            writer.WriteElementString("ALLFILTER", CStr(CanFilter))
            writer.WriteElementString("FILTER", FilterText)
            writer.WriteStartElement("BK")
            Dim a As Integer
            Dim b As Integer
            For b = 1 To Blocks.Count
                writer.WriteStartElement("BKI")
                writer.WriteElementString("KY", Blocks.Item(b).Key)
                writer.WriteElementString("TG", Blocks.Item(b).Tag)
                writer.WriteElementString("NM", Blocks.Item(b).Name)
                writer.WriteStartElement("EL")
                For a = 1 To Blocks.Item(b).Elementi.Count
                    writer.WriteStartElement("ELI")
                    writer.WriteElementString("KY", Blocks.Item(b).Elementi.Item(a).Key)
                    writer.WriteElementString("TG", Blocks.Item(b).Elementi.Item(a).Tag)
                    writer.WriteElementString("CP", Blocks.Item(b).Elementi.Item(a).Caption)
                    writer.WriteElementString("DV", Blocks.Item(b).Elementi.Item(a).DefaultValue)
                    writer.WriteElementString("AL", Blocks.Item(b).Elementi.Item(a).Align)
                    ' An empty FontSize is saved as "N", so a reloaded template always has a size
                    ' code.
                    If Blocks.Item(b).Elementi.Item(a).FontSize = "" Then
                        writer.WriteElementString("FS", "N")
                    Else
                        writer.WriteElementString("FS", Blocks.Item(b).Elementi.Item(a).FontSize)
                    End If
                    writer.WriteEndElement()  'ELI
                Next
                writer.WriteEndElement()  'EL
                writer.WriteEndElement()  'BKI
            Next
            writer.WriteEndElement()  'BK
            writer.WriteEndDocument()
        End Using
    End Sub


    ''' <summary>
    ''' Reads a template written by SaveFile and appends its blocks to the current Blocks without
    ''' clearing them. Any failure, including a block or item key already present, ends the load at
    ''' that point and shows a message box, leaving whatever was added so far.
    ''' </summary>
    Public Sub LoadFile(ByVal fileName As String)
        Try
            Dim xmlDocument As System.Xml.XmlDocument
            Dim xmlDoQc As System.Xml.XmlNode

            xmlDocument = New System.Xml.XmlDocument
            xmlDocument.Load(fileName)
            xmlDoQc = xmlDocument.SelectSingleNode("PRN")
            Title = XMLGetValue(xmlDoQc, "TITLE")
            Description = XMLGetValue(xmlDoQc, "TEXT")
            Area = XMLGetValue(xmlDoQc, "AREA")
            CanFilter = XMLGetValueNum(xmlDoQc, "ALLFILTER")
            FilterText = XMLGetValue(xmlDoQc, "FILTER")
            ' A template without a filter value is treated as "ALL".
            If FilterText = "" Then
                FilterText = "ALL"
            End If

            Dim Bloccelem As System.Xml.XmlNodeList = xmlDocument.SelectNodes("PRN/BK/BKI")
            Dim Bbb As System.Xml.XmlNode
            Dim Elem As System.Xml.XmlNodeList
            Dim Eee As System.Xml.XmlNode
            Dim Elemento As clsPrn_Item
            Dim Blocco As clsPrn_Block
            If Not Bloccelem Is Nothing Then
                For Each Bbb In Bloccelem
                    Blocco = New clsPrn_Block
                    Blocco.Key = XMLGetValue(Bbb, "KY")
                    Blocco.Tag = XMLGetValue(Bbb, "TG")
                    Blocco.Name = XMLGetValue(Bbb, "NM")

                    Elem = Bbb.SelectNodes("EL/ELI")
                    For Each Eee In Elem
                        Elemento = New clsPrn_Item
                        Elemento.Key = XMLGetValue(Eee, "KY")
                        Elemento.Tag = XMLGetValue(Eee, "TG")
                        Elemento.Caption = XMLGetValue(Eee, "CP")
                        Elemento.DefaultValue = XMLGetValue(Eee, "DV")
                        Elemento.Align = XMLGetValue(Eee, "AL")
                        Elemento.FontSize = XMLGetValue(Eee, "FS")
                        ' Items are added in file order, so Add assigns Index 1..n as they appear.
                        Blocco.Elementi.Add(Elemento)
                    Next
                    Me.Blocks.Add(Blocco)
                Next
            End If
        Catch ex As Exception
            MsgBox("Errore sul template di stampa." & vbNewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' One value for the print, identified by its tag, row (Index) and repetition within the row
    ''' (SubIndex).
    ''' </summary>
    Private Class clsPrn_Data
        Public Index As Integer
        Public SubIndex As Integer
        Public Key As String
        Public Tag As String
        Public Text As String
        ReadOnly Property GetValue As String
            Get
                Return Text
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Values keyed "Tag_Index_SubIndex". A second value with the same three parts makes
    ''' Collection.Add throw.
    ''' </summary>
    Private Class colPrn_Data
        Private mcol As New Collection
        Public Function Add(ByVal newObj As clsPrn_Data) As clsPrn_Data
            mcol.Add(newObj, newObj.Key)
            Return newObj
        End Function
        Default Public ReadOnly Property Item(ByVal Index As Integer) As clsPrn_Data
            Get
                Return CType(mcol.Item(Index), clsPrn_Data)
            End Get
        End Property
        ''' <summary>
        ''' A missing key returns a blank record instead of throwing. Its Tag is unset, which
        ''' CreatePrint's Tag &lt;&gt; "" test treats as no data.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal Key As String) As clsPrn_Data
            Get
                Try
                    Return CType(mcol.Item(Key), clsPrn_Data)
                Catch
                    Return New clsPrn_Data
                End Try
            End Get
        End Property

        Public Function Count()
            Return mcol.Count
        End Function
    End Class

    ''' <summary>
    ''' Print buffer. Each line starts with a size code and a type letter, L for text or B for
    ''' barcode, followed by the text and a newline.
    ''' </summary>
    Private OutPut As Text.StringBuilder
    ''' <summary>
    ''' Print width in characters, used for every alignment and separator line. SetNumColPrinter and
    ''' New set it.
    ''' </summary>
    Public MaxColonne As Integer = 0
    Public Cmd_DoppiaAltezza As String = ""
    Public Cmd_AltezzaNormale As String = ""
    Public Cmd_BarCodeStart As String = ""
    Public Cmd_BarCodeEnd As String = ""
    Public Cmd_InizioLinea As String = ""
    Public Cmd_FineLinea As String = ""
    ''' <summary>
    ''' Written as the spool ID and mixed into the checksum.
    ''' </summary>
    Public PrgressivoStampa As Long
    Public Title As String
    Public Description As String
    Public Area As String
    Public CanFilter As Byte
    Public IsFiltered As Boolean
    Public FilterText As String
    Public Blocks As New colPrn_Blocks

    Public Sub ClearData()
        Data = New colPrn_Data
    End Sub
    ''' <summary>
    ''' For example, AddData("ART", "Pen", 1, 0) stores key "ART_1_0", which CreatePrint prints in
    ''' the second row pass of a detail block.
    ''' </summary>
    Public Sub AddData(ByVal Tag As String, ByVal Value As String, Optional ByVal Index As Integer = 0, Optional ByVal SubIndex As Integer = 0)
        Dim Dati As New clsPrn_Data
        With Dati
            .Index = Index
            .SubIndex = SubIndex
            .Tag = Tag
            .Key = Tag & "_" & CStr(Index) & "_" & CStr(SubIndex)
            .Text = Value
        End With
        Data.Add(Dati)
    End Sub


    ''' <summary>
    ''' Puts Label first, then aligns Text within the columns that remain. For example, with width
    ''' 32, Label "Tot " and Text "9.50" aligned right, the result has 24 spaces before "9.50", for
    ''' 32 characters in all.
    ''' </summary>
    Public Function CreateString(ByVal Label As String, ByVal Text As String, ByVal Align As String) As String
        '
        ' Trasforma il testo passato nella stringa da stampare giustificandolo come
        ' richiesto dalla variabile Align
        '
        Dim Temp As String = ""
        Temp = Label
        Select Case Align
            Case Is = "L", ""
                Temp += Text
            Case Is = "C"
                Temp += Align_Center(Text, MaxColonne - Len(Temp))
            Case Is = "R"
                Temp += Align_Right(Text, MaxColonne - Len(Temp))
        End Select
        Return Temp
    End Function

    ''' <summary>
    ''' Uses the same prefix layout as PrintData, so Size is a font code such as "N" or "L".
    ''' </summary>
    Public Sub AddLine(ByVal Size As String, ByVal Line As String)
        '
        ' Aggiunge una linea al Printstring
        '
        OutPut.Append(Size & "L" & Line & vbNewLine)
    End Sub

    Public Function GetText() As String
        Return OutPut.ToString
    End Function

    ''' <summary>
    ''' Only resets the buffer, so the caller fills it with AddLine instead of the template.
    ''' </summary>
    Public Sub CreatePrintManual()
        '
        ' Evita di lavorare con lo schema, è manuale
        '
        OutPut = New Text.StringBuilder()
    End Sub

    ''' <summary>
    ''' For each block, prints every item: fixed items come straight from the template, and data
    ''' items print every value found under Tag_row_0, Tag_row_1 and so on until a key is missing.
    ''' Detail blocks then run again with the next row, until a pass finds no data. Finally it
    ''' appends a separator and footer lines.
    ''' </summary>
    Public Sub CreatePrint()
        OutPut = New Text.StringBuilder()
        'Controllo blocco Elementi Fissi o Dettaglio
        'Controllo Elemento Singolo o Lista
        Dim ThisData As clsPrn_Data
        Dim idxData As Integer
        Dim Value As String
        Dim RowCount As Integer
        Dim IndexElement As Integer
        Dim IndexBlock As Integer
        Dim OkToGo As Boolean
        Dim LoopData As Boolean
        Dim KeyData As String
        Dim IndexLoop As Integer
        For IndexBlock = 1 To Me.Blocks.Count
            RowCount = 0
            ' One pass per row. RowCount is the Index part of the data key.
            Do
                OkToGo = False
                For IndexElement = 1 To Me.Blocks.Item(IndexBlock).Elementi.Count
                    IndexLoop = 0
                    ' Fixed items are appended on every pass, including the last pass of a detail
                    ' block, where no data is found.
                    If Me.Blocks.Item(IndexBlock).Elementi.Item(IndexElement).Fixed Then
                        'Blocco Fisso
                        OutPut.Append(PrintData(Me.Blocks.Item(IndexBlock).Elementi.Item(IndexElement), "") & vbNewLine)

                    Else
                        'Blocco di Elementi Dati
                        Do
                            LoopData = False
                            ' For example, item Tag "ART" on row 0 first looks up "ART_0_0", then
                            ' "ART_0_1", and so on.
                            KeyData = Me.Blocks.Item(IndexBlock).Elementi.Item(IndexElement).Tag & "_" & CStr(RowCount) & "_" & CStr(IndexLoop)
                            ThisData = Data.Item(KeyData)
                            If ThisData.Tag <> "" Then
                                Value = PrintData(Me.Blocks.Item(IndexBlock).Elementi.Item(IndexElement), ThisData.GetValue)
                                If Value <> "" Then OutPut.Append(Value & vbNewLine)
                                OkToGo = True   'Esiste un dato in questa riga
                                LoopData = True
                            End If
                            If LoopData Then
                                IndexLoop += 1
                            Else
                                Exit Do
                            End If
                        Loop
                    End If
                Next
                'Esco da Blocco con una sola riga o stampo sino ad esaurimento dati?
                If OkToGo And Me.Blocks.Item(IndexBlock).isDtl Then
                    RowCount += 1
                Else
                    Exit Do
                End If
            Loop
        Next

        ' Footer lines carry the normal-size text prefix "NL" like other lines.
        OutPut.Append("NL" & StrDup(MaxColonne, "-") & vbNewLine)
        OutPut.Append("NL" & Align_Center("JalraRia: " & My.Resources.Versione & vbNewLine, MaxColonne))
        OutPut.Append("NL" & Align_Center("www.vendor-site.example" & vbNewLine, MaxColonne))
        OutPut.Append("NL" & vbNewLine)
        OutPut.Append("NL" & vbNewLine)
        OutPut.Append("NL" & vbNewLine)
        OutPut.Append("NL" & vbNewLine)
        OutPut.Append("NL" & vbNewLine)
        OutPut.Append("NL" & vbNewLine)
    End Sub
    ''' <summary>
    ''' Returns one print line as FontSize, then "L" or "B", then the text. For example, with width
    ''' 32, Caption "Qta", right alignment and sData "5", the text is "Qta " plus 27 spaces plus
    ''' "5".
    ''' </summary>
    Public Function PrintData(ByRef prnItem As clsPrn_Item, ByVal sData As String) As String
        '
        ' Trasforma in output con la forma giusta il Prn_Item
        '
        Dim Temp As String = ""
        Dim LocalType As String = "L"
        Select Case prnItem.Tag
            Case "EFTEXT"
                Select Case prnItem.Align
                    Case Is = "L", ""
                        Temp = prnItem.DefaultValue
                    Case Is = "C"
                        Temp = Align_Center(prnItem.DefaultValue, MaxColonne)
                    Case Is = "R"
                        Temp = Align_Right(prnItem.DefaultValue, MaxColonne)
                End Select
            Case "EFLINE"
                Temp = StrDup(MaxColonne, "-")
            Case Else
                ' Data tags need at least two characters here, or Substring throws. Tags starting
                ' with "BC" are sent as raw barcode data, with no caption or alignment.
                Select Case prnItem.Tag.Substring(0, 2)
                    Case "BC"
                        'Stampa Barcode
                        LocalType = "B"
                        Temp = sData
                    Case Else
                        If prnItem.Caption <> "" Then
                            Temp = prnItem.Caption & " "
                        End If
                        Select Case prnItem.Align
                            Case Is = "L", ""
                                Temp += sData
                            Case Is = "C"
                                ' Alignment uses only the columns left after the caption.
                                Temp += Align_Center(sData, MaxColonne - Len(Temp))
                            Case Is = "R"
                                Temp += Align_Right(sData, MaxColonne - Len(Temp))
                        End Select
                End Select
        End Select
        Return prnItem.FontSize & LocalType & Temp
    End Function

    ''' <summary>
    ''' Pads the left with half of the free columns, using integer division, and adds nothing on the
    ''' right. For example, "ABC" in 32 columns gets 29 \ 2 = 14 spaces. Text wider than the width
    ''' is returned unchanged, not truncated.
    ''' </summary>
    Private Function Align_Center(ByVal sString As String, ByVal locMaxColonne As Integer) As String
        Dim SpaceCount As Integer
        SpaceCount = ((locMaxColonne) - Len(sString)) \ 2
        If SpaceCount > 0 Then
            Align_Center = StrDup(SpaceCount, " ") & sString
        Else
            Align_Center = sString
        End If
    End Function

    ''' <summary>
    ''' Pads the left with all free columns. Text that is too long is returned as is.
    ''' </summary>
    Private Function Align_Right(ByVal sString As String, ByVal locMaxColonne As Integer) As String
        Dim SpaceCount As Integer
        SpaceCount = locMaxColonne - Len(sString)
        If SpaceCount > 0 Then
            Align_Right = StrDup(SpaceCount, " ") & sString
        Else
            Align_Right = sString
        End If
    End Function

    ''' <summary>
    ''' Picks the width and command strings by printer name, ignoring case. Fields a branch does not
    ''' assign, such as the barcode commands outside "AP 1300", keep their earlier values.
    ''' </summary>
    Public Sub SetNumColPrinter(ByVal PrinterName As String)
        Select Case PrinterName.ToUpper
            Case "MPP"
                MaxColonne = 32
                Cmd_AltezzaNormale = Chr(27) & "!" & Chr(1)
                Cmd_DoppiaAltezza = Chr(27) & "!" & Chr(65)
                Cmd_InizioLinea = ""
                Cmd_FineLinea = ""
            Case "AP 1300"
                MaxColonne = 42
                Cmd_AltezzaNormale = Chr(27) & "!" & Chr(1) & Chr(27) & Chr(50)
                Cmd_DoppiaAltezza = Chr(27) & "!" & Chr(17) & Chr(27) & Chr(50)
                Cmd_BarCodeStart = Chr(29) & "k" & Chr(4)
                Cmd_BarCodeEnd = Chr(0)
                Cmd_InizioLinea = ""
                Cmd_FineLinea = ""
            Case "ZEBRA"
                Cmd_AltezzaNormale = Chr(27) & "!" & Chr(1)
                Cmd_DoppiaAltezza = Chr(27) & "!" & Chr(65)
                Cmd_InizioLinea = "  "
                Cmd_FineLinea = vbNewLine
                MaxColonne = 52
            Case "CUSTOM"
                Cmd_AltezzaNormale = Chr(27) & "!" & Chr(1)
                Cmd_DoppiaAltezza = Chr(27) & "!" & Chr(65)
                Cmd_InizioLinea = ""
                Cmd_FineLinea = ""
                MaxColonne = 32
            Case "INTERNA"
                Cmd_InizioLinea = ""
                Cmd_FineLinea = ""
                MaxColonne = 32
            Case Else
                Cmd_AltezzaNormale = Chr(27) & "!" & Chr(1)
                Cmd_DoppiaAltezza = Chr(27) & "!" & Chr(65)
                Cmd_InizioLinea = ""
                Cmd_FineLinea = ""
                MaxColonne = 32
        End Select
    End Sub
    ''' <summary>
    ''' Starts at 32 columns, the same width that the default printer branch uses.
    ''' </summary>
    Public Sub New()
        MaxColonne = 32
    End Sub
End Class
