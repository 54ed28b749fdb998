' Fills a touch-scrolling AdvancedList with money movements. Init registers four row templates,
' the Add methods each append one data row for a movement or an info line, and AddFooter sets a
' total row. Each data row is built from two parallel string arrays: field names wrapped in a
' Mapping, and display values. Rows are tied to templates by their position in curLista.Templates.
' Init must run first, after curLista, curImageList and the three themes are set, because
' GetTemplate reads those fields and the rows refer to template positions that exist only once
' Init has added them.
Imports Renvaren.Controls.AdvancedList

Public Class ListaMovimentiUtility
    Public curLista As AdvancedList
    Public curImageList As ImageList
    ''' <summary>
    ''' Set back to 0 by each call to Init.
    ''' </summary>
    Public selectedIndex As Integer
    Public TipoMovimento As String
    Public TemaMain As VisualTheme.ColorSchema
    Public TemaInfo As VisualTheme.ColorSchema
    Public TemaFooter As VisualTheme.ColorSchema

    ''' <summary>
    ''' Templates are added in a fixed order: InfoItem at position 0, Item at 1, ItemSel at 2 and
    ''' Footer at 3. AddRigaInfo, AddMovimento, AddUtilizzoFondo and AddFooter pass these positions
    ''' as numbers, so reordering these four lines breaks them.
    ''' </summary>
    Public Sub Init()
        selectedIndex = 0
        curLista.Templates.Add(GetTemplate("InfoItem"))
        curLista.Templates.Add(GetTemplate("Item"))
        curLista.Templates.Add(GetTemplate("ItemSel"))
        curLista.Templates.Add(GetTemplate("Footer"))


        curLista.TouchScrolling = True
        curLista.GridLines = True

        'DA INSERIRE SEMPRE ALLA FINE DELL'INIT per impostare lo stato del listbox
        curLista.Anchor = AnchorStyles.None
    End Sub

    ''' <summary>
    ''' Uses the Footer template at position 3 and shows the total in the current culture's currency
    ''' format with two decimals. Each call assigns FooterRow again, so only the last total is
    ''' shown.
    ''' </summary>
    Public Sub AddFooter(ByVal Totale As Double)
        Dim HeaderValues As String() = {"TOTALE: ", FormatCurrency(Totale, 2)}
        Dim hr As HeaderRow = New HeaderRow(3, HeaderValues)
        curLista.FooterRow = hr
    End Sub

    ''' <summary>
    ''' Same layout and field names as AddMovimento, except that the causale is the fixed text
    ''' "Utilizzo fondo" rather than a lookup in MyParameters.Causali.
    ''' </summary>
    Public Sub AddUtilizzoFondo(ByRef CurObj As md_clsMovimento)
        ' An upper bound of 8 gives nine slots. row holds each field name and mpg the value at the
        ' same index, so both arrays must keep the same size and order.
        Dim row(8) As String
        Dim mpg(8) As String

        row(0) = "Icona" : mpg(0) = CurObj.getIcona()
        row(1) = "LblData" : mpg(1) = "Data"
        row(2) = "DATA" : mpg(2) = MAIN_FormatDataShort(CurObj.Data)
        row(3) = "Causale" : mpg(3) = "Utilizzo fondo"
        row(4) = "LblLocale" : mpg(4) = "Locale:"
        ' An IdLocale of 0 shows "(non indicato)". Any other id is looked up in MyLocaliLst under
        ' "L" plus the id, so 12 becomes "L12".
        row(5) = "Locale" : If CurObj.IdLocale <> 0 Then mpg(5) = MyLocaliLst("L" & CurObj.IdLocale).Nome Else mpg(5) = "(non indicato)"
        row(6) = "LblImporto" : mpg(6) = "Importo:"
        row(7) = "Importo" : mpg(7) = FormatNumber(CurObj.Importo, 2)
        row(8) = "Key" : mpg(8) = CurObj.Key

        Dim um As Mapping = New Mapping(row)
        ' 1 and 2 are the positions of the Item and ItemSel templates added by Init.
        Dim r As New Row(1, 2, mpg, um)
        curLista.DataRows.Add(r)
    End Sub

    Public Sub AddMovimento(ByRef CurObj As md_clsMovimento)
        Dim row(8) As String
        Dim mpg(8) As String

        row(0) = "Icona" : mpg(0) = CurObj.getIcona()
        row(1) = "LblData" : mpg(1) = "Data"
        row(2) = "DATA" : mpg(2) = MAIN_FormatDataShort(CurObj.Data)
        ' The causale text comes from a lookup by both IdCausale and the movement type.
        row(3) = "Causale" : mpg(3) = MyParameters.Causali.Find(CurObj.IdCausale, CurObj.Tipo)
        row(4) = "LblLocale" : mpg(4) = "Locale:"
        row(5) = "Locale" : If CurObj.IdLocale <> 0 Then mpg(5) = MyLocaliLst("L" & CurObj.IdLocale).Nome Else mpg(5) = "(non indicato)"
        row(6) = "LblImporto" : mpg(6) = "Importo:"
        row(7) = "Importo" : mpg(7) = FormatNumber(CurObj.Importo, 2)
        row(8) = "Key" : mpg(8) = CurObj.Key

        Dim um As Mapping = New Mapping(row)
        Dim r As New Row(1, 2, mpg, um)
        curLista.DataRows.Add(r)
    End Sub

    ''' <summary>
    ''' Uses the InfoItem template (position 0) for both numbers. The key "NEW" sets this row apart
    ''' from movement rows, which carry the movement's own key.
    ''' </summary>
    Public Sub AddRigaInfo(ByRef Riga1 As String)
        Dim row(1) As String
        Dim mpg(1) As String

        row(0) = "Riga1" : mpg(0) = Riga1
        row(1) = "KEY" : mpg(1) = "NEW"

        Dim um As Mapping = New Mapping(row)
        Dim r As New Row(0, 0, mpg, um)
        curLista.DataRows.Add(r)
    End Sub

    ''' <summary>
    ''' Builds one template by name; an unknown name yields a template with no cells. In each layout
    ''' the third argument of a text cell follows the index of its value in the Add methods' mpg
    ''' array, and the boolean is True only in the selected variant.
    ''' </summary>
    Private Function GetTemplate(ByVal Tipo As String) As RowTemplate

        GetTemplate = New RowTemplate
        Dim u As CellUtility = New CellUtility
        u.curImageList = curImageList

        ' *** INIZIO CONFIGURAZIONE CELLE
        Select Case Tipo
            Case "InfoItem"
                GetTemplate.CellTemplates.Add(u.CellTextSmall("Riga1", False, 0, 4, 4, 213, 14, TemaInfo))
                GetTemplate.CellTemplates.Add(u.CellBtn("Nuovo", "N", 160, 24, 60, 24))
                GetTemplate.BackColor = TemaInfo.BackColor.Normal
                ' Heights are base units multiplied by ZoomFactor, so 52 at a ZoomFactor of 1.5
                ' gives 78.
                GetTemplate.Height = 52 * ZoomFactor
            Case "Item"
                GetTemplate.CellTemplates.Add(u.CellImage(0))
                GetTemplate.CellTemplates.Add(u.CellTextSmall("lblData", False, 1, 40, 2, 32, 16, TemaMain))
                GetTemplate.CellTemplates.Add(u.CellEtichetta("DATA", False, 2, 72, 2, 66, 16, TemaMain))
                GetTemplate.CellTemplates.Add(u.CellTextSmall("Causale", False, 3, 120, 2, 96, 16, TemaMain))
                GetTemplate.CellTemplates.Add(u.CellEtichetta("LblLocale", False, 4, 40, 18, 52, 16, TemaMain))
                GetTemplate.CellTemplates.Add(u.CellTextSmall("LOCALE", False, 5, 84, 18, 154, 16, TemaMain))
                GetTemplate.CellTemplates.Add(u.CellEtichetta("LblTotale", False, 6, 40, 33, 80, 16, TemaMain))
                GetTemplate.CellTemplates.Add(u.CellTextBigRight("TOTALE", False, 7, 86, 30, 120, 18, TemaMain))
                GetTemplate.BackColor = TemaMain.BackColor.Normal
                GetTemplate.Height = 54 * ZoomFactor
            ' Repeats Item's cells and adds edit and delete buttons at y 53. The height grows from
            ' 54 to 82, so the 24-high buttons end at 77 inside the row.
            Case "ItemSel"
                GetTemplate.CellTemplates.Add(u.CellImage(0))
                GetTemplate.CellTemplates.Add(u.CellTextSmall("lblData", True, 1, 40, 2, 32, 16, TemaMain))
                GetTemplate.CellTemplates.Add(u.CellEtichetta("DATA", True, 2, 72, 2, 66, 16, TemaMain))
                GetTemplate.CellTemplates.Add(u.CellTextSmall("Causale", True, 3, 120, 2, 96, 16, TemaMain))
                GetTemplate.CellTemplates.Add(u.CellEtichetta("LblLocale", True, 4, 40, 18, 52, 16, TemaMain))
                GetTemplate.CellTemplates.Add(u.CellTextSmall("LOCALE", True, 5, 84, 18, 154, 16, TemaMain))
                GetTemplate.CellTemplates.Add(u.CellEtichetta("LblTotale", True, 6, 40, 33, 80, 16, TemaMain))
                GetTemplate.CellTemplates.Add(u.CellTextBigRight("TOTALE", True, 7, 86, 30, 120, 18, TemaMain))
                GetTemplate.CellTemplates.Add(u.CellBtn("Modifica", "E", 58, 53, 66, 24))
                GetTemplate.CellTemplates.Add(u.CellBtn("Cancella", "D", 142, 53, 72, 24))
                GetTemplate.BackColor = TemaMain.BackColor.Selected
                GetTemplate.Height = 82 * ZoomFactor
            ' Two cells on one line with the footer theme; AddFooter supplies the label and the
            ' formatted total.
            Case "Footer"
                GetTemplate.CellTemplates.Add(u.CellEtichetta("LblTotale", False, 0, 4, 4, 60, 16, TemaFooter))
                GetTemplate.CellTemplates.Add(u.CellTextBigRight("Totale", False, 1, 54, 2, 156, 16, TemaFooter))
                GetTemplate.BackColor = TemaFooter.BackColor.Normal
                GetTemplate.Height = 32 * ZoomFactor

        End Select
        ' *** FINE CONFIGURAZIONE CELLE
    End Function

End Class
