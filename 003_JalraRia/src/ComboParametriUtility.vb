' Fills an AdvancedComboBox with a placeholder row followed by a filtered subset of MyParameters,
' either Causali of type TipoCausale or users of type T, and reads the choice back. Each fill
' calls Init, clears the items and records in selectedIndex the row matching CurValue or
' CurValueTxt, leaving it at 0 when nothing matches; the combo's own selection is not set here.
' Because the list is filtered, row numbers do not follow collection positions. For that reason
' every row stores the item key in column 1, and the readers look items up by that key.
Imports System
Imports Renvaren.Controls
Imports Renvaren.Controls.AdvancedComboBox


Public Class ComboParametriUtility

   Public curCombo As AdvancedComboBox
   Public selectedIndex As Integer
   Public TipoCausale As String
   Public CurValue As Long
   Public CurValueTxt As String

   Public Sub Init()
      selectedIndex = 0
      ' Template 0 is the normal row and template 1 the highlighted one, matching the indices
      ' AddItem assigns.
      curCombo.Templates.Add(GetTemplate(False))
      curCombo.Templates.Add(GetTemplate(True))
   End Sub
   Public Sub Fill(Optional ByVal EmpyItem As String = "(Indicare)")
      Dim CurIndx As Integer
      ' Starts at 1 because the placeholder takes row 0, and advances only for rows actually
      ' added. With Causali of types A, B, A, TipoCausale A and CurValue matching the third, the
      ' rows are 0 placeholder, 1 first A, 2 third A, so selectedIndex is 2.
      Dim CurPos As Integer = 1

      Init()
      curCombo.Items.Clear()
      AddItem(EmpyItem, "")
      For CurIndx = 1 To MyParameters.Causali.Count
         If MyParameters.Causali.Item(CurIndx).Tipo = TipoCausale Then
            AddItem(MyParameters.Causali.Item(CurIndx).Descrizione, MyParameters.Causali.Item(CurIndx).Key)
            If MyParameters.Causali.Item(CurIndx).IdCausale = CurValue Then
               selectedIndex = CurPos
            End If
            CurPos = CurPos + 1
         End If
      Next
   End Sub

   Public Sub FillText(Optional ByVal EmpyItem As String = "(Indicare)")
      Dim CurIndx As Integer
      Dim CurPos As Integer = 1


      Init()
      curCombo.Items.Clear()
      AddItem(EmpyItem, "")
      For CurIndx = 1 To MyParameters.Causali.Count
         If MyParameters.Causali.Item(CurIndx).Tipo = TipoCausale Then
            AddItem(MyParameters.Causali.Item(CurIndx).Descrizione, MyParameters.Causali.Item(CurIndx).Key)
            ' Matches on the description text instead of the id, so when descriptions repeat, the
            ' last added row wins.
            If MyParameters.Causali.Item(CurIndx).Descrizione = CurValueTxt Then
               selectedIndex = CurPos
            End If
            CurPos = CurPos + 1
         End If
      Next
   End Sub

   Public Sub FillTecnici(Optional ByVal EmpyItem As String = "(Indicare)")
      Dim CurIndx As Integer
      Dim CurPos As Integer = 1

      Init()
      curCombo.Items.Clear()
      AddItem(EmpyItem, "")
      For CurIndx = 1 To MyParameters.Utenti.Count
         If MyParameters.Utenti.Item(CurIndx).Tipo = "T" Then
            AddItem(MyParameters.Utenti.Item(CurIndx).Nome, MyParameters.Utenti.Item(CurIndx).Key)
            If MyParameters.Utenti.Item(CurIndx).ID = CurValue Then
               selectedIndex = CurPos
            End If
            CurPos = CurPos + 1
         End If
      Next

      Exit Sub
   End Sub

   Public Function ValueTecnico() As Long
      Dim lKey As String

      ValueTecnico = 0
      If curCombo.SelectedIndex > 0 Then
         ' Column 1 holds the Utenti key stored by FillTecnici, so this only resolves after that
         ' fill.
         lKey = curCombo.Items.SelectedItem.StringData(1)
         ValueTecnico = MyParameters.Utenti.Item(lKey).ID
      End If

   End Function

   Public Function Value() As Long
      Dim lKey As String

      Value = 0
      ' Index 0, the placeholder, and -1, no selection, both return 0.
      If curCombo.SelectedIndex > 0 Then
         lKey = curCombo.Items.SelectedItem.StringData(1)
         Value = MyParameters.Causali.Item(lKey).IdCausale
      End If

   End Function

   Public Function ValueText() As String

      ValueText = ""
      If curCombo.SelectedIndex > 0 Then
         ' Returns the displayed title from column 0 rather than a looked-up value.
         ValueText = curCombo.Items.SelectedItem.StringData(0)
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
