' Builds a selectable list of printouts. Init registers a normal and a selected template with the
' same icon, title and description layout, and AddStampa appends one row per entry. Rows name
' template 0 for normal display and 1 for the selected state, matching the order in which Init
' adds them. The file name is carried in the File column, but neither template builds a cell for
' it.
Imports Renvaren.Controls.AdvancedList

Public Class ListaStampeUtility


    Public curLista As AdvancedList
    Public curImageList As ImageList
    Public selectedIndex As Integer
    Public TipoMovimento As String
    'Variabili per i colori del tema grafico
    Public TemaMain As VisualTheme.ColorSchema
    Public TemaInfo As VisualTheme.ColorSchema

    Public TemaFooter As VisualTheme.ColorSchema


    Public Sub Init()
        ' selectedIndex is reset to 0 every time Init runs.
        selectedIndex = 0

        Me.curLista.Templates.Add(GetTemplate("Item"))
        Me.curLista.Templates.Add(GetTemplate("ItemSel"))
        Me.curLista.TouchScrolling = True
        Me.curLista.GridLines = True

        curLista.Anchor = AnchorStyles.None

    End Sub


    Public Sub AddStampa(ByVal Titolo As String, ByVal Descrizione As String, ByVal FileName As String)
        Dim curMapping As New Mapping(New String() {"Icona", "Titolo", "Descrizione", "File"})
        ' The icon column is fixed at "0" for every printout.
        Dim curFields As String() = {CStr(0), Titolo, Descrizione, FileName}
        Dim r As New Row(0, 1, curFields, curMapping)
        Me.curLista.DataRows.Add(r)
    End Sub



    Private Function GetTemplate(ByVal Tipo As String) As RowTemplate
        Dim t As RowTemplate
        Dim c As CellUtility
        t = New RowTemplate
        c = New CellUtility
        c.curImageList = Me.curImageList
        Select Case Tipo
            Case "Item"
                t.CellTemplates.Add(c.CellImage(0))
                t.CellTemplates.Add(c.CellTextBig("Titolo", False, 1, 40, 2, 180, 16, TemaMain))
                t.CellTemplates.Add(c.CellTextSmallTop("Descrizione", False, 2, 40, 18, 180, 36, TemaMain))
                t.BackColor = TemaMain.BackColor.Normal
                t.Height = 54 * ZoomFactor
            Case "ItemSel"
                t.CellTemplates.Add(c.CellImage(0))
                ' These are the same cells as Item with the selected flag passed as True, drawn on
                ' the Selected background.
                t.CellTemplates.Add(c.CellTextBig("Titolo", True, 1, 40, 2, 180, 16, TemaMain))
                t.CellTemplates.Add(c.CellTextSmallTop("Descrizione", True, 2, 40, 18, 180, 36, TemaMain))
                t.BackColor = TemaMain.BackColor.Selected
                t.Height = 54 * ZoomFactor
        End Select
        Return t
    End Function


End Class
