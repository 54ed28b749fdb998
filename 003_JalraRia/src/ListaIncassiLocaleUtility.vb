''' <summary>
''' Builds a scrolling list of section titles, labelled amounts, info rows, and entries for payments
''' on account, movements, discounts and suspended items. Init runs first and adds six templates in
''' a fixed order: TitleItemBtn 0, TitleItem 1, RowItem 2, RowItemSel 3, RowItemBtn 4,
''' RowItemBtn_Mono 5. The Add methods pass these positions to each Row as the normal template and
''' then the selected template. Each Add method appends one row, so rows appear in call order. Entry
''' rows carry a Key prefixed with "ACC", "SCO", "SOS" or a caller-supplied prefix, so one list can
''' mix record kinds.
''' </summary>
Public Class ListaIncassiLocaleUtility
    Public curLista As Renvaren.Controls.AdvancedList.AdvancedList
    Public curImageList As ImageList
    Public TemaMain As VisualTheme.ColorSchema
    ''' <summary>
    ''' Colour scheme used only by the two title templates; every other row uses TemaMain.
    ''' </summary>
    Public TemaTitolo As VisualTheme.ColorSchema

    Public Sub Init()
        curLista.Templates.Add(Me.GetTemplate("TitleItemBtn"))
        curLista.Templates.Add(Me.GetTemplate("TitleItem"))
        curLista.Templates.Add(Me.GetTemplate("RowItem"))
        curLista.Templates.Add(Me.GetTemplate("RowItemSel"))
        curLista.Templates.Add(Me.GetTemplate("RowItemBtn"))
        curLista.Templates.Add(Me.GetTemplate("RowItemBtn_Mono"))

        curLista.TouchScrolling = True
        curLista.GridLines = True
        curLista.Anchor = AnchorStyles.None
    End Sub


    ''' <summary>
    ''' Titles use no Mapping, and Data(1) holds Key. With a button the row uses template 0 in both
    ''' states, otherwise template 1, so titles never switch to a selected look.
    ''' </summary>
    Public Sub AddTitolo(ByVal Titolo As String, Optional ByVal HasButton As Boolean = False, Optional ByVal Key As String = "")
        Dim row As Renvaren.Controls.AdvancedList.Row, Data(1) As String
        Data(0) = Titolo
        Data(1) = Key

        If HasButton Then
            row = New Renvaren.Controls.AdvancedList.Row(0, 0, Data)
        Else
            row = New Renvaren.Controls.AdvancedList.Row(1, 1, Data)
        End If

        curLista.DataRows.Add(row)
    End Sub

    ''' <summary>
    ''' Amount row that uses RowItem (2) in both states, so it shows no buttons when selected. Icona
    ''' defaults to image "2".
    ''' </summary>
    Public Sub AddImporto(ByVal Testo As String, ByVal Importo As Double, Optional ByVal doNotFormat As Boolean = False, Optional ByVal Icona As String = "2")
        Dim row As Renvaren.Controls.AdvancedList.Row, Data(2) As String
        Data(0) = Icona
        Data(1) = Testo

        ' With doNotFormat, the Double becomes a string through implicit conversion in the current
        ' culture, e.g. 3.5 becomes "3.5" or "3,5". Otherwise FormatNumber gives two decimals,
        ' e.g. 1234.5 becomes "1,234.50" under en-US settings.
        If doNotFormat Then
            Data(2) = Importo
        Else
            Data(2) = FormatNumber(Importo, 2)
        End If


        row = New Renvaren.Controls.AdvancedList.Row(2, 2, Data)
        curLista.DataRows.Add(row)
    End Sub

    ''' <summary>
    ''' Uses the same template as AddImporto, but the third slot holds a free label instead of a
    ''' number.
    ''' </summary>
    Public Sub AddInfo(ByVal Testo As String, ByVal Etichetta As String, Optional ByVal Image As String = "2")
        Dim row As Renvaren.Controls.AdvancedList.Row, Data(2) As String
        Data(0) = Image
        Data(1) = Testo
        Data(2) = Etichetta
        row = New Renvaren.Controls.AdvancedList.Row(2, 2, Data)
        curLista.DataRows.Add(row)
    End Sub

    ''' <summary>
    ''' Uses RowItemBtn (4) in both states, with the Esegui button; the Key goes in the fourth slot.
    ''' </summary>
    Public Sub AddInfoBtn(ByVal Testo As String, ByVal Info As String, ByVal Key As String, ByVal Image As String)
        Dim row As Renvaren.Controls.AdvancedList.Row, Data(3) As String
        Data(0) = Image
        Data(1) = Testo
        Data(2) = Info
        Data(3) = Key
        row = New Renvaren.Controls.AdvancedList.Row(4, 4, Data)
        curLista.DataRows.Add(row)
    End Sub

    ''' <summary>
    ''' By default the row switches to RowItemSel (3) when selected, which offers Modifica and
    ''' Cancella, and uses icon "1". A Locked entry stays on RowItem (2) when selected and uses icon
    ''' "2".
    ''' </summary>
    Public Sub AddAcconto(ByRef CurObj As md_clsAcconto)
        Dim m As Renvaren.Controls.AdvancedList.Mapping
        Dim row As Renvaren.Controls.AdvancedList.Row

        Dim fields() As String = New String(3) {}, data() As String = New String(3) {}
        Dim TemplateNum As Integer = 3, TemplateIcon As String = "1"

        If CurObj.Locked Then
            TemplateNum = 2 : TemplateIcon = "2"
        End If

        fields(0) = "icona"
        fields(1) = "Descrizione"
        fields(2) = "Importo"
        fields(3) = "Key"

        m = New Renvaren.Controls.AdvancedList.Mapping(fields)

        ' Tipo "D" shows the short date indented by two spaces and forces icon "8". This overrides
        ' the lock icon but keeps the template chosen above.
        If CurObj.Tipo = "D" Then
            data(1) = "  " & MAIN_FormatDataShort(CurObj.Data)
            TemplateIcon = "8"
        Else
            data(1) = CurObj.TipoText
        End If

        data(0) = TemplateIcon
        data(2) = FormatNumber(CurObj.Importo, 2)
        ' The "ACC" prefix keeps these keys apart from the SCO and SOS keys in the same list.
        data(3) = "ACC" & CurObj.Key

        row = New Renvaren.Controls.AdvancedList.Row(2, TemplateNum, data, m)

        curLista.DataRows.Add(row)
    End Sub

    ''' <summary>
    ''' Movements always use icon "1" and switch to RowItemSel when selected. The key prefix comes
    ''' from PreKey, so the caller decides how these rows are told apart.
    ''' </summary>
    Public Sub AddMovimento(ByRef CurObj As md_clsMovimento, ByVal PreKey As String)
        Dim m As Renvaren.Controls.AdvancedList.Mapping
        Dim row As Renvaren.Controls.AdvancedList.Row

        Dim fields() As String = New String(3) {}, data() As String = New String(3) {}
        Dim TemplateNum As Integer = 3, TemplateIcon As String = "1"

        fields(0) = "icona"
        fields(1) = "Descrizione"
        fields(2) = "Importo"
        fields(3) = "Key"

        m = New Renvaren.Controls.AdvancedList.Mapping(fields)
        data(0) = TemplateIcon
        data(1) = CurObj.Descrizione
        ' The third FormatNumber argument forces a leading zero, e.g. 0.5 becomes "0.50".
        data(2) = FormatNumber(CurObj.Importo, 2, True)
        data(3) = PreKey & CurObj.Key


        row = New Renvaren.Controls.AdvancedList.Row(2, TemplateNum, data, m)

        curLista.DataRows.Add(row)
    End Sub

    ''' <summary>
    ''' No lock check is made here: discounts always use icon "1", switch to RowItemSel when
    ''' selected and get the key prefix "SCO".
    ''' </summary>
    Public Sub AddSconto(ByRef CurObj As md_clsSconto)
        Dim m As Renvaren.Controls.AdvancedList.Mapping
        Dim row As Renvaren.Controls.AdvancedList.Row

        Dim fields() As String = New String(3) {}, data() As String = New String(3) {}
        Dim TemplateNum As Integer = 3, TemplateIcon As String = "1"

        fields(0) = "icona"
        fields(1) = "Descrizione"
        fields(2) = "Importo"
        fields(3) = "Key"

        m = New Renvaren.Controls.AdvancedList.Mapping(fields)
        data(0) = TemplateIcon
        data(1) = CurObj.TipoText
        data(2) = FormatNumber(CurObj.Importo, 2, True)
        data(3) = "SCO" & CurObj.Key


        row = New Renvaren.Controls.AdvancedList.Row(2, TemplateNum, data, m)

        curLista.DataRows.Add(row)
    End Sub

    Public Sub AddSospeso(ByRef CurObj As md_clsSospeso)
        Dim m As Renvaren.Controls.AdvancedList.Mapping
        Dim row As Renvaren.Controls.AdvancedList.Row

        Dim fields() As String = New String(3) {}, data() As String = New String(3) {}
        Dim TemplateNum As Integer = 3, TemplateIcon As String = "1"

        ' Selected template choice: unlocked gives 3 (Modifica/Cancella). Locked with Tipo "D"
        ' gives 5 (Rientro button, icon "1"). Locked otherwise gives 2 (no buttons, icon "2").
        If CurObj.Locked Then
            If CurObj.Tipo = "D" Then
                TemplateNum = 5 : TemplateIcon = "1"
            Else
                TemplateNum = 2 : TemplateIcon = "2"
            End If
        End If


        fields(0) = "icona"
        fields(1) = "Descrizione"
        fields(2) = "Importo"
        fields(3) = "Key"

        m = New Renvaren.Controls.AdvancedList.Mapping(fields)
        data(0) = TemplateIcon
        data(1) = CurObj.TipoText
        ' No digit count is passed, so FormatNumber uses the regional default instead of the fixed
        ' two decimals used by the other entries.
        data(2) = FormatNumber(CurObj.Importo)
        data(3) = "SOS" & CurObj.Key

        row = New Renvaren.Controls.AdvancedList.Row(2, TemplateNum, data, m)

        curLista.DataRows.Add(row)
    End Sub

    ''' <summary>
    ''' Builds a new template on each call. Heights scale by ZoomFactor, and an unknown Tipo yields
    ''' an empty template.
    ''' </summary>
    Private Function GetTemplate(ByVal Tipo As String) As Renvaren.Controls.AdvancedList.RowTemplate
        Dim tmpltDrag As New Renvaren.Controls.AdvancedList.RowTemplate
        Dim cu As New CellUtility
        cu.curImageList = Me.curImageList

        Select Case Tipo

            ' The title text ends at x=160, where the Nuovo button starts. A height of 28 fits the
            ' 24-high button placed at y=2.
            Case "TitleItemBtn"
                tmpltDrag.CellTemplates.Add(cu.CellTextBig("Titolo", False, 0, 2, 5, 160, 14, TemaTitolo))
                tmpltDrag.CellTemplates.Add(cu.CellBtn("Nuovo", "N", 160, 2, 56, 24))
                tmpltDrag.BackColor = Me.TemaTitolo.BackColor.Normal
                tmpltDrag.Height = 28 * ZoomFactor

            Case "TitleItem"
                tmpltDrag.CellTemplates.Add(cu.CellTextBig("Titolo", False, 0, 2, 3, 180, 14, TemaTitolo))
                tmpltDrag.BackColor = Me.TemaTitolo.BackColor.Normal
                tmpltDrag.Height = 26 * ZoomFactor

            Case "RowItem"
                tmpltDrag.CellTemplates.Add(cu.CellImage(0, 1, 2, 16, 16))
                tmpltDrag.CellTemplates.Add(cu.CellTextSmall("Testo", False, 1, 18, 1, 140, 16, TemaMain))
                tmpltDrag.CellTemplates.Add(cu.CellTextSmallRightBold("Importo", False, 2, 100, 1, 130, 16, TemaMain))
                tmpltDrag.BackColor = Me.TemaMain.BackColor.Normal
                tmpltDrag.Height = 20 * ZoomFactor

            ' The buttons sit on a second line at y=24 and are 24 high. A height of 52 leaves room
            ' for the 48 they need.
            Case "RowItemSel"
                tmpltDrag.CellTemplates.Add(cu.CellImage(0, 1, 2, 16, 16))
                tmpltDrag.CellTemplates.Add(cu.CellTextSmall("Testo", True, 1, 18, 1, 140, 16, TemaMain))
                tmpltDrag.CellTemplates.Add(cu.CellTextSmallRightBold("Importo", True, 2, 100, 2, 130, 16, TemaMain))
                tmpltDrag.CellTemplates.Add(cu.CellBtn("Modifica", "E", 36, 24, 86, 24))
                tmpltDrag.CellTemplates.Add(cu.CellBtn("Cancella", "D", 144, 24, 70, 24))
                tmpltDrag.BackColor = Me.TemaMain.BackColor.Selected
                tmpltDrag.Height = 52 * ZoomFactor

            Case "RowItemBtn"
                tmpltDrag.CellTemplates.Add(cu.CellImage(0, 1, 2, 16, 16))
                tmpltDrag.CellTemplates.Add(cu.CellTextSmall("Testo", False, 1, 18, 1, 120, 16, TemaMain))
                tmpltDrag.CellTemplates.Add(cu.CellBtnCaption("Esegui", 2, "E", 150, 1, 68, 20))
                tmpltDrag.BackColor = Me.TemaMain.BackColor.Normal
                tmpltDrag.Height = 22 * ZoomFactor

            ' Like RowItemSel but with a single Rientro button. Only AddSospeso uses it, for
            ' locked entries of Tipo "D".
            Case "RowItemBtn_Mono"
                tmpltDrag.CellTemplates.Add(cu.CellImage(0, 1, 2, 16, 16))
                tmpltDrag.CellTemplates.Add(cu.CellTextSmall("Testo", True, 1, 18, 1, 140, 16, TemaMain))
                tmpltDrag.CellTemplates.Add(cu.CellTextSmallRightBold("Importo", True, 2, 100, 2, 130, 16, TemaMain))
                tmpltDrag.CellTemplates.Add(cu.CellBtn("Rientro", "E", 120, 24, 86, 24))
                tmpltDrag.BackColor = Me.TemaMain.BackColor.Selected
                tmpltDrag.Height = 52 * ZoomFactor
        End Select

        Return tmpltDrag
    End Function

End Class
