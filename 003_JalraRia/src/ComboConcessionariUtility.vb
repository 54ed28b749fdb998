''' <summary>
''' Fills an AdvancedComboBox with the concessionari from MyParameters, optionally restricted to a
''' list of ids, and converts the selected row back to an id. Fill adds a placeholder at position 0,
''' then one row per allowed concessionario, storing its collection key in column 1. Value looks
''' that key up in MyParameters.Concessionari, because filtered rows no longer sit at the same
''' positions as their collection entries.
''' </summary>
Public Class ComboConcessionariUtility

    Public curCombo As Renvaren.Controls.AdvancedComboBox.AdvancedComboBox
    Public selectedIndex As Integer
    Public CurValue As Long
    ''' <summary>
    ''' Comma-separated ids wrapped in commas, e.g. ",5,9,", so ",9," cannot match inside 19; an
    ''' empty string means no filter.
    ''' </summary>
    Public ConcessionariIDS As String = ""
    Public Sub Init()
        selectedIndex = 0
        curCombo.Templates.Add(GetTemplate(False))
        curCombo.Templates.Add(GetTemplate(True))
    End Sub
    Public Sub Fill()
        Dim Ind As Integer
        ' Combo position of the next row to add; it starts at 1 because the placeholder holds 0.
        Dim Ind2 As Integer = 1
        Init()                              'Inizializza il combo
        AddItem("(Non legato a concessionario)", "")
        For Ind = 1 To MyParameters.Concessionari.Count
            If ConcessionariIDS.IndexOf("," & CStr(MyParameters.Concessionari(Ind).IdConcessionario) & ",") >= 0 Or ConcessionariIDS = "" Then
                AddItem(MyParameters.Concessionari(Ind).NomeConcessionario, MyParameters.Concessionari(Ind).Key)
                ' Example: ids 2, 5 and 9 with filter ",5,9," give rows 1 and 2; CurValue 9 sets
                ' selectedIndex to 2. With no match it stays 0.
                If MyParameters.Concessionari(Ind).IdConcessionario = CurValue Then selectedIndex = Ind2
                Ind2 = Ind2 + 1
            End If
        Next Ind

    End Sub
    Public Function Value() As Long
        Dim CurKey As String
        Value = 0
        ' Position 0 (placeholder, empty key) and -1 (nothing selected) both return 0.
        If curCombo.SelectedIndex > 0 Then
            CurKey = curCombo.Items.SelectedItem.StringData(1)
            Value = MyParameters.Concessionari(CurKey).IdConcessionario
        End If
    End Function

    Private Function GetTemplate(ByVal bSel As Boolean) As Renvaren.Controls.AdvancedComboBox.ItemTemplate
        Dim cIT As Renvaren.Controls.AdvancedComboBox.ItemTemplate
        cIT = New Renvaren.Controls.AdvancedComboBox.ItemTemplate
        If Not bSel Then
            cIT.CellTemplates.Add(cmbCellTitolo(False))
            cIT.BackColor = Tema.ComboItem.BackColor.Normal
            ' CInt rounds, so ZoomFactor 1.25 gives 28.75 and a height of 29.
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
