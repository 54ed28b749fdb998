' Builds a list of labelled values with optional detail lines and action buttons. Init registers
' six templates, and their order fixes their indices: 0 TitleItem, 1 RowItem, 2 RowItemDtl, 3
' RowItemSel, 4 RowItemBtn, 5 RowItemDtlSel. Each Add method passes a normal and a selected index
' to Row, so RowItem pairs with 3 and RowItemDtl with 5. Most rows begin with a tipo string,
' derived from Key and the amount, that feeds the image cell built at column 0. Set curLista,
' curImageList, TemaMain and TemaTitolo before calling Init.
Imports Renvaren.Controls.AdvancedList

Public Class ListaVariabiliIncassoUtility


    Public curLista As AdvancedList
    Public curImageList As ImageList

    'Variabili per i colori del tema grafico
    Public TemaMain As VisualTheme.ColorSchema
    Public TemaTitolo As VisualTheme.ColorSchema

    Public Sub Init()

        Me.curLista.Templates.Add(GetTemplate("TitleItem"))
        Me.curLista.Templates.Add(GetTemplate("RowItem"))


        ' Reordering these calls shifts the indices that AddImporto, AddInfo, AddInfoBtn and
        ' AddImportoDtl pass to Row, so rows would be drawn with the wrong layout.
        Me.curLista.Templates.Add(GetTemplate("RowItemDtl"))
        Me.curLista.Templates.Add(GetTemplate("RowItemSel"))
        Me.curLista.Templates.Add(GetTemplate("RowItemBtn"))
        Me.curLista.Templates.Add(GetTemplate("RowItemDtlSel"))


        Me.curLista.TouchScrolling = True
        Me.curLista.GridLines = True

        curLista.Anchor = AnchorStyles.None
    End Sub

    Public Sub AddTitolo(ByVal Titolo As String)
        Dim curFields As String() = {Titolo, ""}
        ' Title rows use template 0 in both states, so selecting one does not change its look.
        Dim r As New Row(0, 0, curFields)
        Me.curLista.DataRows.Add(r)
    End Sub

    Public Sub AddImporto(ByVal Testo As String, ByVal Importo As Double, ByVal Key As String, Optional ByVal doNotFormat As Boolean = False)
        Dim tipo As String
        ' If Key is empty, tipo is "2" whatever the amount. If Key is set, a non-zero amount gives
        ' "1" and zero gives "0". Examples: Key "A" with Importo 0 gives "0"; Key "" with Importo
        ' 5 gives "2".
        If Key <> "" Then
            If Importo <> 0 Then
                tipo = "1"
            Else
                tipo = "0"
            End If

        Else
            tipo = "2"
        End If
        ' Key goes last, after the three displayed columns, so it travels with the row without a
        ' cell to show it.
        Dim curFields As String() = {tipo, Testo, If(doNotFormat, CStr(Importo), FormatNumber(Importo, 2)), Key}
        Dim r As New Row(1, 3, curFields)
        Me.curLista.DataRows.Add(r)
    End Sub

    Public Sub AddInfo(ByVal Testo As String, ByVal Info As String, ByVal Key As String)
        ' Same tipo rule as AddImporto but with no amount check: "1" when Key is non-empty,
        ' otherwise "2".
        Dim tipo As String = "2"
        If Key <> "" Then
            tipo = "1"
        End If
        Dim curFields As String() = {tipo, Testo, Info, Key}
        Dim r As New Row(1, 3, curFields)
        Me.curLista.DataRows.Add(r)
    End Sub

    Public Sub AddInfoBtn(ByVal Testo As String, ByVal Info As String, ByVal Key As String, ByVal Image As String)
        ' Here the caller passes the image value directly rather than a computed tipo. Template 4
        ' is used for both states, so a button row looks the same when selected.
        Dim curFields As String() = {Image, Testo, Info, Key}
        Dim r As New Row(4, 4, curFields)
        Me.curLista.DataRows.Add(r)
    End Sub

    Public Sub AddImportoDtl(ByVal Testo As String, ByVal Importo As String, ByVal Key As String, ByVal DtlLbl As String, ByVal DtlData As String, ByVal dtlParziale As String)
        Dim tipo As String = "0"
        ' CDbl parses Importo with the current culture and throws InvalidCastException on text
        ' that is not a number. The string itself is stored as given, not reformatted.
        If CDbl(Importo) <> 0 Then
            tipo = "1"
        End If
        ' There are eight fields: columns 0 to 6 feed the seven RowItemDtl cells, the literal
        ' "Par:" sits before the partial value as its label, and Key comes last.
        Dim curFields As String() = {tipo, Testo, Importo, DtlLbl, DtlData, "Par:", dtlParziale, Key}
        Dim r As New Row(2, 5, curFields)
        Me.curLista.DataRows.Add(r)
    End Sub

    Private Function GetTemplate(ByVal Tipo As String) As RowTemplate
        Dim t As RowTemplate
        Dim c As CellUtility
        t = New RowTemplate
        c = New CellUtility
        c.curImageList = Me.curImageList
        Select Case Tipo
            Case "TitleItem"
                t.CellTemplates.Add(c.CellTextBig("Titolo", False, 0, 1, 3, 200, 14, TemaTitolo))
                t.BackColor = TemaTitolo.BackColor.Normal
                t.Height = 24 * ZoomFactor
            Case "RowItem"
                ' Here the image cell gets an explicit 16x16 box at offset 1,2, unlike the
                ' single-argument form used by the other list helpers.
                t.CellTemplates.Add(c.CellImage(0, 1, 2, 16, 16))
                t.CellTemplates.Add(c.CellTextSmall("Testo", False, 1, 18, 1, 130, 16, TemaMain))
                t.CellTemplates.Add(c.CellTextSmallRightBold("Importo", False, 2, 110, 1, 130, 16, TemaMain))
                t.BackColor = TemaMain.BackColor.Normal
                t.Height = 22 * ZoomFactor
            Case "RowItemSel"
                t.CellTemplates.Add(c.CellImage(0, 1, 2, 16, 16))
                t.CellTemplates.Add(c.CellTextSmall("Testo", True, 1, 18, 1, 130, 16, TemaMain))
                t.CellTemplates.Add(c.CellTextSmallRight("Importo", True, 2, 110, 1, 120, 16, TemaMain))
                t.BackColor = TemaMain.BackColor.Selected
                t.Height = 22 * ZoomFactor

                'Riga dettaglio senza colore
            Case "RowItemDtl"
                t.CellTemplates.Add(c.CellImage(0, 1, 2, 16, 16))
                t.CellTemplates.Add(c.CellTextSmall("Testo", False, 1, 18, 1, 130, 16, TemaMain))
                t.CellTemplates.Add(c.CellTextSmallRightBold("Importo", False, 2, 110, 2, 120, 16, TemaMain))
                t.CellTemplates.Add(c.CellEtichetta("LblData", False, 3, 18, 18, 60, 16, TemaMain))
                t.CellTemplates.Add(c.CellTextSmallRight("Data", False, 4, 55, 18, 85, 16, TemaMain))
                t.CellTemplates.Add(c.CellEtichetta("LblData", False, 5, 143, 18, 40, 16, TemaMain))
                t.CellTemplates.Add(c.CellTextSmallRightBold("Parziale", False, 6, 160, 18, 85, 16, TemaMain))
                t.BackColor = TemaMain.BackColor.Normal
                t.Height = 36 * ZoomFactor

                'Riga dettaglio con colore
            Case "RowItemDtlSel"
                t.CellTemplates.Add(c.CellImage(0, 1, 2, 16, 16))
                t.CellTemplates.Add(c.CellTextSmall("Testo", True, 1, 18, 1, 130, 16, TemaMain))
                t.CellTemplates.Add(c.CellTextSmallRightBold("Importo", True, 2, 110, 2, 120, 16, TemaMain))
                t.CellTemplates.Add(c.CellEtichetta("LblData", True, 3, 18, 18, 60, 16, TemaMain))
                t.CellTemplates.Add(c.CellTextSmallRight("Data", True, 4, 55, 18, 85, 16, TemaMain))
                t.CellTemplates.Add(c.CellEtichetta("LblData", True, 5, 143, 18, 40, 16, TemaMain))
                t.CellTemplates.Add(c.CellTextSmallRightBold("Parziale", True, 6, 160, 18, 85, 16, TemaMain))
                t.BackColor = TemaMain.BackColor.Selected
                t.Height = 36 * ZoomFactor
            Case "RowItemBtn"
                t.CellTemplates.Add(c.CellImage(0, 1, 2, 16, 16))
                t.CellTemplates.Add(c.CellTextSmall("Testo", False, 1, 18, 1, 120, 16, TemaMain))
                ' The Esegui button replaces the amount column and is built without a theme
                ' argument.
                t.CellTemplates.Add(c.CellBtnCaption("Esegui", 2, "E", 140, 1, 84, 20))
                t.BackColor = TemaMain.BackColor.Normal
                t.Height = 22 * ZoomFactor
        End Select
        Return t
    End Function

End Class
