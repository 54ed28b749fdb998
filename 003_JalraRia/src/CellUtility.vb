' Builds configured cells (text, image and button) for Renvaren AdvancedList row layouts, one new
' cell per call. Each factory binds the cell to a source column through CellSource.ColumnIndex
' where an index is given, and sets alignment, font and colours. It then places the cell with
' every coordinate multiplied by ZoomFactor. Text cells take font and colour from a ColorSchema
' passed by the caller, and bSelected picks between its Normal and Selected colours. Image cells
' read the curImageList field, so it has to be set before CellImage is called. Button cells take
' their colours from a one-letter type code.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Renvaren.Controls.AdvancedList
''' <summary>
''' Factory for Renvaren AdvancedList cells. Positions and sizes are passed in unscaled units and
''' multiplied by ZoomFactor here, so callers must not pre-scale them or they get scaled twice. With
''' a factor of 2, X=10 and W=60 become a left edge of 20 and a width of 120.
''' </summary>
Public Class CellUtility

    ''' <summary>
    ''' Image list given to every cell made by either CellImage overload. Each cell stores the list
    ''' the field holds at the moment of creation, so reassigning this field later does not change
    ''' cells already built.
    ''' </summary>
    Public curImageList As ImageList

    ''' <summary>
    ''' Large, middle-centred text cell bound to column Index. Caption is used only as DesignName
    ''' and no Text is assigned here.
    ''' </summary>
    Public Function CellTextBig(ByVal Caption As String, ByVal bSelected As Boolean, ByVal Index As Integer, ByVal X As Integer, ByVal Y As Integer, ByVal W As Integer, ByVal H As Integer, ByRef myTema As VisualTheme.ColorSchema) As TextCell
        Dim Cella As New TextCell
        Cella.Alignment = Alignment.MiddleCenter
        Cella.CellSource.ColumnIndex = Index
        Cella.DesignName = Caption
        Cella.Location = New System.Drawing.Point(X * ZoomFactor, Y * ZoomFactor)
        Cella.Size = New System.Drawing.Size(W * ZoomFactor, H * ZoomFactor)

        ' Font and colours come from the ForeColorTxt group of the theme. myTema is only read,
        ' although it is passed ByRef.
        Cella.TextFont = myTema.ForeColorTxt.Font

        ' The font stays the same in both states and only the colour changes, so a selected and an
        ' unselected row keep identical text metrics.
        If bSelected Then
            Cella.ForeColor = myTema.ForeColorTxt.Selected
        Else
            Cella.ForeColor = myTema.ForeColorTxt.Normal
        End If

        Return Cella

    End Function

    ''' <summary>
    ''' Same as CellTextBig except for middle-right alignment, so values line up on the right edge
    ''' of the box.
    ''' </summary>
    Public Function CellTextBigRight(ByVal Caption As String, ByVal bSelected As Boolean, ByVal Index As Integer, ByVal X As Integer, ByVal Y As Integer, ByVal W As Integer, ByVal H As Integer, ByRef myTema As VisualTheme.ColorSchema) As TextCell
        Dim Cella As New TextCell
        Cella.Alignment = Alignment.MiddleRight
        Cella.CellSource.ColumnIndex = Index
        Cella.DesignName = Caption
        Cella.Location = New System.Drawing.Point(X * ZoomFactor, Y * ZoomFactor)
        Cella.Size = New System.Drawing.Size(W * ZoomFactor, H * ZoomFactor)

        Cella.TextFont = myTema.ForeColorTxt.Font

        If bSelected Then
            Cella.ForeColor = myTema.ForeColorTxt.Selected
        Else
            Cella.ForeColor = myTema.ForeColorTxt.Normal
        End If

        Return Cella

    End Function

    ''' <summary>
    ''' Small-font cell whose text sits at the bottom centre of its box. Unlike CellTextSmall, the
    ''' text is pushed down toward whatever is placed beneath it.
    ''' </summary>
    Public Function CellTextSmallTop(ByVal Caption As String, ByVal bSelected As Boolean, ByVal Index As Integer, ByVal X As Integer, ByVal Y As Integer, ByVal W As Integer, ByVal H As Integer, ByRef myTema As VisualTheme.ColorSchema) As TextCell
        Dim Cella As New TextCell
        Cella.CellSource.ColumnIndex = Index
        Cella.Alignment = Alignment.BottomCenter
        Cella.DesignName = Caption
        Cella.Location = New System.Drawing.Point(X * ZoomFactor, Y * ZoomFactor)
        Cella.Size = New System.Drawing.Size(W * ZoomFactor, H * ZoomFactor)

        ' Small text cells draw on the ForeColorTxtSmall group, not ForeColorTxt.
        Cella.TextFont = myTema.ForeColorTxtSmall.Font

        If bSelected Then
            Cella.ForeColor = myTema.ForeColorTxtSmall.Selected
        Else
            Cella.ForeColor = myTema.ForeColorTxtSmall.Normal
        End If

        Return Cella

    End Function

    ''' <summary>
    ''' Small-font cell with its text at the top centre of its box.
    ''' </summary>
    Public Function CellTextSmall(ByVal Caption As String, ByVal bSelected As Boolean, ByVal Index As Integer, ByVal X As Integer, ByVal Y As Integer, ByVal W As Integer, ByVal H As Integer, ByRef myTema As VisualTheme.ColorSchema) As TextCell
        Dim Cella As New TextCell
        Cella.CellSource.ColumnIndex = Index
        Cella.Alignment = Alignment.TopCenter
        Cella.DesignName = Caption
        Cella.Location = New System.Drawing.Point(X * ZoomFactor, Y * ZoomFactor)
        Cella.Size = New System.Drawing.Size(W * ZoomFactor, H * ZoomFactor)

        Cella.TextFont = myTema.ForeColorTxtSmall.Font

        If bSelected Then
            Cella.ForeColor = myTema.ForeColorTxtSmall.Selected
        Else
            Cella.ForeColor = myTema.ForeColorTxtSmall.Normal
        End If

        Return Cella

    End Function

    ''' <summary>
    ''' Small-font cell with its text at the top right of its box.
    ''' </summary>
    Public Function CellTextSmallRight(ByVal Caption As String, ByVal bSelected As Boolean, ByVal Index As Integer, ByVal X As Integer, ByVal Y As Integer, ByVal W As Integer, ByVal H As Integer, ByRef myTema As VisualTheme.ColorSchema) As TextCell
        Dim Cella As New TextCell
        Cella.CellSource.ColumnIndex = Index
        Cella.Alignment = Alignment.TopRight
        Cella.DesignName = Caption
        Cella.Location = New System.Drawing.Point(X * ZoomFactor, Y * ZoomFactor)
        Cella.Size = New System.Drawing.Size(W * ZoomFactor, H * ZoomFactor)

        Cella.TextFont = myTema.ForeColorTxtSmall.Font

        If bSelected Then
            Cella.ForeColor = myTema.ForeColorTxtSmall.Selected
        Else
            Cella.ForeColor = myTema.ForeColorTxtSmall.Normal
        End If

        Return Cella

    End Function
    ''' <summary>
    ''' Identical to CellTextSmallRight except that the font is FontBold; the colours still come
    ''' from ForeColorTxtSmall.
    ''' </summary>
    Public Function CellTextSmallRightBold(ByVal Caption As String, ByVal bSelected As Boolean, ByVal Index As Integer, ByVal X As Integer, ByVal Y As Integer, ByVal W As Integer, ByVal H As Integer, ByRef myTema As VisualTheme.ColorSchema) As TextCell
        Dim Cella As New TextCell
        Cella.CellSource.ColumnIndex = Index
        Cella.Alignment = Alignment.TopRight
        Cella.DesignName = Caption
        Cella.Location = New System.Drawing.Point(X * ZoomFactor, Y * ZoomFactor)
        Cella.Size = New System.Drawing.Size(W * ZoomFactor, H * ZoomFactor)

        Cella.TextFont = myTema.ForeColorTxtSmall.FontBold

        If bSelected Then
            Cella.ForeColor = myTema.ForeColorTxtSmall.Selected
        Else
            Cella.ForeColor = myTema.ForeColorTxtSmall.Normal
        End If

        Return Cella

    End Function

    ''' <summary>
    ''' Label-style cell with top-centre text, taking font and colours from the ForeColorLabel
    ''' group.
    ''' </summary>
    Public Function CellEtichetta(ByVal Caption As String, ByVal bSelected As Boolean, ByVal Index As Integer, ByVal X As Integer, ByVal Y As Integer, ByVal W As Integer, ByVal H As Integer, ByRef myTema As VisualTheme.ColorSchema) As TextCell
        Dim Cella As New TextCell
        Cella.CellSource.ColumnIndex = Index
        Cella.Alignment = Alignment.TopCenter
        Cella.DesignName = Caption
        Cella.Location = New System.Drawing.Point(X * ZoomFactor, Y * ZoomFactor)
        Cella.Size = New System.Drawing.Size(W * ZoomFactor, H * ZoomFactor)

        Cella.TextFont = myTema.ForeColorLabel.Font

        If bSelected Then
            Cella.ForeColor = myTema.ForeColorLabel.Selected
        Else
            Cella.ForeColor = myTema.ForeColorLabel.Normal
        End If

        Return Cella

    End Function

    ''' <summary>
    ''' Image cell at a fixed unscaled position of (4,4) and size 32x32. With a ZoomFactor of 2,
    ''' that gives a position of (8,8) and a size of 64x64.
    ''' </summary>
    Public Function CellImage(ByVal Index As Integer) As ImageCell
        Dim Cella As New ImageCell
        Cella.Alignment = Renvaren.Controls.AdvancedList.Alignment.MiddleLeft
        Cella.CellSource.ColumnIndex = Index
        ' The design name is built from Index, so Index 3 gives "Icona3", and two image cells with
        ' the same Index share a name.
        Cella.DesignName = "Icona" & Index
        Cella.AutoResize = True
        Cella.AutoTransparent = True
        Cella.ImageList = curImageList
        ' Every image cell starts on list entry 2, whatever the Index.
        Cella.ImageListIndex = 2

        Cella.Location = New System.Drawing.Point(4 * ZoomFactor, 4 * ZoomFactor)
        Cella.Size = New System.Drawing.Size(32 * ZoomFactor, 32 * ZoomFactor)
        Return Cella

    End Function

    ''' <summary>
    ''' Same settings as the first overload, but the caller supplies the position and size.
    ''' </summary>
    Public Function CellImage(ByVal Index As Integer, ByVal X As Integer, ByVal Y As Integer, ByVal W As Integer, ByVal H As Integer) As ImageCell
        Dim Cella As New ImageCell
        Cella.Alignment = Renvaren.Controls.AdvancedList.Alignment.MiddleLeft
        Cella.AutoResize = True
        Cella.AutoTransparent = True
        Cella.CellSource.ColumnIndex = Index
        Cella.DesignName = "Icona" & Index
        Cella.ImageList = curImageList
        Cella.ImageListIndex = 2
        Cella.Location = New System.Drawing.Point(X * ZoomFactor, Y * ZoomFactor)
        Cella.Size = New System.Drawing.Size(W * ZoomFactor, H * ZoomFactor)
        Return Cella
    End Function
    ''' <summary>
    ''' Button cell with fixed text and no column binding, so every row shows the same Caption.
    ''' </summary>
    Public Function CellBtn(ByVal Caption As String, ByVal Tipo As String, ByVal X As Integer, ByVal Y As Integer, ByVal W As Integer, ByVal H As Integer) As ButtonCell
        Dim Cella As New ButtonCell
        Cella.ButtonStyle = ButtonCell.ButtonType.Contained

        Cella.Text = Caption
        ' A new Tahoma 10 bold font is created on each call. Its size is not multiplied by
        ' ZoomFactor, so the text stays the same size while the button grows with the zoom.
        Cella.TextFont = New System.Drawing.Font("Tahoma", 10, System.Drawing.FontStyle.Bold)

        ' The case comparison is exact, so a lowercase "n", an empty string or Nothing falls to
        ' Case Else. That branch gives the same colours as "E".
        Select Case Tipo
            Case "N"
                Cella.BackColor = Color.DarkGreen
                Cella.BorderColor = Color.DarkGreen

            Case "E"
                Cella.BackColor = Color.SteelBlue
                Cella.BorderColor = Color.Black

            Case "D"
                Cella.BackColor = Color.Red
                Cella.BorderColor = Color.DarkRed

            Case Else
                Cella.BackColor = Color.SteelBlue
                Cella.BorderColor = Color.Black

        End Select
        ' White text is set after the Select and applies to every type code.
        Cella.ForeColor = Color.White

        Cella.DesignName = Caption
        Cella.Location = New System.Drawing.Point(X * ZoomFactor, Y * ZoomFactor)
        Cella.Size = New System.Drawing.Size(W * ZoomFactor, H * ZoomFactor)
        Return Cella

    End Function
    ''' <summary>
    ''' Same as CellBtn but also binds the button to column Index. DesignName is still the Caption,
    ''' so two buttons with the same caption share a design name.
    ''' </summary>
    Public Function CellBtnCaption(ByVal Caption As String, ByVal Index As Integer, ByVal Tipo As String, ByVal X As Integer, ByVal Y As Integer, ByVal W As Integer, ByVal H As Integer) As ButtonCell
        Dim Cella As New ButtonCell
        Cella.ButtonStyle = ButtonCell.ButtonType.Contained
        Cella.Text = Caption
        Cella.CellSource.ColumnIndex = Index
        Cella.TextFont = New System.Drawing.Font("Tahoma", 10, System.Drawing.FontStyle.Bold)
        ' The type codes map to the same colours as in CellBtn: "N" dark green, "D" red with a
        ' dark red border, and anything else steel blue with a black border.
        Select Case Tipo
            Case "N"
                Cella.BackColor = Color.DarkGreen
                Cella.BorderColor = Color.DarkGreen

            Case "E"
                Cella.BackColor = Color.SteelBlue
                Cella.BorderColor = Color.Black
            Case "D"
                Cella.BackColor = Color.Red
                Cella.BorderColor = Color.DarkRed
            Case Else
                Cella.BackColor = Color.SteelBlue
                Cella.BorderColor = Color.Black
        End Select
        Cella.ForeColor = Color.White
        Cella.DesignName = Caption
        Cella.Location = New System.Drawing.Point(X * ZoomFactor, Y * ZoomFactor)
        Cella.Size = New System.Drawing.Size(W * ZoomFactor, H * ZoomFactor)
        Return Cella
    End Function
End Class
