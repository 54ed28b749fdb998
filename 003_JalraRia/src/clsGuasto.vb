''' <summary>
''' Holds one fault report on a machine, with its counters and a send flag, plus a second class that
''' carries one maintenance record and writes it out as a MANI XML element. A new fault starts open,
''' with the machine not working, medium urgency, both timestamps set to now, and marked for
''' sending.
''' </summary>
Public Class md_clsGuasto
    Public Key As String
    Public IdLocale As Long
    Public IdGuasto As Long
    Public IdTecnico As Long
    Public IdTipoIntervento As Long
    Public Progressivo As Long
    Public DataOraApertura As String
    Public DataOraChiusura As String
    Public DataOraLavorazione As String
    Public StatoGuasto As String
    Public StatoMacchina As String
    Public ApparecchioId As Long
    Public ApparecchioCategoria As String
    Public Descrizione As String
    Public SegnalatoDa As Long
    Public RiferimentoTK As String
    Public NoteIntervento As String
    Public LivelloUrgenza As String
    Public Contatori As md_colContatori
    Public ToSend As Byte

    Public Sub New()
        ' These defaults are values the display helpers below recognise: "Non funzionante" maps to
        ' (KO) and "Medio" maps to combo index 1.
        StatoGuasto = "Aperto"
        StatoMacchina = "Non funzionante"
        ' Both timestamps use the fixed-width yyyyMMddHHmm form from the local clock, so they sort
        ' and compare correctly as plain strings.
        DataOraApertura = Format(DateTime.Now, "yyyyMMddHHmm")
        DataOraLavorazione = Format(DateTime.Now, "yyyyMMddHHmm")
        LivelloUrgenza = "Medio"
        ToSend = 1
        Contatori = New md_colContatori
    End Sub

    Public Function getIcona() As String
        Dim retValue As String = GeneralIcons.Guasto
        ' The closed state is matched regardless of letter case.
        If LCase(StatoGuasto) = "chiuso" Then
            retValue = GeneralIcons.GuastoChiuso
        End If
        ' This check runs last, so a report with Progressivo 0 shows the new icon even when it is
        ' closed.
        If Progressivo = 0 Then retValue = GeneralIcons.GuastoNuovo
        Return retValue
    End Function

    Public ReadOnly Property GetUrgenzaComboIndex() As Integer
        Get
            ' Matching is case-sensitive, so "alto" or an unset level yields -1, the combo-box
            ' index for no selection.
            Select Case LivelloUrgenza
                Case "Alto"
                    Return 0
                Case "Medio"
                    Return 1
                Case "Basso"
                    Return 2
                Case Else
                    Return -1
            End Select
        End Get
    End Property

    Public ReadOnly Property StatoMacchinaText() As String
        Get
            ' Any state other than non-working, in any letter case and including an empty one,
            ' reads as (OK).
            If LCase(StatoMacchina) = "non funzionante" Then
                Return "(KO)"
            Else
                Return "(OK)"
            End If
        End Get
    End Property

End Class

Public Class md_clsIntervento
    Public IdGuasto As Long
    Public NomeMacchina As String
    Public IdApparecchio As Long
    Public Categoria As String
    Public DataApertura As String
    Public DataChiusura As String
    Public DataIntervento As String
    Public Codice As String
    Public Descrizione As String
    Public Intervento As String
    Public isFromWS As Boolean

    ''' <summary>
    ''' Fields are written in a fixed order inside MANI, using the tag names md_colInterventi reads
    ''' back, so a saved record can be loaded again.
    ''' </summary>
    Public Function GetXMLString() As String
        Dim sb As New Text.StringBuilder

        sb.Append("<MANI>")
        sb.Append(XMLTag("ID", IdGuasto, False))
        sb.Append(XMLTag("NOME", NomeMacchina, True))
        sb.Append(XMLTag("IDAPP", IdApparecchio, False))
        sb.Append(XMLTag("CAT", Categoria, True))
        sb.Append(XMLTag("DATAA", DataApertura, False))
        sb.Append(XMLTag("DATAC", DataChiusura, False))
        sb.Append(XMLTag("DATAI", DataIntervento, False))
        sb.Append(XMLTag("CODGUA", Codice, False))
        sb.Append(XMLTag("TEXT", Descrizione, True))
        sb.Append(XMLTag("TEXTI", Intervento, True))
        sb.Append("</MANI>")

        Return sb.ToString
    End Function

End Class
