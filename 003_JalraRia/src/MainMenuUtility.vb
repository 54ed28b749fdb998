' Builds a main-menu list in which each row shows a title, a small label, an icon and an optional
' count. Unlike the other list helpers, it builds its cells itself, setting column indices,
' positions and sizes scaled by ModNoleggio.ZoomFactor and taking colours from CurTema. Init
' registers MenuItem at index 0 and MenuItemSel at index 1, which AddItem uses as every row's
' normal and selected template. Set CurTema and curImageList before calling Init, because the cell
' builders read them.
Imports Renvaren.Controls.AdvancedList

Public Class MainMenuUtility
    Public curLista As AdvancedList
    Public curImageList As ImageList
    Public selectedIndex As Integer
    Public CurTema As VisualTheme.ColorSchema
    Const FontSizeTitolo As String = "10"


    Public Sub Init()
        selectedIndex = 0
        Me.curLista.Templates.Add(GetTemplate("MenuItem"))
        Me.curLista.Templates.Add(GetTemplate("MenuItemSel"))

        Me.curLista.TouchScrolling = True
        Me.curLista.GridLines = True

        curLista.Anchor = AnchorStyles.None

    End Sub


    Public Sub AddItem(ByVal Titolo As String, ByVal Etichetta As String, ByVal Image As String, ByVal Num As Integer, ByVal Enabled As Boolean)
        Dim curMapping As New Mapping(New String() {"Titolo", "Etichetta", "Icona", "Numero"})
        ' A positive Num becomes "(Num)", e.g. 3 gives "(3)". Zero or a negative value leaves the
        ' Numero column empty.
        Dim curFields As String() = {Titolo, Etichetta, Image, If(Num > 0, "(" & Num & ")", "")}
        Dim r As New Row(0, 1, curFields, curMapping)
        Me.curLista.DataRows.Add(r)
    End Sub

    Private Function CellTitoloGrande(ByVal bSelected As Boolean) As TextCell
        Dim c As New TextCell
        With c
            .Alignment = CType(2, Alignment)
            ' Column 0 holds Titolo in AddItem's mapping. The four cells read columns 0, 1, 3 and
            ' 2 in template order, so the cell order differs from the field order.
            .CellSource.ColumnIndex = 0
            .DesignName = "TitoloB"
            ' The x offset of 42 leaves room for the 32-wide icon drawn at x 4. Here x and the
            ' size scale with ZoomFactor, but the y of 1 does not.
            .Location = New System.Drawing.Point(42 * ModNoleggio.ZoomFactor, 1)
            .Size = New System.Drawing.Size(180 * ModNoleggio.ZoomFactor, 20 * ModNoleggio.ZoomFactor)
            .TextFont = CurTema.ForeColorTxt.Font
            If bSelected Then
                .ForeColor = CurTema.ForeColorTxt.Selected
            Else
                .ForeColor = CurTema.ForeColorTxt.Normal

            End If

        End With
        Return c
    End Function

    Private Function CellEtichetta(ByVal bSelected As Boolean) As TextCell
        Dim c As New TextCell
        With c
            .CellSource.ColumnIndex = 1
            .Alignment = CType(6, Alignment)
            .DesignName = "Etichetta"
            ' The label starts at y 20, right under the 20-high title, so the two text lines stack
            ' inside the 40-high row.
            .Location = New System.Drawing.Point(42 * ModNoleggio.ZoomFactor, 20 * ModNoleggio.ZoomFactor)
            .Size = New System.Drawing.Size(180 * ModNoleggio.ZoomFactor, 16 * ModNoleggio.ZoomFactor)
            .TextFont = CurTema.ForeColorLabel.Font
            If bSelected Then
                .ForeColor = CurTema.ForeColorLabel.Selected
            Else
                .ForeColor = CurTema.ForeColorLabel.Normal

            End If


        End With
        Return c
    End Function

    Private Function CellNumber(ByVal bSelected As Boolean) As TextCell
        Dim c As New TextCell
        With c
            .CellSource.ColumnIndex = 3
            .Alignment = CType(4, Alignment)
            .DesignName = "Num"
            .Location = New System.Drawing.Point(184 * ModNoleggio.ZoomFactor, 4)
            .Size = New System.Drawing.Size(36 * ModNoleggio.ZoomFactor, 16 * ModNoleggio.ZoomFactor)
            .TextFont = CurTema.ForeColorTxtSmall.Font
            If bSelected Then
                ' The count colour does not come from CurTema: it is black when selected and dark
                ' gray otherwise.
                .ForeColor = Color.Black
            Else
                .ForeColor = Color.DarkGray
            End If


        End With
        Return c
    End Function

    Private Function CellImage() As ImageCell
        Dim c As New ImageCell
        With c
            .Alignment = CType(0, Alignment)
            ' The icon reads column 2, which AddItem fills with its Image argument.
            .CellSource.ColumnIndex = 2
            .DesignName = "Icona"
            .ImageList = Me.curImageList
            .AutoResize = True
            .AutoTransparent = True
            .ImageListIndex = 2
            .Location = New System.Drawing.Point(4 * ModNoleggio.ZoomFactor, 4 * ModNoleggio.ZoomFactor)
            .Size = New System.Drawing.Size(32 * ModNoleggio.ZoomFactor, 32 * ModNoleggio.ZoomFactor)
        End With
        Return c
    End Function

    Private Function GetTemplate(ByVal Tipo As String) As RowTemplate
        ' An unrecognised Tipo returns this template with no cells.
        Dim t As New RowTemplate
        Select Case Tipo
            Case "MenuItem"
                t = New RowTemplate
                t.CellTemplates.Add(CellTitoloGrande(False))
                t.CellTemplates.Add(CellEtichetta(False))
                t.CellTemplates.Add(CellImage)
                t.CellTemplates.Add(CellNumber(False))

                t.BackColor = CurTema.BackColor.Normal
                t.Height = 40 * ModNoleggio.ZoomFactor

            Case "MenuItemSel"
                t.CellTemplates.Add(CellTitoloGrande(True))
                t.CellTemplates.Add(CellEtichetta(True))
                t.CellTemplates.Add(CellImage)
                t.CellTemplates.Add(CellNumber(True))

                t.BackColor = CurTema.BackColor.Selected
                t.Height = 40 * ModNoleggio.ZoomFactor
        End Select
        Return t
    End Function
End Class
