' Fills an AdvancedComboBox with locali, either from MyLocaliLst through Fill or from MyJobLocali
' through FillJob, and reads the chosen entry back as an id or bar code. Callers set curCombo and
' CurLocaleID first. Fill or FillJob then calls Init to register three item templates, adds a
' placeholder row at position 0 and then one row per list entry, so combo row n matches item n of
' the 1-based collection. The readers rely on that match, so LocaleId and LocaleBarCode expect
' Fill and LocaleJobId expects FillJob. selectedIndex records the row of the current locale, but
' the class never applies it to the combo itself.
Imports System
Imports Renvaren.Controls
Imports Renvaren.Controls.AdvancedComboBox

Public Class ComboLocaliUtility

   Public curCombo As AdvancedComboBox
   ''' <summary>
   ''' Combo row of the entry whose IdDb equals CurLocaleID after a fill; it stays 0, the
   ''' placeholder, when none matches.
   ''' </summary>
   Public selectedIndex As Integer
   Public CurLocaleID As Long


   Public Function LocaleId() As Long

      LocaleId = 0
      ' Index 0 is the placeholder and -1 means no selection, so both give 0; any other index is
      ' used directly as the 1-based list position, e.g. row 2 reads MyLocaliLst.Item(2).
      If curCombo.SelectedIndex > 0 Then
         LocaleId = MyLocaliLst.Item(curCombo.SelectedIndex).IdDb
      End If

   End Function

   Public Function LocaleJobId() As Long

      LocaleJobId = 0
      If curCombo.SelectedIndex > 0 Then
         LocaleJobId = MyJobLocali.Item(curCombo.SelectedIndex).IdDb
      End If

   End Function

   Public Function LocaleBarCode() As String

      LocaleBarCode = ""
      If curCombo.SelectedIndex > 0 Then
         LocaleBarCode = MyLocaliLst.Item(curCombo.SelectedIndex).GetBarCode
      End If

   End Function


   Public Sub Init()
      selectedIndex = 0
      ' Order matters: AddItem refers to templates by position, 1 for the drop-down row and 2 for
      ' its highlighted form; CmbItem at position 0 is not assigned to any item here.
      curCombo.Templates.Add(GetTemplate("CmbItem"))
      curCombo.Templates.Add(GetTemplate("DropItem"))
      curCombo.Templates.Add(GetTemplate("DropItemSel"))
   End Sub


   Public Sub Fill()
      Dim CurIndx As Integer
      Dim myScorro As md_clsLocaliListItem

      Init()
      curCombo.BeginUpdate()

      AddItem()
      ' CurIndx runs from 1 to Count and the placeholder already fills row 0, so each entry lands
      ' at combo row CurIndx; if several entries share CurLocaleID, the last one wins.
      For CurIndx = 1 To MyLocaliLst.Count
         myScorro = MyLocaliLst.Item(CurIndx)
         AddItem(MyLocaliLst.Item(CurIndx))

         '' Controllo quale va evidenziato in pratica seleziona il locale attuale e va sempre messo in giusto punto ciclo
         If myScorro.IdDb = CurLocaleID Then
            selectedIndex = CurIndx
         End If
         myScorro = Nothing

      Next
      curCombo.EndUpdate()
   End Sub

   Public Sub FillJob()
      Dim CurIndx As Integer
      Dim myScorro As md_clsLocale

      Init()
      curCombo.BeginUpdate()

      AddItem()
      For CurIndx = 1 To MyJobLocali.Count
         myScorro = MyJobLocali.Item(CurIndx)
         AddItem(MyJobLocali.Item(CurIndx))

         '' Controllo quale va evidenziato in pratica seleziona il locale attuale e va sempre messo in giusto punto ciclo
         If myScorro.IdDb = CurLocaleID Then
            selectedIndex = CurIndx

         End If
         myScorro = Nothing
      Next
      curCombo.EndUpdate()
   End Sub

   Public Function GetTemplate(ByVal Tipo As String) As ItemTemplate
      Dim MyTemplates As New ItemTemplate
      ' An unrecognised Tipo falls through and returns a template with no cells and default
      ' settings.
      Select Case Tipo
         Case "CmbItem"
            MyTemplates.CellTemplates.Add(cmbCellTitoloCmb)
            MyTemplates.BackColor = Tema.ComboItem.BackColor.Normal
            MyTemplates.Height = 22 * ZoomFactor
         Case "DropItem"
            MyTemplates.CellTemplates.Add(cmbCellTitolo(False))
            MyTemplates.CellTemplates.Add(cmbCellEtichetta(False))
            MyTemplates.BackColor = Tema.ComboItem.BackColor.Normal
            ' Height scales with ZoomFactor while fonts keep fixed point sizes; at ZoomFactor 1.5
            ' the row is 54 high, with the title at y 3 and the label at y 27.
            MyTemplates.Height = 36 * ZoomFactor
         Case "DropItemSel"
            MyTemplates.CellTemplates.Add(cmbCellTitolo(True))
            MyTemplates.CellTemplates.Add(cmbCellEtichetta(True))
            MyTemplates.BackColor = Tema.ComboItem.BackColor.Selected
            MyTemplates.Height = 36 * ZoomFactor
      End Select

      Return MyTemplates
   End Function

   Private Function cmbCellTitoloCmb() As TextCell
      Dim MyCell As New TextCell
      MyCell.CellSource.ColumnIndex = 0
      MyCell.DesignName = "cmbTitolo"
      MyCell.Location = New System.Drawing.Point(5 * ZoomFactor, 5 * ZoomFactor)
      MyCell.Size = New System.Drawing.Size(180 * ZoomFactor, 14 * ZoomFactor)
      MyCell.TextFont = New System.Drawing.Font("Tahoma", 10, System.Drawing.FontStyle.Bold)
      Return MyCell
   End Function
   Private Function cmbCellTitolo(ByVal bSelected As Boolean) As TextCell
      Dim MyCell As New TextCell
      MyCell.CellSource.ColumnIndex = 0
      MyCell.DesignName = "cmbTitolo"
      MyCell.Location = New System.Drawing.Point(5 * ZoomFactor, 2 * ZoomFactor)
      MyCell.Size = New System.Drawing.Size(180 * ZoomFactor, 16 * ZoomFactor)
      MyCell.TextFont = New System.Drawing.Font("Tahoma", 10, System.Drawing.FontStyle.Regular)
      If bSelected Then
         MyCell.ForeColor = Tema.ComboItem.ForeColorTxt.Selected
      Else
         MyCell.ForeColor = Tema.ComboItem.ForeColorTxt.Normal
      End If
      Return MyCell
   End Function

   Private Function cmbCellEtichetta(ByVal bSelected As Boolean) As TextCell
      Dim MyCell As New TextCell
      ' Column 1 shows StringData(1), the address, under the title; the title cell spans y 2 to 18
      ' and this one 18 to 34, inside the 36-high row.
      MyCell.CellSource.ColumnIndex = 1
      MyCell.DesignName = "cmbEtichetta"
      MyCell.Location = New System.Drawing.Point(5 * ZoomFactor, 18 * ZoomFactor)
      MyCell.Size = New System.Drawing.Size(180 * ZoomFactor, 16 * ZoomFactor)
      MyCell.TextFont = New System.Drawing.Font("Tahoma", 9, System.Drawing.FontStyle.Regular)
      If bSelected Then
         MyCell.ForeColor = Tema.ComboItem.ForeColorLabel.Selected
      Else
         MyCell.ForeColor = Tema.ComboItem.ForeColorLabel.Normal
      End If
      Return MyCell
   End Function

