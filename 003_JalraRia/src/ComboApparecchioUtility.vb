''' <summary>
''' Builds a drop-down of apparecchi on an AdvancedComboBox and maps the selected row back to the
''' matching md_clsApparecchio. Fill registers three item templates, adds a placeholder row at
''' position 0, then adds one row per entry of Apparecchi, so combo position N shows Apparecchi(N).
''' The four accessor functions rely on that alignment and return empty defaults for the
''' placeholder. Each template lays out text and image cells whose ColumnIndex picks a slot of the
''' string array that AddItem stores on the row, and all sizes are scaled by ZoomFactor.
''' </summary>
Public Class ComboApparecchioUtility

    ''' <summary>
    ''' Read when the image cells are built, so it has to be assigned before Init or Fill runs.
    ''' </summary>
    Public curIamgeLst As ImageList
    Public curCombo As Renvaren.Controls.AdvancedComboBox.AdvancedComboBox
    ''' <summary>
    ''' Position that Fill found for the apparecchio given by CurApparecchioId and
    ''' CurApparecchioTipo; it stays 0, the placeholder row, when nothing matches.
    ''' </summary>
    Public selectedIndex As Integer
    Public CurApparecchioId As Long
    Public CurApparecchioTipo As String


    ''' <summary>
    ''' Read from 1 to Count, so entry N must correspond to combo position N behind the placeholder.
    ''' </summary>
    Public Apparecchi As md_colApparecchi
    ''' <summary>
    ''' Uses the combo position directly as the index into Apparecchi; position 0 (placeholder) and
    ''' -1 (nothing selected) both give 0.
    ''' </summary>
    Public Function ApparecchioId() As Long
        ApparecchioId = 0
        If curCombo.SelectedIndex > 0 Then
            ApparecchioId = Apparecchi(curCombo.SelectedIndex).IdDb
        End If
    End Function
    Public Function ApparecchioTipo() As String
        ApparecchioTipo = ""
        If curCombo.SelectedIndex > 0 Then
            ApparecchioTipo = CStr(Apparecchi(curCombo.SelectedIndex).Tipo)
        End If
    End Function
    Public Function ApparecchioCategoria() As String
        ApparecchioCategoria = ""
        If curCombo.SelectedIndex > 0 Then
            ApparecchioCategoria = Apparecchi(curCombo.SelectedIndex).Categoria
        End If
    End Function
    Public Function ApparecchioNome() As String
        ApparecchioNome = ""
        If curCombo.SelectedIndex > 0 Then
            ApparecchioNome = Apparecchi(curCombo.SelectedIndex).Etichetta
        End If
    End Function

    ''' <summary>
    ''' Template order fixes the indices the rows refer to: 0 is CmbItem, 1 is DropItem and 2 is
    ''' DropItemSel.
    ''' </summary>
    Public Sub Init()
        selectedIndex = 0
        curCombo.Templates.Add(GetTemplate("CmbItem"))
        curCombo.Templates.Add(GetTemplate("DropItem"))
        curCombo.Templates.Add(GetTemplate("DropItemSel"))
    End Sub

    Public Sub Fill()
        Dim Ind As Integer
        Me.Init()
        ' The placeholder goes first so that the loop's 1-based Ind equals the combo position of
        ' each added row.
        Me.AddItem()
        For Ind = 1 To Apparecchi.Count      'Carica un item per ogni appparecchio
            With Apparecchi(Ind)
                Me.AddItem(Apparecchi(Ind))
                ' The match compares Categoria, not Tipo, with CurApparecchioTipo; if several
                ' entries match, the last one wins.
                If .IdDb = CurApparecchioId And .Categoria = CurApparecchioTipo Then selectedIndex = Ind
            End With
        Next Ind
    End Sub

    ''' <summary>
    ''' Any Tipo other than the three names returns a template with no cells and default colour and
    ''' height.
    ''' </summary>
    Public Function GetTemplate(ByVal Tipo As String) As Renvaren.Controls.AdvancedComboBox.ItemTemplate
        Dim cIT As Renvaren.Controls.AdvancedComboBox.ItemTemplate
        cIT = New Renvaren.Controls.AdvancedComboBox.ItemTemplate

        If Tipo = "CmbItem" Then
            cIT.CellTemplates.Add(cmbCellTitoloCmb())
            cIT.CellTemplates.Add(cmbCellImageTitolo)

            cIT.BackColor = Tema.ComboItem.BackColor.Normal
            cIT.Height = 22 * ZoomFactor

        ElseIf Tipo = "DropItem" Then
            cIT.CellTemplates.Add(cmbCellTitolo(False))
            cIT.CellTemplates.Add(cmbCellEtichetta(False))
            cIT.CellTemplates.Add(cmbCellImage())
            cIT.BackColor = Tema.ComboItem.BackColor.Normal
            cIT.Height = 36 * ZoomFactor
        ElseIf Tipo = "DropItemSel" Then
            cIT.CellTemplates.Add(cmbCellTitolo(True))
            cIT.CellTemplates.Add(cmbCellEtichetta(True))
            cIT.CellTemplates.Add(cmbCellImage())
            cIT.BackColor = Tema.ComboItem.BackColor.Selected
            cIT.Height = 36 * ZoomFactor
        End If

        Return cIT
    End Function

    Private Function cmbCellTitoloCmb() As Renvaren.Controls.AdvancedComboBox.TextCell
        Dim myLabel As Renvaren.Controls.AdvancedComboBox.TextCell

        myLabel = New Renvaren.Controls.AdvancedComboBox.TextCell
        myLabel.CellSource.ColumnIndex = 0
        myLabel.DesignName = "cmbTitolo"
        ' Starts at x 25 to clear the 18-wide icon placed at x 4 in the same template.
        myLabel.Location = New System.Drawing.Point(25 * ZoomFactor, 5 * ZoomFactor)
        myLabel.Size = New System.Drawing.Size(180 * ZoomFactor, 14 * ZoomFactor)
        myLabel.TextFont = New Font("Tahoma", 10, FontStyle.Bold)
        Return myLabel
    End Function

    Private Function cmbCellTitolo(ByVal bSelected As Boolean) As Renvaren.Controls.AdvancedComboBox.TextCell
        Dim myLabel As Renvaren.Controls.AdvancedComboBox.TextCell

        myLabel = New Renvaren.Controls.AdvancedComboBox.TextCell
        myLabel.CellSource.ColumnIndex = 0
        myLabel.DesignName = "cmbTitolo"
        myLabel.Location = New System.Drawing.Point(25 * ZoomFactor, 2 * ZoomFactor)
        myLabel.Size = New System.Drawing.Size(180 * ZoomFactor, 16 * ZoomFactor)
        myLabel.TextFont = New Font("Tahoma", 10, FontStyle.Regular)
        If bSelected Then
            myLabel.ForeColor = Tema.ComboItem.ForeColorTxt.Selected
        Else
            myLabel.ForeColor = Tema.ComboItem.ForeColorTxt.Normal
        End If
        Return myLabel
    End Function

    Private Function cmbCellImage() As Renvaren.Controls.AdvancedComboBox.ImageCell
        Dim mystatusCell As Renvaren.Controls.AdvancedComboBox.ImageCell

        mystatusCell = New Renvaren.Controls.AdvancedComboBox.ImageCell
        mystatusCell.Alignment = Renvaren.Controls.AdvancedComboBox.Alignment.TopLeft
        ' Column 1 of the row data is the image slot: the apparecchio's Image string, or the
        ' placeholder's own value.
        mystatusCell.CellSource.ColumnIndex = 1
        mystatusCell.DesignName = "Icona"
        mystatusCell.ImageList = Me.curIamgeLst
        mystatusCell.ImageListIndex = 1
        mystatusCell.Location = New System.Drawing.Point(3 * ZoomFactor, 3 * ZoomFactor)
        mystatusCell.Size = New System.Drawing.Size(20 * ZoomFactor, 20 * ZoomFactor)
        Return mystatusCell

    End Function

    Private Function cmbCellImageTitolo() As Renvaren.Controls.AdvancedComboBox.ImageCell
        Dim mystatusCell As Renvaren.Controls.AdvancedComboBox.ImageCell

        mystatusCell = New Renvaren.Controls.AdvancedComboBox.ImageCell
        mystatusCell.CellSource.ColumnIndex = 1
        mystatusCell.DesignName = "Icona"
        mystatusCell.ImageList = Me.curIamgeLst
        mystatusCell.ImageListIndex = 1
        mystatusCell.Location = New System.Drawing.Point(4 * ZoomFactor, 4 * ZoomFactor)
        mystatusCell.Size = New System.Drawing.Size(18 * ZoomFactor, 18 * ZoomFactor)
        Return mystatusCell

    End Function

    Private Function cmbCellEtichetta(ByVal bSelected As Boolean) As Renvaren.Controls.AdvancedComboBox.TextCell
        Dim myLabel As Renvaren.Controls.AdvancedComboBox.TextCell

        myLabel = New Renvaren.Controls.AdvancedComboBox.TextCell
        ' Column 2 carries CodiceApparecchio, shown as the second line under the title.
        myLabel.CellSource.ColumnIndex = 2
        myLabel.DesignName = "cmbEtichetta"
        myLabel.Location = New System.Drawing.Point(25 * ZoomFactor, 18 * ZoomFactor)
        myLabel.Size = New System.Drawing.Size(180 * ZoomFactor, 16 * ZoomFactor)
        myLabel.TextFont = New Font("Tahoma", 9, FontStyle.Regular)
        If bSelected Then
            myLabel.ForeColor = Tema.ComboItem.ForeColorLabel.Selected
        Else
            myLabel.ForeColor = Tema.ComboItem.ForeColorLabel.Normal
        End If
        Return myLabel
    End Function

    ''' <summary>
    ''' Slot 3 holds "A" followed by IdDb; no cell template built in this class reads it.
    ''' </summary>
    Private Sub AddItem(ByRef MyApparecchio As md_clsApparecchio)
        Dim MyArray(3) As String
        Dim cLItem As Renvaren.Controls.AdvancedComboBox.ListItem

        MyArray(0) = MyApparecchio.Nome
        MyArray(1) = MyApparecchio.Image
        MyArray(2) = MyApparecchio.CodiceApparecchio
        MyArray(3) = "A" & MyApparecchio.IdDb

        cLItem = New Renvaren.Controls.AdvancedComboBox.ListItem
        ' Indices 1 and 2 point at DropItem and DropItemSel as registered by Init.
        cLItem.TemplateIndex = 1
        cLItem.SelectedTemplateIndex = 2
        cLItem.StringData = MyArray
        Me.curCombo.Items.Add(cLItem)

    End Sub

    ''' <summary>
    ''' Placeholder row for no selection; the accessors treat its position 0 as no apparecchio and
    ''' return defaults.
    ''' </summary>
    Private Sub AddItem()

        Dim MyArray(3) As String
        Dim cLItem As Renvaren.Controls.AdvancedComboBox.ListItem

        MyArray(0) = "(Nessuno)"
        MyArray(1) = "7"
        MyArray(2) = "Nessun apparecchio"
        MyArray(3) = ""

        cLItem = New Renvaren.Controls.AdvancedComboBox.ListItem
        cLItem.TemplateIndex = 1
        cLItem.SelectedTemplateIndex = 2
        cLItem.StringData = MyArray
        curCombo.Items.Add(cLItem)


    End Sub



End Class
