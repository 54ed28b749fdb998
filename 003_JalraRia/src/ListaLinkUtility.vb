' Builds a themed link list on an AdvancedList. Init registers four row templates made by
' GetTemplate, and the Add methods then append data rows that pick those templates by position.
' The caller must set curLista, curImageList, TemaMain and TemaTitolo before Init, because
' GetTemplate reads them while building cells. Each Add method fills a string array whose indices
' match the column numbers that the template cells read.
Imports Renvaren.Controls.AdvancedList

Public Class ListaLinkUtility
    Public curLista As AdvancedList
    Public curImageList As ImageList
    Public TemaMain As VisualTheme.ColorSchema
    Public TemaTitolo As VisualTheme.ColorSchema

    ''' <summary>
    ''' The templates are appended in a fixed order, so they sit at positions 0 to 3 only if
    ''' Templates starts empty. The Add methods depend on those positions.
    ''' </summary>
    Public Sub Init()
        curLista.Templates.Add(GetTemplate("TitleItem"))
        curLista.Templates.Add(GetTemplate("RowItem"))
        curLista.Templates.Add(GetTemplate("RowItemSel"))
        curLista.Templates.Add(GetTemplate("RowItemBtn"))

        curLista.TouchScrolling = True
        curLista.GridLines = True
        curLista.Anchor = AnchorStyles.None
    End Sub
    ''' <summary>
    ''' Title rows use template 0 for both numbers, so they look the same whether selected or not.
    ''' Column 0 is the title text read by the TitleItem text cell, and column 1 carries the key.
    ''' </summary>
    Public Sub AddTitolo(ByVal Titolo As String, ByVal Key As String)
        Dim myrow As Row
        Dim avalues(1) As String
        avalues(0) = Titolo
        avalues(1) = Key
        myrow = New Row(0, 0, avalues)
        curLista.DataRows.Add(myrow)
    End Sub
    Public Sub AddInfo(ByVal Testo As String, ByVal Info As String, ByVal Key As String)
        Dim myrow As Row
        Dim avalues(3) As String
        Dim Temp As String = "2"
        ' Column 0 becomes "1" when a key is given and "2" when it is empty, so AddInfo("Cassa",
        ' "10", "") stores "2". The RowItem image cell reads this column.
        If Key <> "" Then Temp = "1"
        avalues(0) = Temp
        avalues(1) = Testo
        avalues(2) = Info
        avalues(3) = Key
        ' 1 and 2 are the RowItem and RowItemSel positions from Init, which gives the row a
        ' distinct selected look.
        myrow = New Row(1, 2, avalues)
        curLista.DataRows.Add(myrow)
    End Sub
    ''' <summary>
    ''' Unlike AddInfo, the caller chooses column 0 directly. Template 3 is used in both states, so
    ''' a row with the Apri button never switches to a selected style.
    ''' </summary>
    Public Sub AddInfoBtn(ByVal Testo As String, ByVal Info As String, ByVal Key As String, ByVal Image As String)
        Dim myrow As Row
        Dim avalues(3) As String

        avalues(0) = Image
        avalues(1) = Testo
        avalues(2) = Info
        avalues(3) = Key
        myrow = New Row(3, 3, avalues)
        curLista.DataRows.Add(myrow)
    End Sub

    Private Function GetTemplate(ByVal Tipo As String) As RowTemplate
        Dim CurCellUtility As New CellUtility
        Dim CurTemplate As New RowTemplate
        CurCellUtility.curImageList = curImageList
        ' An unknown Tipo matches no case and returns an empty template.
        Select Case Tipo
            Case "TitleItem"
                CurTemplate.CellTemplates.Add(CurCellUtility.CellTextBig("Titolo", False, 0, 1, 3, 200, 14, TemaTitolo))
                CurTemplate.CellTemplates.Add(CurCellUtility.CellBtnCaption("Nuovo", 2, "E", 150, 1, 68, 20))
                CurTemplate.BackColor = TemaTitolo.BackColor.Normal
                ' Heights are base values scaled by ZoomFactor, so with a factor of 2 the title
                ' row is 48 tall.
                CurTemplate.Height = 24 * ZoomFactor
            Case "RowItem"
                CurTemplate.CellTemplates.Add(CurCellUtility.CellImage(0, 1, 2, 16, 16))
                CurTemplate.CellTemplates.Add(CurCellUtility.CellTextSmall("Testo", False, 1, 18, 1, 130, 16, TemaMain))
                CurTemplate.CellTemplates.Add(CurCellUtility.CellTextSmallRightBold("Importo", False, 2, 110, 1, 130, 16, TemaMain))
                CurTemplate.BackColor = TemaMain.BackColor.Normal
                CurTemplate.Height = 22 * ZoomFactor
            Case "RowItemSel"
                CurTemplate.CellTemplates.Add(CurCellUtility.CellImage(0, 1, 2, 16, 16))
                CurTemplate.CellTemplates.Add(CurCellUtility.CellTextSmall("Testo", True, 1, 18, 1, 130, 16, TemaMain))
                CurTemplate.CellTemplates.Add(CurCellUtility.CellTextSmallRight("Importo", True, 2, 110, 1, 120, 16, TemaMain))
                CurTemplate.BackColor = TemaMain.BackColor.Selected
                CurTemplate.Height = 22 * ZoomFactor
            Case "RowItemBtn"
                CurTemplate.CellTemplates.Add(CurCellUtility.CellImage(0, 1, 2, 16, 16))
                CurTemplate.CellTemplates.Add(CurCellUtility.CellTextSmall("Testo", False, 1, 18, 1, 120, 16, TemaMain))
                CurTemplate.CellTemplates.Add(CurCellUtility.CellBtnCaption("Apri", 2, "E", 150, 1, 68, 20))
                CurTemplate.BackColor = TemaMain.BackColor.Normal
                CurTemplate.Height = 22 * ZoomFactor
        End Select

        Return CurTemplate
    End Function

End Class