#Region "riempimento unificato"
   Private Sub AddItem(ByRef Mylocale As md_clsLocaliListItem)
      Dim MyData(2) As String
      Dim NewItem As ListItem

      MyData(0) = Mylocale.Nome
      MyData(1) = Mylocale.Indirizzo
      ' Column 2 holds L plus the id, e.g. L42; none of the cell templates here display column 2.
      MyData(2) = "L" & Mylocale.IdDb

      NewItem = New ListItem
      NewItem.TemplateIndex = 1
      NewItem.SelectedTemplateIndex = 2
      NewItem.StringData = MyData
      curCombo.Items.Add(NewItem)

   End Sub
   Private Sub AddItem(ByRef Mylocale As md_clsLocale)
      Dim MyData(2) As String
      Dim NewItem As ListItem

      MyData(0) = Mylocale.Nome
      MyData(1) = Mylocale.Indirizzo
      MyData(2) = "L" & Mylocale.IdDb

      NewItem = New ListItem
      NewItem.TemplateIndex = 1
      NewItem.SelectedTemplateIndex = 2
      NewItem.StringData = MyData
      curCombo.Items.Add(NewItem)

   End Sub

   ''' <summary>
   ''' Placeholder row added first by Fill and FillJob so that it sits at index 0, which the readers
   ''' treat as no locale and answer with 0 or an empty string.
   ''' </summary>
   Private Sub AddItem()
      Dim MyData(2) As String
      Dim NewItem As ListItem

      MyData(0) = "(Nessuno)"
      MyData(1) = "Nessun locale"
      MyData(2) = ""

      NewItem = New ListItem
      NewItem.TemplateIndex = 1
      NewItem.SelectedTemplateIndex = 2
      NewItem.StringData = MyData
      curCombo.Items.Add(NewItem)

   End Sub
#End Region ''riempimento unificato

End Class
