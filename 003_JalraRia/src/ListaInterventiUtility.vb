''' <summary>
''' Fills an AdvancedList with one row per intervention, showing a literal "Data" label, the
''' formatted opening date, the code and the description. Init adds InterventoItem at position 0 and
''' InterventoItemSel at position 1, and AddIntervento passes these as the normal and selected
''' templates, so Init must run first. The two templates share one layout and height; they differ
''' only in the flag passed to each cell and the Selected background colour.
''' </summary>
Public Class ListaInterventiUtility
    Public curLista As Renvaren.Controls.AdvancedList.AdvancedList
    Public curImageList As ImageList
    Public TemaMain As VisualTheme.ColorSchema
    Public TemaTitolo As VisualTheme.ColorSchema

    Public Sub Init()
        curLista.Templates.Add(Me.GetTemplate("InterventoItem"))
        curLista.Templates.Add(Me.GetTemplate("InterventoItemSel"))
        curLista.TouchScrolling = True
        curLista.GridLines = True
        curLista.Anchor = AnchorStyles.None
    End Sub

    Public Sub AddIntervento(ByRef CurObj As md_clsIntervento)
        Dim m As Renvaren.Controls.AdvancedList.Mapping
        Dim row As Renvaren.Controls.AdvancedList.Row

        Dim fields() As String = New String(4) {}, data() As String = New String(4) {}

        fields(0) = "Icona"
        fields(1) = "LblData"
        fields(2) = "Data"
        fields(3) = "Codice"
        fields(4) = "Descrizione"

        m = New Renvaren.Controls.AdvancedList.Mapping(fields)
        ' The icon is always image "1", and data(1) is the fixed text "Data" rather than a value
        ' from CurObj.
        data(0) = "1"
        data(1) = "Data"
        data(2) = MAIN_FormatData(CurObj.DataApertura)
        data(3) = CurObj.Codice
        data(4) = CurObj.Descrizione

        row = New Renvaren.Controls.AdvancedList.Row(0, 1, data, m)

        curLista.DataRows.Add(row)
    End Sub

    ''' <summary>
    ''' Each call returns a new template. The 84 height, scaled by ZoomFactor, fits the 48-high
    ''' description block that starts at y=26 and ends at 74. An unknown Tipo returns an empty
    ''' template.
    ''' </summary>
    Private Function GetTemplate(ByVal Tipo As String) As Renvaren.Controls.AdvancedList.RowTemplate
        Dim tmpltDrag As New Renvaren.Controls.AdvancedList.RowTemplate
        Dim cu As New CellUtility

        cu.curImageList = Me.curImageList

        Select Case Tipo

            Case "InterventoItem"
                tmpltDrag.CellTemplates.Add(cu.CellImage(0))
                tmpltDrag.CellTemplates.Add(cu.CellEtichetta("lblData", False, 1, 40, 1, 184, 18, TemaMain))
                tmpltDrag.CellTemplates.Add(cu.CellTextSmall("DATA", False, 2, 40, 18, 100, 18, TemaMain))
                tmpltDrag.CellTemplates.Add(cu.CellTextSmallRight("Codice", False, 3, 100, 18, 120, 18, TemaMain))
                tmpltDrag.CellTemplates.Add(cu.CellEtichetta("Descrizione", False, 4, 10, 26, 210, 48, TemaMain))
                tmpltDrag.BackColor = Me.TemaMain.BackColor.Normal
                tmpltDrag.Height = 84 * ZoomFactor
            Case "InterventoItemSel"
                tmpltDrag.CellTemplates.Add(cu.CellImage(0))
                tmpltDrag.CellTemplates.Add(cu.CellEtichetta("lblData", True, 1, 40, 1, 184, 18, TemaMain))
                tmpltDrag.CellTemplates.Add(cu.CellTextSmall("DATA", True, 2, 40, 18, 100, 18, TemaMain))
                tmpltDrag.CellTemplates.Add(cu.CellTextSmallRight("Codice", True, 3, 100, 18, 120, 18, TemaMain))
                tmpltDrag.CellTemplates.Add(cu.CellEtichetta("Descrizione", True, 4, 10, 26, 210, 48, TemaMain))

                tmpltDrag.BackColor = Me.TemaMain.BackColor.Selected
                tmpltDrag.Height = 84 * ZoomFactor
        End Select
        Return tmpltDrag

    End Function

End Class
