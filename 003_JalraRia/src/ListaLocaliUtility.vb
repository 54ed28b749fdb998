' Fills an AdvancedList with rows of one chosen kind, plus info rows and venue rows. Init rebuilds
' the template set so that position 0 is the info template, positions 1 and 2 are the normal and
' selected templates for the chosen kind, and positions 3 and 4 are the venue templates. Every Add
' method then builds a row whose two template numbers point at those positions. Each Add method
' also builds a Mapping of friendly names in the same order as its values, and the value indices
' match the column numbers the template cells read. curLista, curImageList and the three themes
' must be set before Init, since GetTemplate reads them.
Imports Renvaren.Controls.AdvancedList

Public Class ListaLocaliUtility

    Public curLista As AdvancedList
    Public curImageList As ImageList
    Public selectedIndex As Integer

    ''' <summary>
    ''' TemaMain styles the kind-specific rows, TemaSmall the venue rows and TemaInfo the text of
    ''' the info rows.
    ''' </summary>
    Public TemaMain As VisualTheme.ColorSchema
    Public TemaSmall As VisualTheme.ColorSchema
    Public TemaInfo As VisualTheme.ColorSchema


    ''' <summary>
    ''' TipoLista picks the kind: G, I, A, T or S. Any other code adds no pair, so the venue
    ''' templates shift down to positions 1 and 2, and rows built with 3 and 4 no longer match them.
    ''' </summary>
    Public Sub Init(ByVal TipoLista As String)
        selectedIndex = 0
        ' A fresh TemplateSet replaces the old one, so calling Init again for another kind does
        ' not pile up templates and the positions stay fixed.
        curLista.Templates = New TemplateSet
        curLista.Templates.Add(GetTemplate("InfoItem"))
        Select Case TipoLista
            Case "G"
                curLista.Templates.Add(GetTemplate("GuastoItem"))
                curLista.Templates.Add(GetTemplate("GuastoItemSel"))
            Case "I"
                curLista.Templates.Add(GetTemplate("IncassoItem"))
                curLista.Templates.Add(GetTemplate("IncassoItemSel"))
            Case "A"
                curLista.Templates.Add(GetTemplate("AttivitaItem"))
                curLista.Templates.Add(GetTemplate("AttivitaItemSel"))
            Case "T"
                curLista.Templates.Add(GetTemplate("ToDoItem"))
                curLista.Templates.Add(GetTemplate("ToDoItemSel"))
            Case "S"
                curLista.Templates.Add(GetTemplate("SpostamentoItem"))
                curLista.Templates.Add(GetTemplate("SpostamentoItemSel"))
        End Select
        ' These are added last so they land at 3 and 4 after the kind's pair. AddLocaleGen and
        ' AddLocaleWeb build rows with those two numbers.
        curLista.Templates.Add(GetTemplate("LocaleItem"))
        curLista.Templates.Add(GetTemplate("LocaleItemSel"))

        curLista.TouchScrolling = True
        curLista.GridLines = True
        curLista.Anchor = AnchorStyles.None
    End Sub
    ''' <summary>
    ''' Builds a row for a fault record. The venue is looked up in MyJobLocali under "L" plus the
    ''' venue id, so IdLocale 42 reads entry "L42", and that entry must exist for the row to be
    ''' built.
    ''' </summary>
    Public Sub AddGuasto(ByRef CurObj As md_clsGuasto)
        Dim CurMapping As Mapping
        Dim CurRow As Row
        Dim Friendly(6) As String
        Dim Values(6) As String

        Friendly(0) = "Icona"
        Friendly(1) = "NomeLocale"
        Friendly(2) = "AWP"
        Friendly(3) = "Stato"
        Friendly(4) = "LblURGENZA"
        Friendly(5) = "Urgenza"
        Friendly(6) = "Key"

        CurMapping = New Mapping(Friendly)

        ' getIcona supplies column 0, which the CellImage(0) cell of every kind template reads.
        Values(0) = CurObj.getIcona
        ' The name is shown with the place in parentheses: a venue named Alfa in place Beta gives
        ' "Alfa (Beta)".
        Values(1) = MyJobLocali.Item("L" & CurObj.IdLocale).Nome & " (" & MyJobLocali.Item("L" & CurObj.IdLocale).Localita & ")"
        ' The device text comes from the venue's device collection, found by both the device id
        ' and its category.
        Values(2) = MyJobLocali.Item("L" & CurObj.IdLocale).Apparecchi.FindByCat(CurObj.ApparecchioId, CurObj.ApparecchioCategoria)
        Values(3) = CurObj.StatoMacchinaText

        ' Columns 4 and 5 pair a fixed label with its value, matching the LblUrgenza label cell
        ' and the Urgenza text cell in the fault templates.
        Values(4) = "Urgenza:"
        Values(5) = CurObj.LivelloUrgenza

        ' The key sits in column 6, which the fault templates give no cell, so it travels with the
        ' row without being drawn.
        Values(6) = CurObj.Key

        ' 1 and 2 are the kind pair from Init, so this row renders with the fault templates only
        ' when Init was called with "G". The same holds for each other kind row and its letter.
        CurRow = New Row(1, 2, Values, CurMapping)
        curLista.DataRows.Add(CurRow)
    End Sub
    Public Sub AddAttivita(ByRef CurObj As md_clsAttivita)
        Dim CurMapping As Mapping
        Dim CurRow As Row
        Dim Friendly(7) As String
        Dim Values(7) As String

        Friendly(0) = "Icona"
        Friendly(1) = "NomeLocale"
        Friendly(2) = "LblPar"
        Friendly(3) = "Causale"
        Friendly(4) = "LblData"
        Friendly(5) = "Data"
        Friendly(6) = "Note"
        Friendly(7) = "Key"

        CurMapping = New Mapping(Friendly)

        ' Every activity row gets the same fixed value in column 0, stored as the string "11". The
        ' other kinds instead ask the object for its icon.
        Values(0) = 11
        Values(1) = MyJobLocali.Item("L" & CurObj.Idlocale).Nome & " (" & MyJobLocali.Item("L" & CurObj.Idlocale).Localita & ")"
        Values(2) = "Tipo:"
        ' The reason text is looked up among the parameter reasons by id within the "ATT" group.
        Values(3) = MyParameters.Causali.Find(CurObj.IdCausale, "ATT")
        Values(4) = "Data:"
        ' The date is formatted by MAIN_FormatDataShort before it is stored, since every value in
        ' a row is a string.
        Values(5) = MAIN_FormatDataShort(CurObj.DataOra)
        ' Descrizione fills column 6, the Note cell that the activity templates draw on a third
        ' line.
        Values(6) = CurObj.Descrizione
        Values(7) = CurObj.Key

        CurRow = New Row(1, 2, Values, CurMapping)
        curLista.DataRows.Add(CurRow)
    End Sub
    ''' <summary>
    ''' Builds a movement row. Unlike the fault, activity and to-do rows, it needs no venue lookup,
    ''' because the source, destination and device texts all come from the object.
    ''' </summary>
    Public Sub AddSpostamento(ByRef CurObj As md_clsSpostamento)
        Dim CurMapping As Mapping
        Dim CurRow As Row
        Dim Friendly(7) As String
        Dim Values(7) As String

        Friendly(0) = "Icona"
        Friendly(1) = "LblProvenienza"
        Friendly(2) = "Provenienza"
        Friendly(3) = "LblDestinazione"
        Friendly(4) = "Destinazione"
        Friendly(5) = "lblApparecchio"
        Friendly(6) = "Apparecchio"
        ' The key name is spelled KEY here and in AddRigaInfo but Key in the other rows. Code that
        ' reads the mapping by name must use the spelling of the row's kind.
        Friendly(7) = "KEY"


        CurMapping = New Mapping(Friendly)

        Values(0) = CurObj.getIcona
        Values(1) = "Da: "
        Values(2) = CurObj.ProvenienzaText
        Values(3) = "A:  "
        Values(4) = CurObj.DestinazioneText
        Values(5) = "App:"
        Values(6) = CurObj.ApparecchioText
        Values(7) = CurObj.Key

        CurRow = New Row(1, 2, Values, CurMapping)
        curLista.DataRows.Add(CurRow)
    End Sub
    Public Sub AddTodo(ByRef CurObj As md_clsToDo)
        Dim CurMapping As Mapping
        Dim CurRow As Row
        Dim Friendly(8) As String
        Dim Values(8) As String

        Friendly(0) = "Icona"
        Friendly(1) = "NomeLocale"
        Friendly(2) = "LblData"
        Friendly(3) = "Data"
        Friendly(4) = "LblEsito"
        Friendly(5) = "Esito"
        Friendly(6) = "Descrizione"
        Friendly(7) = "Note"
        Friendly(8) = "Key"

        CurMapping = New Mapping(Friendly)

        ' The venue of a to-do item is not pulled into the job, so its name comes from the list.
        Values(0) = IconeListaLocaliEnum.isc_todo_ok
        Values(1) = MyLocaliLst.Item("L" & CurObj.Idlocale).Nome & " (" & MyLocaliLst.Item("L" & CurObj.Idlocale).Localita & ")"
        Values(2) = "Data:"
        Values(3) = MAIN_FormatDataShort(CurObj.DataOra)
        ' Columns 4 and 5 hold the outcome label and value. Column 7 holds the notes, which only
        ' the selected to-do template draws.
        Values(4) = "Esito:"
        Values(5) = CurObj.Esito
        Values(6) = CurObj.Descrizione
        Values(7) = CurObj.Note
        Values(8) = CurObj.Key

        CurRow = New Row(1, 2, Values, CurMapping)
        curLista.DataRows.Add(CurRow)
    End Sub
    ''' <summary>
    ''' Builds a collection row straight from a venue object, so no lookup is needed. The name and
    ''' place are joined without a space, giving "Alfa(Beta)".
    ''' </summary>
    Public Sub AddIncasso(ByRef CurObj As md_clsLocale)
        Dim CurMapping As Mapping
        Dim CurRow As Row
        Dim Friendly(6) As String
        Dim Values(6) As String

        Friendly(0) = "Icona"
        Friendly(1) = "NomeLocale"
        Friendly(2) = "LblAzioni"
        Friendly(3) = "Azioni"
        Friendly(4) = "LblTotesattore"
        Friendly(5) = "TotaleEsattore"
        Friendly(6) = "Key"


        CurMapping = New Mapping(Friendly)

        Values(0) = CurObj.getIcona
        Values(1) = CurObj.Nome & "(" & CurObj.Localita & ")"
        Values(2) = "Azioni"
        ' Column 3 carries the venue's activity state, shown right-aligned in the collection
        ' templates.
        Values(3) = CurObj.StatoAttivita
        Values(4) = "Tot Esattore"
        ' The collector total is formatted with two decimals, so 12.5 becomes "12.50". Digit
        ' grouping and the decimal mark follow the current culture.
        Values(5) = FormatNumber(CurObj.IncassoEsattore, 2)
        Values(6) = CurObj.Key

        CurRow = New Row(1, 2, Values, CurMapping)
        curLista.DataRows.Add(CurRow)
    End Sub

    ''' <summary>
    ''' Adds a two-line message row. Both numbers are 0, the InfoItem position, so the row looks the
    ''' same when selected and shows no buttons.
    ''' </summary>
    Public Sub AddRigaInfo(ByRef Riga1 As String, ByVal Riga2 As String)
        Dim CurMapping As Mapping
        Dim CurRow As Row
        Dim Friendly(2) As String
        Dim Values(2) As String

        Friendly(0) = "Riga1"
        Friendly(1) = "Riga2"
        Friendly(2) = "KEY"
        CurMapping = New Mapping(Friendly)

        Values(0) = Riga1
        Values(1) = Riga2
        ' Info rows carry the fixed key NONE, so a handler can tell them apart from data rows.
        Values(2) = "NONE"
        CurRow = New Row(0, 0, Values, CurMapping)
        curLista.DataRows.Add(CurRow)
    End Sub
    ''' <summary>
    ''' Builds a venue row from the general list using positions 3 and 4, the venue templates that
    ''' Init adds for every kind.
    ''' </summary>
    Public Sub AddLocaleGen(ByRef CurObj As md_clsLocaliListItem)
        Dim CurMapping As Mapping
        Dim CurRow As Row
        Dim Friendly(3) As String
        Dim Values(3) As String

        Friendly(0) = "Icona"
        Friendly(1) = "NomeLocale"
        Friendly(2) = "Indirizzo"
        Friendly(3) = "Key"
        CurMapping = New Mapping(Friendly)

        Values(0) = CurObj.getIcona
        Values(1) = CurObj.Nome
        ' The address line is the place and the street joined by a dash.
        Values(2) = CurObj.Localita & "-" & CurObj.Indirizzo
        ' The key is "LL" plus the item's Index, so Index 5 gives "LL5". AddLocaleWeb uses "LW",
        ' so the first two characters of the key tell which source the row came from.
        Values(3) = "LL" & CurObj.Index
        CurRow = New Row(3, 4, Values, CurMapping)
        curLista.DataRows.Add(CurRow)
    End Sub
    ''' <summary>
    ''' Builds the same layout and values as AddLocaleGen. Only the key prefix differs.
    ''' </summary>
    Public Sub AddLocaleWeb(ByRef CurObj As md_clsLocaliListItem)
        Dim CurMapping As Mapping
        Dim CurRow As Row
        Dim Friendly(3) As String
        Dim Values(3) As String

        Friendly(0) = "Icona"
        Friendly(1) = "NomeLocale"
        Friendly(2) = "Indirizzo"
        Friendly(3) = "Key"

        CurMapping = New Mapping(Friendly)

        Values(0) = CurObj.getIcona
        Values(1) = CurObj.Nome
        Values(2) = CurObj.Localita & "-" & CurObj.Indirizzo
        Values(3) = "LW" & CurObj.Index
        CurRow = New Row(3, 4, Values, CurMapping)
        curLista.DataRows.Add(CurRow)
    End Sub
    ''' <summary>
    ''' Returns a hidden, zero-size text cell named KEY that is bound to the given column. It lets a
    ''' template hold a row's key without drawing it.
    ''' </summary>
    Public Function CellKey(ByVal Index As Integer) As TextCell
        Dim New_TextCell As New TextCell
        New_TextCell.CellSource.ColumnIndex = Index
        New_TextCell.DesignName = "KEY"
        New_TextCell.Location = New Point(0, 0)
        New_TextCell.Size = New Size(0, 0)
        New_TextCell.Visible = False
        Return New_TextCell
    End Function

    ''' <summary>
    ''' Creates a template by name. CellUtility is given the image list so its image cells can draw
    ''' from it. In the cell calls, the column argument matches the Values index set by the Add
    ''' methods, and True marks the selected variants. An unknown name returns an empty template.
    ''' </summary>
    Private Function GetTemplate(ByVal Tipo As String) As RowTemplate
        Dim CurCellUtility As New CellUtility
        Dim CurTemplate As New RowTemplate
        CurCellUtility.curImageList = curImageList
        Select Case Tipo
            Case "InfoItem"
                CurTemplate.CellTemplates.Add(CurCellUtility.CellEtichetta("Riga1", False, 0, 3, 4, 213, 14, TemaInfo))
                CurTemplate.CellTemplates.Add(CurCellUtility.CellEtichetta("Riga2", False, 1, 3, 20, 213, 14, TemaInfo))
                ' The info row uses a fixed WhiteSmoke background instead of a theme colour, so it
                ' looks the same under every theme.
                CurTemplate.BackColor = Color.WhiteSmoke
                ' Heights are base sizes times ZoomFactor, so at a factor of 1.5 this row is 57
                ' tall.
                CurTemplate.Height = 38 * ZoomFactor
            Case "GuastoItem"
                CurTemplate.CellTemplates.Add(CurCellUtility.CellImage(0))
                CurTemplate.CellTemplates.Add(CurCellUtility.CellTextBig("Locale", False, 1, 40, 2, 184, 18, TemaMain))
                CurTemplate.CellTemplates.Add(CurCellUtility.CellTextSmall("AWP", False, 2, 40, 18, 140, 18, TemaMain))
                CurTemplate.CellTemplates.Add(CurCellUtility.CellEtichetta("StatoAWP", False, 3, 170, 18, 40, 18, TemaMain))
                CurTemplate.CellTemplates.Add(CurCellUtility.CellEtichetta("LblUrgenza", False, 4, 40, 32, 70, 18, TemaMain))
                CurTemplate.CellTemplates.Add(CurCellUtility.CellTextSmall("Urgenza", False, 5, 110, 32, 80, 18, TemaMain))
                CurTemplate.BackColor = TemaMain.BackColor.Normal
                ' Normal kind rows are 54 tall. The selected ones grow to 80, so buttons placed at
                ' 53 with height 24 end at 77 and fit inside the row.
                CurTemplate.Height = 54 * ZoomFactor
            Case "GuastoItemSel"
                CurTemplate.CellTemplates.Add(CurCellUtility.CellImage(0))
                CurTemplate.CellTemplates.Add(CurCellUtility.CellImage(0))
                CurTemplate.CellTemplates.Add(CurCellUtility.CellTextBig("Locale", True, 1, 40, 2, 184, 18, TemaMain))
                CurTemplate.CellTemplates.Add(CurCellUtility.CellTextSmall("AWP", True, 2, 40, 18, 140, 18, TemaMain))
                CurTemplate.CellTemplates.Add(CurCellUtility.CellEtichetta("StatoAWP", True, 3, 170, 18, 40, 18, TemaMain))
                CurTemplate.CellTemplates.Add(CurCellUtility.CellEtichetta("LblUrgenza", True, 4, 40, 32, 70, 18, TemaMain))
                CurTemplate.CellTemplates.Add(CurCellUtility.CellTextSmall("Urgenza", True, 5, 110, 32, 80, 18, TemaMain))
                ' The codes E and D go with Modifica and Cancella. The same pair recurs in the
                ' activity and movement templates, while the selected collection template has only
                ' the E button.
                CurTemplate.CellTemplates.Add(CurCellUtility.CellBtn("Modifica", "E", 50, 53, 68, 24))
                CurTemplate.CellTemplates.Add(CurCellUtility.CellBtn("Cancella", "D", 140, 53, 72, 24))
                CurTemplate.BackColor = TemaMain.BackColor.Selected
                CurTemplate.Height = 80 * ZoomFactor
            Case "AttivitaItem"
                CurTemplate.CellTemplates.Add(CurCellUtility.CellImage(0))
                CurTemplate.CellTemplates.Add(CurCellUtility.CellTextBig("Locale", False, 1, 40, 2, 196, 18, TemaMain))
                CurTemplate.CellTemplates.Add(CurCellUtility.CellEtichetta("TipoLbl", False, 2, 40, 18, 40, 18, TemaMain))
                CurTemplate.CellTemplates.Add(CurCellUtility.CellTextSmall("Causale", False, 3, 74, 18, 80, 18, TemaMain))
                CurTemplate.CellTemplates.Add(CurCellUtility.CellEtichetta("DataLbl", False, 4, 144, 18, 38, 18, TemaMain))
                CurTemplate.CellTemplates.Add(CurCellUtility.CellTextSmall("Data", False, 5, 177, 18, 72, 18, TemaMain))
                CurTemplate.CellTemplates.Add(CurCellUtility.CellTextSmall("Note", False, 6, 40, 32, 196, 18, TemaMain))
                CurTemplate.BackColor = TemaMain.BackColor.Normal
                CurTemplate.Height = 54 * ZoomFactor
            Case "AttivitaItemSel"
                CurTemplate.CellTemplates.Add(CurCellUtility.CellImage(0))
                CurTemplate.CellTemplates.Add(CurCellUtility.CellTextBig("Locale", True, 1, 40, 2, 196, 18, TemaMain))
                CurTemplate.CellTemplates.Add(CurCellUtility.CellEtichetta("TipoLbl", True, 2, 40, 18, 40, 18, TemaMain))
                CurTemplate.CellTemplates.Add(CurCellUtility.CellTextSmall("Causale", True, 3, 74, 18, 80, 18, TemaMain))
                CurTemplate.CellTemplates.Add(CurCellUtility.CellEtichetta("DataLbl", True, 4, 144, 18, 38, 18, TemaMain))
                CurTemplate.CellTemplates.Add(CurCellUtility.CellTextSmall("Data", True, 5, 177, 18, 72, 18, TemaMain))
                CurTemplate.CellTemplates.Add(CurCellUtility.CellTextSmall("Note", True, 6, 40, 32, 196, 18, TemaMain))
                CurTemplate.CellTemplates.Add(CurCellUtility.CellBtn("Modifica", "E", 58, 53, 68, 24))
                CurTemplate.CellTemplates.Add(CurCellUtility.CellBtn("Cancella", "D", 142, 53, 72, 24))
                CurTemplate.BackColor = TemaMain.BackColor.Selected
                CurTemplate.Height = 80 * ZoomFactor
            Case "IncassoItem"
                CurTemplate.CellTemplates.Add(CurCellUtility.CellImage(0))
                CurTemplate.CellTemplates.Add(CurCellUtility.CellTextBig("Locale", False, 1, 40, 1, 184, 18, TemaMain))
                CurTemplate.CellTemplates.Add(CurCellUtility.CellEtichetta("Azione", False, 2, 40, 18, 90, 18, TemaMain))
                ' Column 3 receives the activity state text and column 5 the two-decimal collector
                ' total, both laid out right-aligned.
                CurTemplate.CellTemplates.Add(CurCellUtility.CellTextSmallRight("ParteLocI", False, 3, 84, 18, 138, 18, TemaMain))
                CurTemplate.CellTemplates.Add(CurCellUtility.CellEtichetta("Esattore", False, 4, 40, 33, 100, 18, TemaMain))
                CurTemplate.CellTemplates.Add(CurCellUtility.CellTextBigRight("ParteSocI", False, 5, 100, 33, 120, 18, TemaMain))
                CurTemplate.BackColor = TemaMain.BackColor.Normal
                CurTemplate.Height = 54 * ZoomFactor
            Case "IncassoItemSel"
                CurTemplate.CellTemplates.Add(CurCellUtility.CellImage(0))
                CurTemplate.CellTemplates.Add(CurCellUtility.CellTextBig("Locale", True, 1, 40, 1, 184, 18, TemaMain))
                CurTemplate.CellTemplates.Add(CurCellUtility.CellEtichetta("Azione", True, 2, 40, 18, 90, 18, TemaMain))
                CurTemplate.CellTemplates.Add(CurCellUtility.CellTextSmallRight("ParteLocI", True, 3, 84, 18, 138, 18, TemaMain))
                CurTemplate.CellTemplates.Add(CurCellUtility.CellEtichetta("Esattore", True, 4, 40, 33, 100, 18, TemaMain))
                CurTemplate.CellTemplates.Add(CurCellUtility.CellTextBigRight("EsattoreI", True, 5, 100, 33, 120, 18, TemaMain))
                CurTemplate.CellTemplates.Add(CurCellUtility.CellBtn("Modifica", "E", 140, 53, 72, 24))
                CurTemplate.BackColor = TemaMain.BackColor.Selected
                CurTemplate.Height = 80 * ZoomFactor
            Case "ToDoItem"
                CurTemplate.CellTemplates.Add(CurCellUtility.CellImage(0))
                CurTemplate.CellTemplates.Add(CurCellUtility.CellTextBig("Locale", False, 1, 40, 2, 196, 18, TemaMain))
                CurTemplate.CellTemplates.Add(CurCellUtility.CellEtichetta("DataLbl", False, 2, 40, 18, 38, 18, TemaMain))
                CurTemplate.CellTemplates.Add(CurCellUtility.CellTextSmall("Data", False, 3, 74, 18, 72, 18, TemaMain))
                CurTemplate.CellTemplates.Add(CurCellUtility.CellEtichetta("EsitoLbl", False, 4, 144, 18, 38, 18, TemaMain))
                CurTemplate.CellTemplates.Add(CurCellUtility.CellTextSmall("Esito", False, 5, 177, 18, 60, 18, TemaMain))
                CurTemplate.CellTemplates.Add(CurCellUtility.CellTextSmall("Descrizione", False, 6, 40, 32, 196, 18, TemaMain))
                CurTemplate.BackColor = TemaMain.BackColor.Normal
                CurTemplate.Height = 54 * ZoomFactor
            ' A to-do item has no detail form: the selected look adds its notes and a Cancella
            ' button at cell 8, the delete index InitForm sets.
            Case "ToDoItemSel"
                CurTemplate.CellTemplates.Add(CurCellUtility.CellImage(0))
                CurTemplate.CellTemplates.Add(CurCellUtility.CellTextBig("Locale", True, 1, 40, 2, 196, 18, TemaMain))
                CurTemplate.CellTemplates.Add(CurCellUtility.CellEtichetta("DataLbl", True, 2, 40, 18, 38, 18, TemaMain))
                CurTemplate.CellTemplates.Add(CurCellUtility.CellTextSmall("Data", True, 3, 74, 18, 72, 18, TemaMain))
                CurTemplate.CellTemplates.Add(CurCellUtility.CellEtichetta("EsitoLbl", True, 4, 144, 18, 38, 18, TemaMain))
                CurTemplate.CellTemplates.Add(CurCellUtility.CellTextSmall("Esito", True, 5, 177, 18, 60, 18, TemaMain))
                CurTemplate.CellTemplates.Add(CurCellUtility.CellTextSmall("Descrizione", True, 6, 40, 32, 196, 18, TemaMain))
                CurTemplate.CellTemplates.Add(CurCellUtility.CellTextSmall("Note", True, 7, 40, 48, 196, 18, TemaMain))
                CurTemplate.CellTemplates.Add(CurCellUtility.CellBtn("Cancella", "D", 142, 68, 72, 24))
                CurTemplate.BackColor = TemaMain.BackColor.Selected
                ' At 96, this is taller than the other selected rows so it can fit the notes line
                ' at 48 and the button at 68, which ends at 92.
                CurTemplate.Height = 96 * ZoomFactor
            Case "SpostamentoItem"
                CurTemplate.CellTemplates.Add(CurCellUtility.CellImage(0))
                CurTemplate.CellTemplates.Add(CurCellUtility.CellEtichetta("LblProvenienza", False, 1, 40, 2, 30, 18, TemaMain))
                CurTemplate.CellTemplates.Add(CurCellUtility.CellTextSmall("Provenienza", False, 2, 64, 2, 174, 18, TemaMain))
                CurTemplate.CellTemplates.Add(CurCellUtility.CellEtichetta("LblDestinazione", False, 3, 40, 16, 30, 18, TemaMain))
                CurTemplate.CellTemplates.Add(CurCellUtility.CellTextSmall("Destinazione", False, 4, 64, 16, 174, 18, TemaMain))
                CurTemplate.CellTemplates.Add(CurCellUtility.CellEtichetta("lblApparecchio", False, 5, 40, 32, 50, 18, TemaMain))
                ' Column 6 holds the device text from AddSpostamento, on the third line under
                ' source and destination.
                CurTemplate.CellTemplates.Add(CurCellUtility.CellTextSmall("Apparecchio", False, 6, 76, 32, 144, 18, TemaMain))
                CurTemplate.BackColor = TemaMain.BackColor.Normal
                CurTemplate.Height = 54 * ZoomFactor
            Case "SpostamentoItemSel"
                CurTemplate.CellTemplates.Add(CurCellUtility.CellImage(0))
                CurTemplate.CellTemplates.Add(CurCellUtility.CellEtichetta("LblProvenienza", True, 1, 40, 2, 30, 18, TemaMain))
                CurTemplate.CellTemplates.Add(CurCellUtility.CellTextSmall("Provenienza", True, 2, 64, 2, 174, 18, TemaMain))
                CurTemplate.CellTemplates.Add(CurCellUtility.CellEtichetta("LblDestinazione", True, 3, 40, 16, 30, 18, TemaMain))
                CurTemplate.CellTemplates.Add(CurCellUtility.CellTextSmall("Destinazione", True, 4, 64, 16, 174, 18, TemaMain))
                CurTemplate.CellTemplates.Add(CurCellUtility.CellEtichetta("lblApparecchio", True, 5, 40, 32, 50, 18, TemaMain))
                CurTemplate.CellTemplates.Add(CurCellUtility.CellTextSmall("Apparecchio", True, 6, 76, 32, 144, 18, TemaMain))
                CurTemplate.CellTemplates.Add(CurCellUtility.CellBtn("Modifica", "E", 58, 53, 66, 24))
                CurTemplate.CellTemplates.Add(CurCellUtility.CellBtn("Cancella", "D", 142, 53, 72, 24))
                CurTemplate.BackColor = TemaMain.BackColor.Selected
                CurTemplate.Height = 80 * ZoomFactor
            Case "LocaleItem"
                CurTemplate.CellTemplates.Add(CurCellUtility.CellImage(0))
                ' Venue rows use TemaSmall and the same 38 height in both states, so selecting one
                ' changes its background but not its size.
                CurTemplate.CellTemplates.Add(CurCellUtility.CellTextBig("Locale", False, 1, 42, 2, 178, 16, TemaSmall))
                CurTemplate.CellTemplates.Add(CurCellUtility.CellTextSmall("Indirizzo", False, 2, 42, 18, 178, 16, TemaSmall))
                CurTemplate.BackColor = TemaSmall.BackColor.Normal
                CurTemplate.Height = 38 * ZoomFactor
            Case "LocaleItemSel"
                CurTemplate.CellTemplates.Add(CurCellUtility.CellImage(0))
                CurTemplate.CellTemplates.Add(CurCellUtility.CellTextBig("locale", True, 1, 42, 2, 170, 16, TemaSmall))
                CurTemplate.CellTemplates.Add(CurCellUtility.CellTextSmall("Indirizzo", True, 2, 42, 18, 178, 16, TemaSmall))
                CurTemplate.BackColor = TemaSmall.BackColor.Selected
                CurTemplate.Height = 38 * ZoomFactor
        End Select

        Return CurTemplate
    End Function


End Class
