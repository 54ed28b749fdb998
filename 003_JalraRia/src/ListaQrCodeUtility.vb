' Fills an AdvancedList with one of three kinds of rows: QR codes or readings, spare-part
' movements, or messages. Each Init variant registers the info template at position 0 and a
' normal/selected pair at positions 1 and 2. That lets every Add method pass 1 and 2 whichever
' variant ran. A caller picks the Init that matches the Add method it will use, after setting
' curLista, curImageList and both themes, because GetTemplate reads them. Each row is built from a
' names array wrapped in a Mapping and a parallel values array, then appended to DataRows.
Imports Renvaren.Controls.AdvancedList

Public Class ListaQrCodeUtility
    Public curLista As AdvancedList
    Public curImageList As ImageList
    ''' <summary>
    ''' Reset to 0 by every Init variant.
    ''' </summary>
    Public selectedIndex As Integer
    Public TemaMain As VisualTheme.ColorSchema
    Public TemaInfo As VisualTheme.ColorSchema
    ''' <summary>
    ''' Template set for AddQrCode and AddLettura rows; the selected variant carries only a delete
    ''' button.
    ''' </summary>
    Public Sub Init()
        selectedIndex = 0
        curLista.Templates.Add(GetTemplate("InfoItem"))
        curLista.Templates.Add(GetTemplate("Item"))
        curLista.Templates.Add(GetTemplate("ItemSel"))

        curLista.TouchScrolling = True
        curLista.GridLines = True

        'DA INSERIRE SEMPRE ALLA FINE DELL'INIT per impostare lo stato del listbox
        curLista.Anchor = AnchorStyles.None
    End Sub
    ''' <summary>
    ''' Template set for AddMovimentoRicambi rows, which take four text lines.
    ''' </summary>
    Public Sub InitRicambi()
        selectedIndex = 0
        curLista.Templates.Add(GetTemplate("InfoItem"))
        curLista.Templates.Add(GetTemplate("ItemRic"))
        curLista.Templates.Add(GetTemplate("ItemRicSel"))

        curLista.TouchScrolling = True
        curLista.GridLines = True

        'DA INSERIRE SEMPRE ALLA FINE DELL'INIT per impostare lo stato del listbox
        curLista.Anchor = AnchorStyles.None
    End Sub
    ''' <summary>
    ''' Like the other variants, this appends to curLista.Templates. A second Init on the same list
    ''' adds templates after positions 0 to 2, and rows keep using the first set.
    ''' </summary>
    Public Sub InitMsg()
        selectedIndex = 0
        curLista.Templates.Add(GetTemplate("InfoItem"))
        curLista.Templates.Add(GetTemplate("ItemMsg"))
        curLista.Templates.Add(GetTemplate("ItemMsgSel"))

        curLista.TouchScrolling = True
        curLista.GridLines = True

        'DA INSERIRE SEMPRE ALLA FINE DELL'INIT per impostare lo stato del listbox
        curLista.Anchor = AnchorStyles.None
    End Sub

    ''' <summary>
    ''' mpg(0) is given the number 0, which is converted to the string "0", so every QR code row
    ''' gets the same Icona value. The date goes through MAIN_FormatDataShort.
    ''' </summary>
    Public Sub AddQrCode(ByRef CurObj As md_clsQrCode)
        ' An upper bound of 7 gives eight slots. Names and values pair by index, so both arrays
        ' must stay the same size and order.
        Dim row(7) As String
        Dim mpg(7) As String

        row(0) = "Icona" : mpg(0) = 0
        row(1) = "LblData" : mpg(1) = "Data:"
        row(2) = "DATA" : mpg(2) = MAIN_FormatDataShort(CurObj.Data)
        row(3) = "lblTipo" : mpg(3) = "Tipo:"
        row(4) = "Tipo" : mpg(4) = CurObj.Tipo
        row(5) = "LblAWP" : mpg(5) = "AWP:"
        row(6) = "Identificativo" : mpg(6) = CurObj.Identificativo
        row(7) = "Key" : mpg(7) = CurObj.Key

        Dim um As Mapping = New Mapping(row)
        Dim r As New Row(1, 2, mpg, um)
        curLista.DataRows.Add(r)
    End Sub
    ''' <summary>
    ''' Uses the same field names as AddQrCode, so it fits the same templates. The icon comes from
    ''' the reading, and the date is passed as CurObj.Data without the short formatting the other
    ''' methods apply.
    ''' </summary>
    Public Sub AddLettura(ByRef CurObj As md_clsLettura)
        Dim row(7) As String
        Dim mpg(7) As String

        row(0) = "Icona" : mpg(0) = CurObj.GetIcona
        row(1) = "LblData" : mpg(1) = "Data:"
        row(2) = "DATA" : mpg(2) = CurObj.Data
        row(3) = "lblTipo" : mpg(3) = "Tipo:"
        row(4) = "Tipo" : mpg(4) = CurObj.Tipo
        row(5) = "LblAWP" : mpg(5) = "AWP:"
        row(6) = "Identificativo" : mpg(6) = CurObj.Identificativo
        row(7) = "Key" : mpg(7) = CurObj.Key

        Dim um As Mapping = New Mapping(row)
        Dim r As New Row(1, 2, mpg, um)
        curLista.DataRows.Add(r)
    End Sub
    ''' <summary>
    ''' Fills twelve slots: the icon, five label/value pairs and the key. Quantita is converted to a
    ''' string on assignment.
    ''' </summary>
    Public Sub AddMovimentoRicambi(ByRef CurObj As md_clsRicambioMovimento)
        Dim row(11) As String
        Dim mpg(11) As String

        row(0) = "Icona" : mpg(0) = CurObj.GetIcona
        row(1) = "LblData" : mpg(1) = "Data"
        row(2) = "DATA" : mpg(2) = MAIN_FormatDataShort(CurObj.DataOra)
        row(3) = "LblQta" : mpg(3) = "Quantita:"
        row(4) = "Qta" : mpg(4) = CurObj.Quantita
        row(5) = "LblProv" : mpg(5) = "Prov:"
        row(6) = "Prov" : mpg(6) = CurObj.CodiceProvenienza
        row(7) = "LblDest" : mpg(7) = "Dest:"
        row(8) = "Dest" : mpg(8) = CurObj.CodiceDestinazione
        row(9) = "LblRic" : mpg(9) = "Ric:"
        row(10) = "Ric" : mpg(10) = CurObj.CodiceRicambio
        row(11) = "Key" : mpg(11) = CurObj.Key


        Dim um As Mapping = New Mapping(row)
        Dim r As New Row(1, 2, mpg, um)
        curLista.DataRows.Add(r)
    End Sub
    ''' <summary>
    ''' Messages keep the sender/recipient value under the name "Mittente" in both directions, so
    ''' one cell shows whichever one applies.
    ''' </summary>
    Public Sub AddMessaggio(ByRef CurObj As md_clsMessaggio)
        Dim row(7) As String
        Dim mpg(7) As String

        row(0) = "Icona" : mpg(0) = CurObj.getIcona()
        row(1) = "LblData" : mpg(1) = "Data:"
        row(2) = "DATA" : mpg(2) = MAIN_FormatDataShort(CurObj.DataOra)
        row(3) = "lblTipo" : mpg(3) = "Tipo:"
        row(4) = "Tipo" : mpg(4) = CurObj.Tipo
        ' Only the exact text "OUT" shows the sender labelled "Mitt:". Any other direction,
        ' including an empty one, shows the recipient labelled "Dest:".
        If CurObj.Direzione = "OUT" Then
            row(5) = "LblMit" : mpg(5) = "Mitt:"
            row(6) = "Mittente" : mpg(6) = CurObj.Mittente
        Else
            row(5) = "LblMit" : mpg(5) = "Dest:"
            row(6) = "Mittente" : mpg(6) = CurObj.Destinatario()
        End If
        row(7) = "Key" : mpg(7) = CurObj.Key

        Dim um As Mapping = New Mapping(row)
        Dim r As New Row(1, 2, mpg, um)
        curLista.DataRows.Add(r)
    End Sub
    ''' <summary>
    ''' Uses template position 0 for both states. The key "NEW" tells this row apart from rows keyed
    ''' by their object.
    ''' </summary>
    Public Sub AddRigaInfo(ByRef Riga1 As String)
        Dim row(1) As String
        Dim mpg(1) As String

        row(0) = "Riga1" : mpg(0) = Riga1
        row(1) = "KEY" : mpg(1) = "NEW"

        Dim um As Mapping = New Mapping(row)
        Dim r As New Row(0, 0, mpg, um)
        curLista.DataRows.Add(r)
    End Sub
    ''' <summary>
    ''' Builds one named template; an unknown name yields a template with no cells. In each layout
    ''' the third argument of a text cell follows the index of its value in the Add methods' mpg
    ''' array, and the boolean is True only in the selected variants.
    ''' </summary>
    Private Function GetTemplate(ByVal Tipo As String) As RowTemplate

        GetTemplate = New RowTemplate
        Dim u As CellUtility = New CellUtility
        u.curImageList = curImageList

        ' *** INIZIO CONFIGURAZIONE CELLE
        Select Case Tipo
            ' A text line across the top and a new-item button at y 24. The button's 24 height
            ' ends at 48, within the 52-unit row.
            Case "InfoItem"
                GetTemplate.CellTemplates.Add(u.CellTextSmall("Riga1", False, 0, 4, 4, 213, 14, TemaInfo))
                GetTemplate.CellTemplates.Add(u.CellBtn("Nuovo", "N", 160, 24, 60, 24))
                GetTemplate.BackColor = TemaInfo.BackColor.Normal
                ' Heights are base units multiplied by ZoomFactor, so 52 at a ZoomFactor of 2
                ' gives 104.
                GetTemplate.Height = 52 * ZoomFactor
            Case "ItemMsg"
                GetTemplate.CellTemplates.Add(u.CellImage(0))
                GetTemplate.CellTemplates.Add(u.CellEtichetta("lblData", False, 1, 40, 2, 44, 16, TemaMain))
                GetTemplate.CellTemplates.Add(u.CellTextSmall("DATA", False, 2, 76, 2, 64, 16, TemaMain))
                GetTemplate.CellTemplates.Add(u.CellEtichetta("lblTipo", False, 3, 130, 2, 40, 16, TemaMain))
                GetTemplate.CellTemplates.Add(u.CellTextSmall("Tipo", False, 4, 168, 2, 60, 16, TemaMain))
                GetTemplate.CellTemplates.Add(u.CellEtichetta("LblMittente", False, 5, 40, 18, 60, 16, TemaMain))
                GetTemplate.CellTemplates.Add(u.CellTextSmall("Mittente", False, 6, 84, 18, 144, 16, TemaMain))
                GetTemplate.BackColor = TemaMain.BackColor.Normal
                GetTemplate.Height = 38 * ZoomFactor
            ' Adds edit and delete buttons at y 34. The height rises from 38 to 60, so the 24-high
            ' buttons end at 58 inside the row.
            Case "ItemMsgSel"
                GetTemplate.CellTemplates.Add(u.CellImage(0))
                GetTemplate.CellTemplates.Add(u.CellEtichetta("lblData", True, 1, 40, 2, 44, 16, TemaMain))
                GetTemplate.CellTemplates.Add(u.CellTextSmall("DATA", True, 2, 76, 2, 64, 16, TemaMain))
                GetTemplate.CellTemplates.Add(u.CellEtichetta("lblTipo", True, 3, 130, 2, 40, 16, TemaMain))
                GetTemplate.CellTemplates.Add(u.CellTextSmall("Tipo", True, 4, 168, 2, 60, 16, TemaMain))
                GetTemplate.CellTemplates.Add(u.CellEtichetta("LblMittente", True, 5, 40, 18, 60, 16, TemaMain))
                GetTemplate.CellTemplates.Add(u.CellTextSmall("Mittente", True, 6, 84, 18, 144, 16, TemaMain))
                GetTemplate.CellTemplates.Add(u.CellBtn("Modifica", "E", 58, 34, 72, 24))
                GetTemplate.CellTemplates.Add(u.CellBtn("Cancella", "D", 142, 34, 72, 24))
                GetTemplate.BackColor = TemaMain.BackColor.Selected
                GetTemplate.Height = 60 * ZoomFactor
            Case "Item"
                GetTemplate.CellTemplates.Add(u.CellImage(0))
                GetTemplate.CellTemplates.Add(u.CellEtichetta("lblData", False, 1, 40, 2, 44, 16, TemaMain))
                GetTemplate.CellTemplates.Add(u.CellTextSmall("DATA", False, 2, 76, 2, 64, 16, TemaMain))
                GetTemplate.CellTemplates.Add(u.CellEtichetta("lblTipo", False, 3, 130, 2, 40, 16, TemaMain))
                GetTemplate.CellTemplates.Add(u.CellTextSmall("Tipo", False, 4, 168, 2, 60, 16, TemaMain))
                GetTemplate.CellTemplates.Add(u.CellEtichetta("LblAWP", False, 5, 40, 18, 50, 16, TemaMain))
                GetTemplate.CellTemplates.Add(u.CellTextSmall("Identifiativo", False, 6, 84, 18, 144, 16, TemaMain))
                GetTemplate.BackColor = TemaMain.BackColor.Normal
                GetTemplate.Height = 38 * ZoomFactor
            ' Has only a delete button, placed where ItemMsgSel puts its delete button, with the
            ' same 60 height.
            Case "ItemSel"
                GetTemplate.CellTemplates.Add(u.CellImage(0))
                GetTemplate.CellTemplates.Add(u.CellEtichetta("lblData", True, 1, 40, 2, 44, 16, TemaMain))
                GetTemplate.CellTemplates.Add(u.CellTextSmall("DATA", True, 2, 76, 2, 64, 16, TemaMain))
                GetTemplate.CellTemplates.Add(u.CellEtichetta("lblTipo", True, 3, 130, 2, 40, 16, TemaMain))
                GetTemplate.CellTemplates.Add(u.CellTextSmall("Tipo", True, 4, 168, 2, 60, 16, TemaMain))
                GetTemplate.CellTemplates.Add(u.CellEtichetta("LblAWP", True, 5, 40, 18, 50, 16, TemaMain))
                GetTemplate.CellTemplates.Add(u.CellTextSmall("Identifiativo", True, 6, 84, 18, 144, 16, TemaMain))
                GetTemplate.CellTemplates.Add(u.CellBtn("Cancella", "D", 142, 34, 72, 24))
                GetTemplate.BackColor = TemaMain.BackColor.Selected
                GetTemplate.Height = 60 * ZoomFactor
            ' Four text lines sit at y 2, 18, 34 and 50, each 16 high, so the last ends at 66
            ' within the 68 height. The quantity uses a right-aligned cell.
            Case "ItemRic"
                GetTemplate.CellTemplates.Add(u.CellImage(0))
                GetTemplate.CellTemplates.Add(u.CellEtichetta("lblData", False, 1, 40, 2, 44, 16, TemaMain))
                GetTemplate.CellTemplates.Add(u.CellTextSmall("DATA", False, 2, 76, 2, 64, 16, TemaMain))
                GetTemplate.CellTemplates.Add(u.CellEtichetta("lblQta", False, 3, 126, 2, 64, 16, TemaMain))
                GetTemplate.CellTemplates.Add(u.CellTextSmallRight("Qta", False, 4, 180, 2, 30, 16, TemaMain))
                GetTemplate.CellTemplates.Add(u.CellEtichetta("LblProv", False, 5, 40, 18, 70, 16, TemaMain))
                GetTemplate.CellTemplates.Add(u.CellTextSmall("PROV", False, 6, 86, 18, 110, 16, TemaMain))
                GetTemplate.CellTemplates.Add(u.CellEtichetta("LblDest", False, 7, 40, 34, 70, 16, TemaMain))
                GetTemplate.CellTemplates.Add(u.CellTextSmall("DEST", False, 8, 86, 34, 110, 16, TemaMain))
                GetTemplate.CellTemplates.Add(u.CellEtichetta("lblRic", False, 9, 40, 50, 70, 16, TemaMain))
                GetTemplate.CellTemplates.Add(u.CellTextSmall("RIC", False, 10, 86, 50, 110, 16, TemaMain))
                GetTemplate.BackColor = TemaMain.BackColor.Normal
                GetTemplate.Height = 68 * ZoomFactor
            ' The buttons sit at y 68, just below the fourth line, and end at 92, which is exactly
            ' the selected height.
            Case "ItemRicSel"
                GetTemplate.CellTemplates.Add(u.CellImage(0))
                GetTemplate.CellTemplates.Add(u.CellEtichetta("lblData", True, 1, 40, 2, 44, 16, TemaMain))
                GetTemplate.CellTemplates.Add(u.CellTextSmall("DATA", True, 2, 76, 2, 64, 16, TemaMain))
                GetTemplate.CellTemplates.Add(u.CellEtichetta("lblQta", True, 3, 126, 2, 64, 16, TemaMain))
                GetTemplate.CellTemplates.Add(u.CellTextSmallRight("Qta", True, 4, 180, 2, 30, 16, TemaMain))
                GetTemplate.CellTemplates.Add(u.CellEtichetta("LblProv", True, 5, 40, 18, 70, 16, TemaMain))
                GetTemplate.CellTemplates.Add(u.CellTextSmall("PROV", True, 6, 86, 18, 110, 16, TemaMain))
                GetTemplate.CellTemplates.Add(u.CellEtichetta("LblDest", True, 7, 40, 34, 70, 16, TemaMain))
                GetTemplate.CellTemplates.Add(u.CellTextSmall("DEST", True, 8, 86, 34, 110, 16, TemaMain))
                GetTemplate.CellTemplates.Add(u.CellEtichetta("lblRic", True, 9, 40, 50, 70, 16, TemaMain))
                GetTemplate.CellTemplates.Add(u.CellTextSmall("RIC", True, 10, 86, 50, 110, 16, TemaMain))
                GetTemplate.CellTemplates.Add(u.CellBtn("Modifica", "E", 58, 68, 66, 24))
                GetTemplate.CellTemplates.Add(u.CellBtn("Cancella", "D", 142, 68, 72, 24))
                GetTemplate.BackColor = TemaMain.BackColor.Selected
                GetTemplate.Height = 92 * ZoomFactor


        End Select
        ' *** FINE CONFIGURAZIONE CELLE
    End Function

End Class
