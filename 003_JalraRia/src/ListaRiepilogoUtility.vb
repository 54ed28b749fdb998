' Fills an AdvancedList with a summary. Init registers two row templates: IncassoItem, with an
' icon, a name and two labelled values, and RowItemDtl, with a text and an amount. The Add methods
' then append rows that pick their template by its position in that collection. Set curLista,
' curImageList and TemaMain before calling Init, because GetTemplate reads them while it builds
' cells. AddIncasso and AddSacco share one seven-column mapping, so both kinds of entry are drawn
' through IncassoItem.
Imports Renvaren.Controls.AdvancedList

Public Class ListaRiepilogoUtility


    Public curLista As AdvancedList
    Public curImageList As ImageList

    'Variabili per i colori del tema grafico
    Public TemaMain As VisualTheme.ColorSchema
    Public TemaTitolo As VisualTheme.ColorSchema

    Public Sub Init()

        ' Order matters: IncassoItem becomes template 0 and RowItemDtl template 1, and these are
        ' the numbers the Row constructors below pass.
        Me.curLista.Templates.Add(GetTemplate("IncassoItem"))
        Me.curLista.Templates.Add(GetTemplate("RowItemDtl"))

        Me.curLista.TouchScrolling = True
        Me.curLista.GridLines = True

        curLista.Anchor = AnchorStyles.None
    End Sub

    Public Sub AddImporto(ByVal Testo As String, ByVal Importo As Double, ByVal Key As String, Optional ByVal doNotFormat As Boolean = False)
        ' FormatNumber rounds to two decimals with the current culture's separators, e.g. 1234.5
        ' shows as 1,234.50 under en-US. doNotFormat keeps CStr's plain form, 1234.5.
        Dim curFields As String() = {Testo, If(doNotFormat, CStr(Importo), FormatNumber(Importo, 2))}
        Dim r As New Row(1, 1, curFields)
        Me.curLista.DataRows.Add(r)
    End Sub


    Public Sub AddIncasso(ByRef CurObj As md_clsLocale)

        Dim curMapping As New Mapping(New String() {"Icona", "NomeLocale", "LblAzioni", "Azioni", "LblTotesattore", "TotaleEsattore", "Key"})
        ' The first field fills the Icona column. It is "0" here and "2" in AddSacco, and that
        ' value is what tells the two kinds of entry apart.
        Dim curFields As String() = {"0", CurObj.Nome, "Azioni", CurObj.StatoAttivita, "Tot. Esattore", FormatNumber(CurObj.IncassoEsattore, 2), CurObj.Key}
        Dim r As New Row(0, 0, curFields, curMapping)
        Me.curLista.DataRows.Add(r)
    End Sub

    Public Sub AddSacco(ByRef CurObj As md_clsSacco)

        Dim curMapping As New Mapping(New String() {"Icona", "NomeLocale", "LblAzioni", "Azioni", "LblTotesattore", "TotaleEsattore", "Key"})
        ' The fifth field is built as "(quantity x unit amount)" followed by the type text, e.g. 3
        ' and 10 give "(3x10)" plus TipoValoreText. The unit amount is left unformatted, unlike
        ' the total.
        Dim curFields As String() = {"2", CurObj.NomeLocale, "App.", CurObj.Etichetta, ("(" & CurObj.Quantità & "x" & CurObj.ImportoUnitario & ")" & CurObj.TipoValoreText), FormatNumber(CurObj.Totale, 2), CurObj.Key}
        Dim r As New Row(0, 0, curFields, curMapping)
        Me.curLista.DataRows.Add(r)
    End Sub

    Private Function GetTemplate(ByVal Tipo As String) As RowTemplate
        Dim t As RowTemplate
        Dim c As CellUtility
        t = New RowTemplate
        c = New CellUtility
        c.curImageList = Me.curImageList
        Select Case Tipo
            Case "IncassoItem"
                'Elenco dei locali
                t.CellTemplates.Add(c.CellImage(0))
                t.CellTemplates.Add(c.CellTextBig("Locale", False, 1, 40, 1, 184, 18, TemaMain))
                t.CellTemplates.Add(c.CellEtichetta("Azione", False, 2, 40, 18, 100, 18, TemaMain))
                t.CellTemplates.Add(c.CellTextSmallRight("ParteLocI", False, 3, 100, 18, 120, 18, TemaMain))
                t.CellTemplates.Add(c.CellEtichetta("Esattore", False, 4, 40, 33, 100, 18, TemaMain))
                t.CellTemplates.Add(c.CellTextBigRight("ParteSocI", False, 5, 100, 33, 120, 18, TemaMain))
                t.BackColor = TemaMain.BackColor.Normal
                ' The row height is multiplied by ZoomFactor, e.g. 54 at a factor of 1.5 gives 81.
                t.Height = 54 * ZoomFactor

            Case "RowItemDtl"
                t.CellTemplates.Add(c.CellTextBig("Testo", False, 0, 18, 4, 130, 22, TemaMain))
                t.CellTemplates.Add(c.CellTextBigRight("Importo", False, 1, 110, 4, 120, 22, TemaMain))
                t.BackColor = TemaMain.BackColor.Selected
                t.Height = 32 * ZoomFactor
        End Select
        Return t
    End Function
End Class
