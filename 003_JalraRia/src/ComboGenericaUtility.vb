''' <summary>
''' Wraps an AdvancedComboBox whose rows are plain title/key pairs added by the caller: Init
''' registers the normal and selected templates at indices 0 and 1, then AddItem is called once per
''' row. CurKey is resolved to a combo position through SelectedIndex, and Value returns the key
''' stored in column 1 of the selected row.
''' </summary>
Public Class ComboGenericaUtility

    Public curCombo As Renvaren.Controls.AdvancedComboBox.AdvancedComboBox
    Public CurKey As String
    Public CurValue As Long

    ''' <summary>
    ''' Returns the position of the first row whose key equals CurKey; if none matches, Selind keeps
    ''' its default 0, so the first row is returned.
    ''' </summary>
    Public ReadOnly Property SelectedIndex() As Integer
        Get
            Dim Ind As Integer
            Dim Selind As Integer
            For Ind = 0 To curCombo.Items.Count - 1
                If CurKey = curCombo.Items(Ind).StringData(1) Then
                    Selind = Ind
                    Exit For
                End If
            Next Ind
            Return Selind
        End Get
    End Property
    Public Sub Init()
        curCombo.Templates.Add(GetTemplate(False))
        curCombo.Templates.Add(GetTemplate(True))
    End Sub
    ''' <summary>
    ''' Unlike the other combo helpers, position 0 is a normal row here, so only -1 (no selection)
    ''' yields an empty string.
    ''' </summary>
    Public Function Value() As String
        Value = ""
        If curCombo.SelectedIndex > -1 Then
            Value = curCombo.Items.SelectedItem.StringData(1)
        End If
    End Function

    Private Function GetTemplate(ByVal bSel As Boolean) As Renvaren.Controls.AdvancedComboBox.ItemTemplate
        Dim cIT As Renvaren.Controls.AdvancedComboBox.ItemTemplate
        cIT = New Renvaren.Controls.AdvancedComboBox.ItemTemplate
        If Not bSel Then
            cIT.CellTemplates.Add(cmbCellTitolo(False))
            cIT.BackColor = Tema.ComboItem.BackColor.Normal
            ' Height is the same in both states; only the text colour and back colour differ.
            cIT.Height = CInt(23 * ZoomFactor)
        Else
            cIT.CellTemplates.Add(cmbCellTitolo(True))
            cIT.BackColor = Tema.ComboItem.BackColor.Selected
            cIT.Height = CInt(23 * ZoomFactor)
        End If
        Return cIT
    End Function

    Private Function cmbCellTitolo(ByVal bSelected As Boolean) As Renvaren.Controls.AdvancedComboBox.TextCell
        Dim myLabel As Renvaren.Controls.AdvancedComboBox.TextCell

        myLabel = New Renvaren.Controls.AdvancedComboBox.TextCell
        myLabel.CellSource.ColumnIndex = 0
        myLabel.DesignName = "cmbTitolo"
        myLabel.Location = New System.Drawing.Point(2 * ZoomFactor, 4 * ZoomFactor)
        myLabel.Size = New System.Drawing.Size(180 * ZoomFactor, 16 * ZoomFactor)
        myLabel.TextFont = New Font("Tahoma", 10, FontStyle.Bold)
        If bSelected Then
            myLabel.ForeColor = Tema.ComboItem.ForeColorTxt.Selected
        Else
            myLabel.ForeColor = Tema.ComboItem.ForeColorTxt.Normal
        End If
        Return myLabel
    End Function

    ''' <summary>
    ''' Must follow Init, since TemplateIndex 0 and 1 refer to the templates it registers.
    ''' </summary>
    Public Sub AddItem(ByVal Titolo As String, ByVal Key As String)
        Dim MyArray(1) As String
        Dim cLItem As Renvaren.Controls.AdvancedComboBox.ListItem

        MyArray(0) = Titolo
        MyArray(1) = Key      'il key

        cLItem = New Renvaren.Controls.AdvancedComboBox.ListItem
        cLItem.TemplateIndex = 0
        cLItem.SelectedTemplateIndex = 1
        cLItem.StringData = MyArray
        curCombo.Items.Add(cLItem)

    End Sub

End Class
