''' <summary>
''' Fills a Renvaren AdvancedList with one row per machine. Set curLista, curImageList and TemaMain
''' before calling Init, because GetTemplate reads the image list and the theme.
''' </summary>
Public Class ListaIncassiApparecchiUtility
    ''' <summary>
    ''' The AdvancedList that Init configures and every Add method appends rows to; no method checks
    ''' it for Nothing.
    ''' </summary>
    Public curLista As Renvaren.Controls.AdvancedList.AdvancedList
    Public curImageList As ImageList
    Public TemaMain As VisualTheme.ColorSchema
    ''' <summary>
    ''' Template position used as the selected template for rows of category "CHA". It starts at 2,
    ''' which is ItemSelChange, the third template added. Init sets it to 1 when NoButton is true,
    ''' because then only two templates exist and position 2 would not exist.
    ''' </summary>
    Private SelectedTemplateChange As Int32 = 2

    ''' <summary>
    ''' Adds templates in a fixed order, because rows refer to templates by position. With buttons
    ''' the list is Item=0, ItemSel=1, ItemSelChange=2. With NoButton it is Item=0, ItemSelNoBtn=1.
    ''' Call it before any Add method; a second call would append more templates after the first
    ''' set.
    ''' </summary>
    Public Sub Init(Optional ByVal NoButton As Boolean = False)
        curLista.Templates.Add(Me.GetTemplate("Item"))
        If Not NoButton Then
            curLista.Templates.Add(Me.GetTemplate("ItemSel"))
            curLista.Templates.Add(Me.GetTemplate("ItemSelChange"))
        Else
            curLista.Templates.Add(Me.GetTemplate("ItemSelNoBtn"))
            SelectedTemplateChange = 1
        End If

        curLista.TouchScrolling = True
        curLista.GridLines = True
        curLista.Anchor = AnchorStyles.None

    End Sub


    ''' <summary>
    ''' Appends a row for a machine in stock. The amount column is "0" in both branches, the
    ''' Matricola slot is empty and data(5) carries the machine Key. Unlike AddApparecchio, no
    ''' status prefix is built.
    ''' </summary>
    Public Sub AddApparecchioMagazzino(ByRef CurObj As md_clsApparecchio)
        Dim m As Renvaren.Controls.AdvancedList.Mapping
        Dim row As Renvaren.Controls.AdvancedList.Row

        Dim fields() As String = New String(5) {}, data() As String = New String(5) {}

        fields(0) = "Icona"
        fields(1) = "Nome"
        fields(2) = "incasso"
        fields(3) = "Identificativo"
        fields(4) = "Matricola"
        fields(5) = "Key"

        ' fields(i) names data(i), so both arrays keep the same length and order.
        m = New Renvaren.Controls.AdvancedList.Mapping(fields)
        data(0) = CurObj.Image
        data(1) = CurObj.Nome

        If CurObj.Categoria = "CHA" Then
            data(2) = "0"
        Else
            data(2) = "0"
        End If

        data(3) = CurObj.CodiceApparecchio
        data(4) = ""
        data(5) = CurObj.Key

        ' The first two Row arguments match template positions for the normal and selected state.
        ' Every row draws with Item (0); "CHA" machines use SelectedTemplateChange when selected,
        ' and all others use template 1.
        If CurObj.Categoria = "CHA" Then
            row = New Renvaren.Controls.AdvancedList.Row(0, SelectedTemplateChange, data, m)
        Else
            row = New Renvaren.Controls.AdvancedList.Row(0, 1, data, m)
        End If

        curLista.DataRows.Add(row)
    End Sub

    Public Sub AddApparecchio(ByRef CurObj As md_clsApparecchio)
        Dim m As Renvaren.Controls.AdvancedList.Mapping
        Dim row As Renvaren.Controls.AdvancedList.Row

        Dim fields() As String = New String(4) {}, data() As String = New String(4) {}, TipoElem As String

        fields(0) = "Icona"
        fields(1) = "Nome"
        fields(2) = "incasso"
        fields(3) = "Identificativo"
        fields(4) = "Matricola"


        m = New Renvaren.Controls.AdvancedList.Mapping(fields)
        TipoElem = ""

        ' TipoElem collects one letter per pending condition, in the fixed order A, R, S. A is
        ' added when the Acconti total for "P" is non-zero (negative included), R when
        ' HopperSaldoRefillSoc is positive and S when IdIncassoSospeso is positive. Example: total
        ' 50, refill 0 and suspended id 7 give "AS", shown as "(AS) " before the name; with no
        ' letters there is no prefix.
        If CurObj.Acconti.Totale("P") <> 0 Then TipoElem = "A"

        If CurObj.HopperSaldoRefillSoc > 0 Then TipoElem &= "R"
        If CurObj.IdIncassoSospeso > 0 Then TipoElem &= "S"

        If TipoElem <> "" Then TipoElem = "(" & TipoElem & ") "

        data(0) = CurObj.Image
        data(1) = TipoElem & CurObj.Nome

        ' CHA machines show the updated hopper balance. Others show the sum of the two shares,
        ' e.g. QuotaEsattore 30 plus ParteLocale 12.5 gives 42.5, formatted with the current
        ' culture's currency format.
        If CurObj.Categoria = "CHA" Then
            data(2) = FormatCurrency(CurObj.HopperSaldoAggiornato)
        Else
            data(2) = FormatCurrency(CurObj.QuotaEsattore + CurObj.ParteLocale)
        End If
        data(3) = CurObj.CodiceApparecchio
        ' This row has only five slots and no Key, unlike AddApparecchioMagazzino.
        data(4) = CurObj.StatoAttivita

        If CurObj.Categoria = "CHA" Then
            row = New Renvaren.Controls.AdvancedList.Row(0, SelectedTemplateChange, data, m)
        Else
            row = New Renvaren.Controls.AdvancedList.Row(0, 1, data, m)
        End If

        curLista.DataRows.Add(row)
    End Sub

    ''' <summary>
    ''' Adds a plain row for a counter result. CodeId fills both the name slot and the Key slot,
    ''' Status goes in the amount column and Msg in the identifier column. The icon is fixed at "0"
    ''' and the selected template is always 1, whatever Init chose.
    ''' </summary>
    Public Sub AddApparecchioContatore(ByVal CodeId As String, Status As String, Msg As String)
        Dim m As Renvaren.Controls.AdvancedList.Mapping
        Dim row As Renvaren.Controls.AdvancedList.Row

        Dim fields() As String = New String(5) {}, data() As String = New String(5) {}

        fields(0) = "Icona"
        fields(1) = "Nome"
        fields(2) = "incasso"
        fields(3) = "Identificativo"
        fields(4) = "Matricola"
        fields(5) = "Key"

        m = New Renvaren.Controls.AdvancedList.Mapping(fields)
        data(0) = "0"
        data(1) = CodeId
        data(2) = Status
        data(3) = Msg
        data(4) = ""
        data(5) = CodeId
        row = New Renvaren.Controls.AdvancedList.Row(0, 1, data, m)

        curLista.DataRows.Add(row)
    End Sub

    ''' <summary>
    ''' Builds a new template on each call, with a new CellUtility that shares this class's image
    ''' list. Heights are multiplied by ZoomFactor, and an unknown Tipo returns an empty template.
    ''' </summary>
    Private Function GetTemplate(ByVal Tipo As String) As Renvaren.Controls.AdvancedList.RowTemplate
        Dim tmpltDrag As New Renvaren.Controls.AdvancedList.RowTemplate
        Dim cu As New CellUtility

        cu.curImageList = Me.curImageList

        Select Case Tipo

            Case "Item"

                tmpltDrag.CellTemplates.Add(cu.CellImage(0, 1, 2, 20, 20))
                tmpltDrag.CellTemplates.Add(cu.CellTextBig("Nome", False, 1, 24, 2, 134, 16, TemaMain))
                tmpltDrag.CellTemplates.Add(cu.CellTextBigRight("Importo", False, 2, 144, 2, 116, 16, TemaMain))
                tmpltDrag.CellTemplates.Add(cu.CellTextSmall("Matricola", False, 3, 24, 20, 90, 16, TemaMain))
                tmpltDrag.CellTemplates.Add(cu.CellTextSmallRightBold("Info", True, 4, 116, 20, 100, 16, TemaMain))

                tmpltDrag.BackColor = Me.TemaMain.BackColor.Normal
                tmpltDrag.Height = 34 * ZoomFactor


            ' The selected layout keeps the same five cells and adds three buttons on a second
            ' line at y=38, 22 high. The height therefore grows to 62, enough for 38+22=60.
            Case "ItemSel"

                tmpltDrag.CellTemplates.Add(cu.CellImage(0, 1, 2, 20, 20))
                tmpltDrag.CellTemplates.Add(cu.CellTextBig("Nome", True, 1, 24, 2, 134, 16, TemaMain))
                tmpltDrag.CellTemplates.Add(cu.CellTextBigRight("Importo", True, 2, 144, 2, 116, 16, TemaMain))
                tmpltDrag.CellTemplates.Add(cu.CellTextSmall("Identificativo", True, 3, 24, 20, 90, 16, TemaMain))
                tmpltDrag.CellTemplates.Add(cu.CellTextSmallRightBold("Info", True, 4, 116, 20, 100, 16, TemaMain))

                tmpltDrag.CellTemplates.Add(cu.CellBtn("Incasso", "N", 26, 38, 62, 22))
                tmpltDrag.CellTemplates.Add(cu.CellBtn("Hopper", "N", 92, 38, 58, 22))
                tmpltDrag.CellTemplates.Add(cu.CellBtn("Acconto", "N", 154, 38, 66, 22))



                tmpltDrag.BackColor = Me.TemaMain.BackColor.Selected
                tmpltDrag.Height = 62 * ZoomFactor

            ' Same as ItemSel, except that the big text cell is named "Change" and a single Change
            ' button replaces the three buttons.
            Case "ItemSelChange"
                tmpltDrag.CellTemplates.Add(cu.CellImage(0, 1, 2, 20, 20))
                tmpltDrag.CellTemplates.Add(cu.CellTextBig("Change", True, 1, 24, 2, 134, 16, TemaMain))
                tmpltDrag.CellTemplates.Add(cu.CellTextBigRight("Importo", True, 2, 144, 2, 116, 16, TemaMain))
                tmpltDrag.CellTemplates.Add(cu.CellTextSmall("Identificativo", True, 3, 24, 20, 90, 16, TemaMain))
                tmpltDrag.CellTemplates.Add(cu.CellTextSmallRightBold("Info", True, 4, 116, 20, 100, 16, TemaMain))

                tmpltDrag.CellTemplates.Add(cu.CellBtn("Change", "N", 46, 38, 70, 22))

                tmpltDrag.BackColor = Me.TemaMain.BackColor.Selected
                tmpltDrag.Height = 62 * ZoomFactor

            ' Uses the selected colour but has no buttons, so it keeps the 34 height of Item.
            Case "ItemSelNoBtn"

                tmpltDrag.CellTemplates.Add(cu.CellImage(0, 1, 2, 20, 20))
                tmpltDrag.CellTemplates.Add(cu.CellTextBig("Nome", True, 1, 24, 2, 134, 16, TemaMain))
                tmpltDrag.CellTemplates.Add(cu.CellTextBigRight("Importo", True, 2, 144, 2, 116, 16, TemaMain))
                tmpltDrag.CellTemplates.Add(cu.CellTextSmall("Identificativo", True, 3, 24, 20, 90, 16, TemaMain))
                tmpltDrag.CellTemplates.Add(cu.CellTextSmallRightBold("Info", True, 4, 116, 20, 100, 16, TemaMain))

                tmpltDrag.BackColor = Me.TemaMain.BackColor.Selected
                tmpltDrag.Height = 34 * ZoomFactor

        End Select

        Return tmpltDrag

    End Function

End Class
