' Fills an AdvancedComboBox with companies from MyParameters.Societa, optionally limited to the
' ids in SocietaIDS, and reads the chosen company id back through the key stored in each row.
' There is no placeholder row, so the first company sits at index 0. When no IdSocieta equals
' CurValue, selectedIndex falls back to that first row.
Imports System
Imports Renvaren.Controls
Imports Renvaren.Controls.AdvancedComboBox


Public Class ComboSocietaUtility
   Public curCombo As AdvancedComboBox
   Public selectedIndex As Integer
   Public CurValue As Long
    ''' <summary>
    ''' Empty means every company; otherwise ids are searched as ,id, so the list needs commas at
    ''' both ends, e.g. ,3,7, admits 7 but not 17.
    ''' </summary>
    Public SocietaIDS As String = ""


   Public Sub Init()
      selectedIndex = 0
      curCombo.Templates.Add(GetTemplate(False))
      curCombo.Templates.Add(GetTemplate(True))
   End Sub
   Public Sub Fill()
      Dim CurIndx As Integer
        ' Starts at 0 because no placeholder precedes the companies.
        Dim CurPos As Integer = 0

      Init()

      For CurIndx = 1 To MyParameters.Societa.Count
            If SocietaIDS.IndexOf("," & MyParameters.Societa.Item(CurIndx).IdSocieta & ",") >= 0 Or SocietaIDS = "" Then
            AddItem(MyParameters.Societa.Item(CurIndx).NomeSocieta, MyParameters.Societa.Item(CurIndx).Key)
            If MyParameters.Societa.Item(CurIndx).IdSocieta = CurValue Then
               selectedIndex = CurPos
            End If
            CurPos = CurPos + 1
         End If
      Next

      Exit Sub
   End Sub

   Public Function Value() As Long
      Dim lKey As String

      Value = 0
      ' Accepts index 0 since it is a real company; only -1, no selection, returns 0.
      If curCombo.SelectedIndex >= 0 Then
         lKey = curCombo.Items.SelectedItem.StringData(1)
         ' The key in column 1 is used rather than the row index because filtering breaks the
         ' row-to-collection match.
         Value = MyParameters.Societa.Item(lKey).IdSocieta
      End If

   End Function

   Private Function GetTemplate(ByVal bSel As Boolean) As ItemTemplate
      Dim MyTemplates As New ItemTemplate

      If Not bSel Then
         MyTemplates.CellTemplates.Add(cmbCellTitolo(False))
         MyTemplates.BackColor = Tema.ComboItem.BackColor.Normal
         MyTemplates.Height = 23 * ZoomFactor
      Else
         MyTemplates.CellTemplates.Add(cmbCellTitolo(True))
         MyTemplates.BackColor = Tema.ComboItem.BackColor.Selected
         MyTemplates.Height = 23 * ZoomFactor
      End If

      Return MyTemplates
   End Function

   Private Function cmbCellTitolo(ByVal bSelected As Boolean) As TextCell
      Dim MyCell As New TextCell
      MyCell.CellSource.ColumnIndex = 0
      MyCell.DesignName = "cmbTitolo"
      MyCell.Location = New System.Drawing.Point(2 * ZoomFactor, 4 * ZoomFactor)
      MyCell.Size = New System.Drawing.Size(180 * ZoomFactor, 16 * ZoomFactor)
      MyCell.TextFont = New System.Drawing.Font("Tahoma", 10, System.Drawing.FontStyle.Bold)
      If bSelected Then
         MyCell.ForeColor = Tema.ComboItem.ForeColorTxt.Selected
      Else
         MyCell.ForeColor = Tema.ComboItem.ForeColorTxt.Normal
      End If
      Return MyCell
   End Function


#Region "riempimento unificato"
   Public Sub AddItem(ByVal Titolo As String, ByVal Key As String)

      Dim MyData(1) As String
      MyData(0) = Titolo
      MyData(1) = Key

      Dim NewItem As ListItem
      NewItem = New ListItem
      NewItem.TemplateIndex = 0
      NewItem.SelectedTemplateIndex = 1
      NewItem.StringData = MyData
      curCombo.Items.Add(NewItem)

   End Sub
#End Region ''riempimento unificato

End Class
