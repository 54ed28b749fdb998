Public Class md_clsLocale
    Public IdDb As String
    Public Key As String
    Public Index As Int32
    Public Nome As String
    Public Denominazione As String
    Public VESE As String
    Public Indirizzo As String
    Public Localita As String
    Public CAP As String
    Public Provincia As String
    Public PI As String
    Public IBAN As String
    Public Zona As String
    Public IndirizzoFiscale As String
    Public LocalitaFiscale As String
    Public DataIncassoPrecedente As String
    Public Telefono As String
    Public SMSNumber As String
    Public Email As String
    Public BarCode As String
    Public IdProfilo As Int64
    Public Note As String
    Public Chiusura As String
    ''' <summary>
    ''' Percentage applied to hopper amounts: IncassoLocaleEffettivo subtracts RefillSocieta times
    ''' this over 100 per item, and DoHopperForzato exits at once when it is 0.
    ''' </summary>
    Public PercentualeHopper As Single
    Public PercentualeAltri As Single
    Public PercentualeC6 As Single
    Public PercentualeRete As Single
    ''' <summary>
    ''' Only tested against 0 in ModoDivisioneText: 0 reads as "Lordo", any other value as "Netto".
    ''' </summary>
    Public PercentualeSulNetto As Byte
    Public IdAgente As Int64
    Public IdSocieta As Int64
    ''' <summary>
    ''' Nonzero turns on the transfer computation in ExecutePrelievoIncasso and lets
    ''' MsgAntiriciclaggio return its text; with 0, ExecutePrelievoIncasso just sets the "I" sospeso
    ''' to 0.
    ''' </summary>
    Public bPrelevaTutto As Byte
    ''' <summary>
    ''' When nonzero, IncassoEsattore also adds the ParteLocale of every non-Comma6 item, on top of
    ''' its QuotaEsattore.
    ''' </summary>
    Public bIncassaTuttoComma7 As Byte
    Public DataIncasso As String
    Public BollettaIncasso As String
    Public ImportoAssegni As Double
    Public Latitudine As Single
    Public Longitudine As Single
    ''' <summary>
    ''' Filled by VerificaSocietaConcessionari from Apparecchi.SocietaID; a comma in it means
    ''' several societies and keeps IdSocieta from being set automatically.
    ''' </summary>
    Public SocietaIds As String
    Public ConcessionariIds As String
    ''' <summary>
    ''' Starts at 1 for every new instance.
    ''' </summary>
    Public ToSend As Byte = 1
    ''' <summary>
    ''' VerificaProgressivi sets this back to False whenever the progressive sum is positive;
    ''' nothing in this class sets it to True.
    ''' </summary>
    Public SkipOnSave As Boolean
    ''' <summary>
    ''' First term of IncassoEsattore, so a nonzero cash balance shifts the collector amount by the
    ''' same value.
    ''' </summary>
    Public SaldoCassa As Double
    ''' <summary>
    ''' Written only by VerificaProgressivi: 1 when the summed progressives are positive, otherwise
    ''' 0.
    ''' </summary>
    Public CheckProgressivo As Byte
    ''' <summary>
    ''' "AGE" for a venue run by an agency; its TotaleAgenzia goes to the head-office total.
    ''' </summary>
    Public TipoUtilizzo As String
    Public TotaleAgenzia As Double

    ''' <summary>
    ''' The child collections are created with each instance. Code below indexes Apparecchi from 1
    ''' to Count, so an empty collection makes every loop total 0.
    ''' </summary>
    Public Apparecchi As New md_colApparecchi
    Public Sospesi As New md_colSospesi
    Public Acconti As New md_colAcconti
    Public Sconti As New md_colSconti
    Public Ricambi As New md_colRicambi
    Public CodiciAutorizzazione As New md_colCodiciAutorizzazione
    Public LeggeStabilita As New md_colLeggeStabilita

    ''' <summary>
    ''' The checks run in order and each later hit overwrites the earlier value, so precedence runs
    ''' from the last check upward. Example: all items collected, IncassoLocale 0 and an "N" acconto
    ''' of 50 gives 7, even if refills were done (16 would be overwritten).
    ''' </summary>
    Public Function getIcona() As String
        Dim selectedRow As String
        selectedRow = 5
        If Me.Apparecchi.IncassatiCount() < Me.Apparecchi.Count Then selectedRow = 6
        If Me.IncassoLocale() = 0 And Me.Apparecchi.TotaleRefillEffettuati > 0 Then selectedRow = 16
        If Me.IncassoLocale() = 0 And Me.Acconti.Totale("N") > 0 Then selectedRow = 7

        Return selectedRow
    End Function

    Public ReadOnly Property GetBarCode() As String
        Get
            Dim bCode As String = ""
            ' Pads IdDb with leading zeros to eight characters after the "LOC" prefix. Example:
            ' IdDb "123" gives StrDup(5, "0") and so "LOC00000123".
            If bCode = "" Then bCode = "LOC" & StrDup(8 - Len(IdDb), "0") & IdDb
            Return bCode
        End Get
    End Property

    ''' <summary>
    ''' Takes the society and concessionario id lists from Apparecchi. IdSocieta is filled in only
    ''' when it is still 0 and the list holds a single id without a comma. Example: "12" sets 12,
    ''' "12,15" leaves 0, and an empty list gives Val("") = 0. The resulting IdSocieta then becomes
    ''' SocietaDefault for Sospesi, Acconti and Sconti.
    ''' </summary>
    Public Sub VerificaSocietaConcessionari()
        SocietaIds = Apparecchi.SocietaID
        If Me.IdSocieta = 0 Then
            If InStr(SocietaIds, ",") = 0 Then Me.IdSocieta = Val(SocietaIds)
        End If

        ' Run this before ExecutePrelievoLDS or UpdateCaptionPrelievoLDS, because both build their
        ' "L_C:" keys from Sospesi.SocietaDefault and add a "_S:" suffix only when it is above 0.
        Sospesi.SocietaDefault = Me.IdSocieta
        Acconti.SocietaDefault = Me.IdSocieta
        Sconti.SocietaDefault = Me.IdSocieta

        ConcessionariIds = Apparecchi.ConcessionariID
    End Sub

    ''' <summary>
    ''' Counts change flags into c. Changes on individual Apparecchi items or their Acconti trigger
    ''' a progressive refresh and VerificaProgressivi (and so may update CheckProgressivo and
    ''' SkipOnSave) before the collection-level flags are added. So a change only at collection
    ''' level returns True without that refresh.
    ''' </summary>
    Public Function SomeThingAsChanged() As Boolean
        Dim I As Int32
        Dim c As Byte

        For I = 1 To Me.Apparecchi.Count
            c += Me.Apparecchi(I).isChanged
            c += Me.Apparecchi(I).Acconti.IsChanged
        Next

        ' At this point c holds only per-item flags, which is why the refresh runs before the
        ' collection flags are added in.
        If c > 0 Then
            Me.Apparecchi.RefreshProgressivo()
            Me.VerificaProgressivi()
        End If

        c += Me.Apparecchi.IsChanged
        c += Me.Sconti.IsChanged
        c += Me.Acconti.IsChanged
        c += Me.Sospesi.IsChanged

        Return c > 0
    End Function

    ''' <summary>
    ''' Clears the per-item flags and the four collection flags read by SomeThingAsChanged; the
    ''' per-item Acconti.IsChanged flags are not touched here.
    ''' </summary>
    Public Sub ResetChanges()
        Dim I As Int32
        For I = 1 To Me.Apparecchi.Count
            Me.Apparecchi(I).isChanged = 0
        Next

        Me.Apparecchi.IsChanged = 0
        Me.Sconti.IsChanged = 0
        Me.Acconti.IsChanged = 0
        Me.Sospesi.IsChanged = 0
    End Sub

    ''' <summary>
    ''' Sums SommaProgressivo over Apparecchi, Sospesi, Acconti and Sconti. A positive sum sets
    ''' CheckProgressivo to 1 and clears SkipOnSave; zero or negative only sets CheckProgressivo to
    ''' 0 and leaves SkipOnSave as it was. The sum is returned for the caller.
    ''' </summary>
    Public Function VerificaProgressivi() As Single
        Dim progressivi As Single
        progressivi += Me.Apparecchi.SommaProgressivo
        progressivi += Me.Sospesi.SommaProgressivo
        progressivi += Me.Acconti.SommaProgressivo
        progressivi += Me.Sconti.SommaProgressivo

        If progressivi > 0 Then
            Me.CheckProgressivo = 1
            Me.SkipOnSave = False
        Else
            Me.CheckProgressivo = 0
        End If

        Return progressivi
    End Function

    ''' <summary>
    ''' A filter value of 0 means "no filter" for that field. Example: IdSocieta 5 with
    ''' IdConcessionario 0 accepts any item whose IdSocieta is 5, whatever its concessionario. Both
    ''' filters must pass when both are set.
    ''' </summary>
    Private Function CheckCoerenzaApparecchio(ByVal I As Int32, Optional ByVal IdSocieta As Int64 = 0, Optional ByVal IdConcessionario As Int64 = 0) As Boolean
        Dim bOk As Boolean = True
        If IdSocieta > 0 And Me.Apparecchi(I).IdSocieta <> IdSocieta Then bOk = False
        If IdConcessionario > 0 And Me.Apparecchi(I).IdConcessionario <> IdConcessionario Then bOk = False

        Return bOk
    End Function

#Region " Funzioni di lettura proprieta' "
    ''' <summary>
    ''' Builds a "/"-joined list of tags: ACC, SOS and RIE from nonzero Acconti/Sospesi totals, then
    ''' each distinct tag from every item's own StatoAttivita. Duplicates are skipped with a
    ''' substring test, so a tag already contained inside MyStato is not added again. Example:
    ''' "/ACC" plus an item "A/B" gives "/ACC/A/B", and Mid(..., 2) returns "ACC/A/B".
    ''' </summary>
    Public ReadOnly Property StatoAttivita() As String
        Get
            Dim I, L As Int32
            Dim MyStato As String = ""
            Dim aApp() As String
            If Me.Acconti.Totale("N") <> 0 Or Me.Acconti.Totale("U") <> 0 Then MyStato &= "/ACC"
            If Me.Sospesi.Totale("S") <> 0 Or Me.Sospesi.Totale("I") <> 0 Then MyStato &= "/SOS"
            If Me.Sospesi.Totale("R") <> 0 Then MyStato &= "/RIE"

            For I = 1 To Me.Apparecchi.Count
                ' Prefixing "/" makes the first split element empty; the aApp(L) <> "" test drops
                ' it and any other empty parts.
                aApp = Split("/" & Me.Apparecchi(I).StatoAttivita, "/")
                For L = 0 To aApp.Length - 1
                    If InStr(MyStato, aApp(L)) = 0 And aApp(L) <> "" Then
                        MyStato &= "/" & aApp(L)
                    End If
                Next
            Next

            Return Mid(MyStato, 2)
        End Get
    End Property

    Public ReadOnly Property ModoDivisioneText() As String
        Get
            Dim sRet As String = ""
            If Me.PercentualeSulNetto = 0 Then
                sRet = "Lordo"
            Else
                sRet = "Netto"
            End If

            Return sRet
        End Get
    End Property
#End Region
    ''' <summary>
    ''' Returns one CRLF-terminated line per warning that applies. The first check assigns rather
    ''' than appends, so the text starts empty when the sospeso balance is not positive. An empty
    ''' string means no warnings.
    ''' </summary>
    Public ReadOnly Property Warning() As String
        Get
            Dim sRet As String = ""
            If Sospesi.Saldo > 0 Then sRet = "Il locale deve recuperare un sospeso " & vbCrLf
            If Me.SaldoRefillRecuperare > 0 Then sRet &= "Ci sono dei Refill da recuperare " & vbCrLf
            If Me.Apparecchi.IncassatiSospesiFreeCount > 0 Then sRet &= "Ci sono incassi sospesi da registrare " & vbCrLf
            Return sRet
        End Get
    End Property
#Region " Totali "
    ''' <summary>
    ''' Sum of the AAMS amount of every Apparecchi item that passes the optional
    ''' society/concessionario filter; the Totale* properties below follow the same loop with a
    ''' different item field.
    ''' </summary>
    Public ReadOnly Property TotaleAAMS(Optional ByVal IdSocieta As Int64 = 0, Optional ByVal IdConcessionario As Int64 = 0) As Double
        Get
            Dim I As Int32
            Dim nTot As Double
            For I = 1 To Me.Apparecchi.Count
                If CheckCoerenzaApparecchio(I, IdSocieta, IdConcessionario) Then nTot += Me.Apparecchi(I).AAMS
            Next
            Return nTot
        End Get
    End Property

    Public ReadOnly Property TotalePREU(Optional ByVal IdSocieta As Int64 = 0, Optional ByVal IdConcessionario As Int64 = 0) As Double
        Get
            Dim I As Int32
            Dim nTot As Double
            For I = 1 To Me.Apparecchi.Count
                If CheckCoerenzaApparecchio(I, IdSocieta, IdConcessionario) Then nTot += Me.Apparecchi(I).Tasse
            Next
            Return nTot
        End Get
    End Property

    ''' <summary>
    ''' Tasse plus AAMS per item; TotaleTasse below adds Rete on top of this.
    ''' </summary>
    Public ReadOnly Property TotaleTassePure(Optional ByVal IdSocieta As Int64 = 0, Optional ByVal IdConcessionario As Int64 = 0) As Double
        Get
            Dim I As Int32
            Dim nTot As Double
            For I = 1 To Me.Apparecchi.Count
                If CheckCoerenzaApparecchio(I, IdSocieta, IdConcessionario) Then nTot = nTot + Me.Apparecchi(I).Tasse + Me.Apparecchi(I).AAMS
            Next
            Return nTot
        End Get
    End Property

    Public ReadOnly Property TotaleTasse(Optional ByVal IdSocieta As Int64 = 0, Optional ByVal IdConcessionario As Int64 = 0) As Double
        Get
            Dim I As Int32
            Dim nTot As Double
            For I = 1 To Me.Apparecchi.Count
                If CheckCoerenzaApparecchio(I, IdSocieta, IdConcessionario) Then nTot = nTot + Me.Apparecchi(I).Tasse + Me.Apparecchi(I).AAMS + Me.Apparecchi(I).Rete
            Next

            Return nTot
        End Get
    End Property

    Public ReadOnly Property TotaleEntrate(Optional ByVal IdSocieta As Int64 = 0, Optional ByVal IdConcessionario As Int64 = 0) As Double
        Get
            Dim I As Int32
            Dim nTot As Double
            For I = 1 To Me.Apparecchi.Count
                If CheckCoerenzaApparecchio(I, IdSocieta, IdConcessionario) Then nTot += Me.Apparecchi(I).TotEntrate
            Next

            Return nTot
        End Get
    End Property

    Public ReadOnly Property TotaleUscite(Optional ByVal IdSocieta As Int64 = 0, Optional ByVal IdConcessionario As Int64 = 0) As Double
        Get
            Dim I As Int32
            Dim nTot As Double
            For I = 1 To Me.Apparecchi.Count
                If CheckCoerenzaApparecchio(I, IdSocieta, IdConcessionario) Then nTot += Me.Apparecchi(I).TotUscite
            Next

            Return nTot
        End Get
    End Property

    Public ReadOnly Property TotaleUtile(Optional ByVal IdSocieta As Int64 = 0, Optional ByVal IdConcessionario As Int64 = 0) As Double
        Get
            Dim I As Int32
            Dim nTot As Double
            For I = 1 To Me.Apparecchi.Count
                If CheckCoerenzaApparecchio(I, IdSocieta, IdConcessionario) Then nTot += Me.Apparecchi(I).Utile
            Next

            Return nTot
        End Get
    End Property

    ''' <summary>
    ''' Entrate minus Uscite per item, so the result equals TotaleEntrate minus TotaleUscite for the
    ''' same filter.
    ''' </summary>
    Public ReadOnly Property TotaleLordo(Optional ByVal IdSocieta As Int64 = 0, Optional ByVal IdConcessionario As Int64 = 0) As Double
        Get
            Dim I As Int32
            Dim nTot As Double
            For I = 1 To Me.Apparecchi.Count
                If CheckCoerenzaApparecchio(I, IdSocieta, IdConcessionario) Then nTot += (Me.Apparecchi(I).TotEntrate - Me.Apparecchi(I).TotUscite)
            Next
            Return nTot
        End Get
    End Property

    Public ReadOnly Property TotaleRete(Optional ByVal IdSocieta As Int64 = 0, Optional ByVal IdConcessionario As Int64 = 0) As Double
        Get
            Dim I As Int32
            Dim nTot As Double
            For I = 1 To Me.Apparecchi.Count
                If CheckCoerenzaApparecchio(I, IdSocieta, IdConcessionario) Then nTot += Me.Apparecchi(I).Rete
            Next
            Return nTot
        End Get
    End Property

    Public ReadOnly Property TotaleBonus(Optional ByVal IdSocieta As Int64 = 0, Optional ByVal IdConcessionario As Int64 = 0) As Double
        Get
            Dim I As Int32
            Dim nTot As Double
            For I = 1 To Me.Apparecchi.Count
                If CheckCoerenzaApparecchio(I, IdSocieta, IdConcessionario) Then nTot += Me.Apparecchi(I).Bonus
            Next
            Return nTot
        End Get
    End Property

    ''' <summary>
    ''' Per-item "N" minus "U" acconti, plus the collection-level "N" minus "U". The collection part
    ''' is filtered by IdSocieta only; IdConcessionario is not passed to it.
    ''' </summary>
    Public ReadOnly Property SaldoAcconti(Optional ByVal IdSocieta As Int64 = 0, Optional ByVal IdConcessionario As Int64 = 0) As Double
        Get
            Dim I As Int32
            Dim nTot As Double
            For I = 1 To Me.Apparecchi.Count
                If CheckCoerenzaApparecchio(I, IdSocieta, IdConcessionario) Then nTot = nTot + Me.Apparecchi(I).Acconti("N").Importo - Me.Apparecchi(I).Acconti("U").Importo
            Next
            nTot = nTot + Me.Acconti.Totale("N", IdSocieta) - Me.Acconti.Totale("U", IdSocieta)
            Return nTot
        End Get
    End Property

    ''' <summary>
    ''' Per-item acconti only; TotaleAcconti below adds the collection-level total of the same type.
    ''' </summary>
    Public ReadOnly Property TotaleAccontiApparecchi(ByVal TipoAcconto As String, Optional ByVal IdSocieta As Int64 = 0, Optional ByVal IdConcessionario As Int64 = 0) As Double
        Get
            Dim I As Int32
            Dim nTot As Double
            For I = 1 To Me.Apparecchi.Count
                If CheckCoerenzaApparecchio(I, IdSocieta, IdConcessionario) Then nTot += Me.Apparecchi(I).Acconti(TipoAcconto).Importo
            Next

            Return nTot
        End Get
    End Property

    Public ReadOnly Property TotaleAcconti(ByVal TipoAcconto As String, Optional ByVal IdSocieta As Int64 = 0, Optional ByVal IdConcessionario As Int64 = 0) As Double
        Get
            Dim I As Int32
            Dim nTot As Double
            For I = 1 To Me.Apparecchi.Count
                If CheckCoerenzaApparecchio(I, IdSocieta, IdConcessionario) Then nTot += Me.Apparecchi(I).Acconti(TipoAcconto).Importo
            Next

            nTot += Me.Acconti.Totale(TipoAcconto, IdSocieta)

            Return nTot
        End Get
    End Property

    Public ReadOnly Property TotaleRefillSocieta(Optional ByVal IdSocieta As Int64 = 0, Optional ByVal IdConcessionario As Int64 = 0) As Double
        Get
            Dim I As Int32
            Dim nTot As Double
            For I = 1 To Me.Apparecchi.Count
                If CheckCoerenzaApparecchio(I, IdSocieta, IdConcessionario) Then nTot += Me.Apparecchi(I).RefillSocieta
            Next

            Return nTot
        End Get
    End Property

    Public ReadOnly Property TotaleRefillLocale(Optional ByVal IdSocieta As Int64 = 0, Optional ByVal IdConcessionario As Int64 = 0) As Double
        Get
            Dim I As Int32
            Dim nTot As Double
            For I = 1 To Me.Apparecchi.Count
                If CheckCoerenzaApparecchio(I, IdSocieta, IdConcessionario) Then nTot += Me.Apparecchi(I).RefillLocale
            Next

            Return nTot
        End Get
    End Property

    Public ReadOnly Property TotaleScarti(Optional ByVal IdSocieta As Int64 = 0, Optional ByVal IdConcessionario As Int64 = 0) As Double
        Get
            Dim I As Int32
            Dim nTot As Double
            For I = 1 To Me.Apparecchi.Count
                If CheckCoerenzaApparecchio(I, IdSocieta, IdConcessionario) Then nTot += Me.Apparecchi(I).Scarto
            Next
            Return nTot
        End Get
    End Property

    Public ReadOnly Property TotaleChangeRitirato(Optional ByVal IdSocieta As Int64 = 0, Optional ByVal IdConcessionario As Int64 = 0) As Double
        Get
            Dim I As Int32
            Dim nTot As Double
            For I = 1 To Me.Apparecchi.Count
                If CheckCoerenzaApparecchio(I, IdSocieta, IdConcessionario) Then nTot += Me.Apparecchi(I).Change.Totale("R")
            Next

            Return nTot
        End Get
    End Property

    Public ReadOnly Property TotaleChangeIntrodotto(Optional ByVal IdSocieta As Int64 = 0, Optional ByVal IdConcessionario As Int64 = 0) As Double
        Get
            Dim I As Int32
            Dim nTot As Double
            For I = 1 To Me.Apparecchi.Count
                If CheckCoerenzaApparecchio(I, IdSocieta, IdConcessionario) Then nTot += Me.Apparecchi(I).Change.Totale("I")
            Next

            Return nTot
        End Get
    End Property

    ''' <summary>
    ''' Only items with Categoria "CHA" count, so the hopper balances of other categories are left
    ''' out.
    ''' </summary>
    Public ReadOnly Property TotaleChangeSaldoAttuale(Optional ByVal IdSocieta As Int64 = 0, Optional ByVal IdConcessionario As Int64 = 0) As Double
        Get
            Dim I As Int32
            Dim nTot As Double
            For I = 1 To Me.Apparecchi.Count
                If CheckCoerenzaApparecchio(I, IdSocieta, IdConcessionario) And Me.Apparecchi(I).Categoria = "CHA" Then nTot += Me.Apparecchi(I).HopperSaldoAggiornato
            Next
            Return nTot
        End Get
    End Property

    Public ReadOnly Property TotaleChangeSaldoPrecedente(Optional ByVal IdSocieta As Int64 = 0, Optional ByVal IdConcessionario As Int64 = 0) As Double
        Get
            Dim I As Int32
            Dim nTot As Double
            For I = 1 To Me.Apparecchi.Count
                If CheckCoerenzaApparecchio(I, IdSocieta, IdConcessionario) And Me.Apparecchi(I).Categoria = "CHA" Then nTot += Me.Apparecchi(I).HopperSaldoCorrente
            Next
            Return nTot
        End Get
    End Property

    ''' <summary>
    ''' ParteLocale of the filtered items plus the Sconti total of all types, since the first
    ''' argument is left out. IncassoSocieta subtracts the same Sconti total, so a discount moves an
    ''' amount from one share to the other. getIcona, the LDS cap and the rientro methods all call
    ''' this.
    ''' </summary>
    Public ReadOnly Property IncassoLocale(Optional ByVal IdSocieta As Int64 = 0, Optional ByVal IdConcessionario As Int64 = 0) As Double
        Get
            Dim I As Int32
            Dim nTot As Double
            For I = 1 To Me.Apparecchi.Count
                If CheckCoerenzaApparecchio(I, IdSocieta, IdConcessionario) Then nTot += Me.Apparecchi(I).ParteLocale
            Next
            nTot += Me.Sconti.Totale(, IdSocieta, IdConcessionario)

            Return nTot
        End Get
    End Property

    ''' <summary>
    ''' Same as IncassoLocale but limited to Comma6 items and "C6" discounts; together with
    ''' IncassoLocaleNonC6 it splits the local share by Comma.
    ''' </summary>
    Public ReadOnly Property IncassoLocaleC6(Optional ByVal IdSocieta As Int64 = 0, Optional ByVal IdConcessionario As Int64 = 0) As Double
        Get
            Dim I As Int32
            Dim nTot As Double
            For I = 1 To Me.Apparecchi.Count
                If CheckCoerenzaApparecchio(I, IdSocieta, IdConcessionario) Then
                    If Me.Apparecchi(I).Comma = ndEnumCls.nolCommaEnum.nolComma6 Then nTot += Me.Apparecchi(I).ParteLocale
                End If
            Next

            nTot += Me.Sconti.Totale("C6", IdSocieta, IdConcessionario)

            Return nTot
        End Get
    End Property

    ''' <summary>
    ''' Takes no concessionario filter, and adds the "C7" and "BN" discounts; items that are not
    ''' Comma6 are counted here.
    ''' </summary>
    Public ReadOnly Property IncassoLocaleNonC6(Optional ByVal IdSocieta As Int64 = 0) As Double
        Get
            Dim I As Int32
            Dim nTot As Double
            For I = 1 To Me.Apparecchi.Count
                If CheckCoerenzaApparecchio(I, IdSocieta) Then
                    If Me.Apparecchi(I).Comma <> ndEnumCls.nolCommaEnum.nolComma6 Then nTot += Me.Apparecchi(I).ParteLocale
                End If
            Next

            nTot = nTot + Me.Sconti.Totale("C7", IdSocieta) + Me.Sconti.Totale("BN", IdSocieta)
            Return nTot
        End Get
    End Property

    ''' <summary>
    ''' Local share after recoveries. Each item gives ParteLocale minus its hopper share of
    ''' RefillSocieta rounded to cents, and the result then drops the "R", "I", "H" and "L" sospesi.
    ''' Example: ParteLocale 400, RefillSocieta 200, PercentualeHopper 30 gives 400 - 60.00 = 340
    ''' before discounts and sospesi.
    ''' </summary>
    Public ReadOnly Property IncassoLocaleEffettivo(Optional ByVal IdSocieta As Int64 = 0, Optional ByVal IdConcessionario As Int64 = 0) As Double
        Get
            Dim I As Int32
            Dim nTot As Double
            For I = 1 To Me.Apparecchi.Count
                If CheckCoerenzaApparecchio(I, IdSocieta, IdConcessionario) Then nTot = nTot + Me.Apparecchi(I).ParteLocale - Math.Round(Me.Apparecchi(I).RefillSocieta * Me.PercentualeHopper / 100, 2)
            Next

            ' The sospesi here are filtered by IdSocieta only, while the Sconti total also takes
            ' IdConcessionario.
            nTot = nTot + Me.Sconti.Totale(, IdSocieta, IdConcessionario) - Me.Sospesi.Totale("R", IdSocieta) - Me.Sospesi.Totale("I", IdSocieta) - Me.Sospesi.Totale("H", IdSocieta) - Me.Sospesi.Totale("L", IdSocieta)

            Return nTot
        End Get
    End Property

    ''' <summary>
    ''' Mirror of IncassoLocale: discounts are subtracted from the society share.
    ''' </summary>
    Public ReadOnly Property IncassoSocieta(Optional ByVal IdSocieta As Int64 = 0, Optional ByVal IdConcessionario As Int64 = 0) As Double
        Get
            Dim I As Int32
            Dim nTot As Double
            For I = 1 To Me.Apparecchi.Count
                If CheckCoerenzaApparecchio(I, IdSocieta, IdConcessionario) Then nTot += Me.Apparecchi(I).ParteSocieta
            Next
            nTot = nTot - Me.Sconti.Totale(, IdSocieta, IdConcessionario)

            Return nTot
        End Get
    End Property

    Public ReadOnly Property IncassoSocietaC6(Optional ByVal IdSocieta As Int64 = 0, Optional ByVal IdConcessionario As Int64 = 0) As Double
        Get
            Dim I As Int32
            Dim nTot As Double
            For I = 1 To Me.Apparecchi.Count
                If CheckCoerenzaApparecchio(I, IdSocieta, IdConcessionario) Then
                    If Me.Apparecchi(I).Comma = ndEnumCls.nolCommaEnum.nolComma6 Then nTot += Me.Apparecchi(I).ParteSocieta
                End If
            Next
            nTot = nTot - Me.Sconti.Totale("C6", IdSocieta, IdConcessionario)

            Return nTot
        End Get
    End Property

    Public ReadOnly Property IncassoSocietaNonC6(Optional ByVal IdSocieta As Int64 = 0) As Double
        Get
            Dim I As Int32
            Dim nTot As Double
            For I = 1 To Me.Apparecchi.Count
                If CheckCoerenzaApparecchio(I, IdSocieta) Then
                    If Me.Apparecchi(I).Comma <> ndEnumCls.nolCommaEnum.nolComma6 Then nTot += Me.Apparecchi(I).ParteSocieta
                End If
            Next
            nTot = nTot - Me.Sconti.Totale("C7", IdSocieta) - Me.Sconti.Totale("BN", IdSocieta)

            Return nTot
        End Get
    End Property

    ''' <summary>
    ''' Amount the collector takes in. It starts from SaldoCassa plus each item's QuotaEsattore
    ''' (plus the non-Comma6 ParteLocale when bIncassaTuttoComma7 is set), subtracts discounts, "S"
    ''' sospesi and "U" acconti, and adds "R", "I", "H", "L" sospesi and "N" acconti.
    ''' ExecuteUtilizzoAcconti relies on the "U" term being subtracted here.
    ''' </summary>
    Public ReadOnly Property IncassoEsattore(Optional ByVal IdSocieta As Int64 = 0, Optional ByVal IdConcessionario As Int64 = 0) As Double
        Get
            Dim I As Int32
            Dim nTot As Double
            For I = 1 To Me.Apparecchi.Count
                If CheckCoerenzaApparecchio(I, IdSocieta, IdConcessionario) Then
                    nTot += Me.Apparecchi(I).QuotaEsattore
                    If Me.bIncassaTuttoComma7 <> 0 And Me.Apparecchi(I).Comma <> ndEnumCls.nolCommaEnum.nolComma6 Then nTot += Me.Apparecchi(I).ParteLocale
                End If
            Next
            nTot = Me.SaldoCassa + nTot - Me.Sconti.Totale(, IdSocieta, IdConcessionario) + Me.Sospesi.Totale("R", IdSocieta) - Me.Sospesi.Totale("S", IdSocieta) + Me.Sospesi.Totale("I", IdSocieta) + Me.Sospesi.Totale("H", IdSocieta) + Me.Acconti.Totale("N", IdSocieta) - Me.Acconti.Totale("U", IdSocieta) + Me.Sospesi.Totale("L", IdSocieta)

            Return nTot
        End Get
    End Property

    ''' <summary>
    ''' Adds every item's HopperSaldoRefillSoc, plus RefillSocieta only where it is negative, with
    ''' no society filter. Warning reports when the result is positive.
    ''' </summary>
    Public ReadOnly Property SaldoRefillRecuperare() As Double
        Get
            Dim I As Int32
            Dim nTot As Double
            For I = 1 To Me.Apparecchi.Count
                nTot += Me.Apparecchi(I).HopperSaldoRefillSoc
                If Me.Apparecchi(I).RefillSocieta < 0 Then
                    nTot += Me.Apparecchi(I).RefillSocieta
                End If
            Next
            Return nTot
        End Get
    End Property

    ''' <summary>
    ''' Earliest DataUltimoIncasso among Comma6 items. Only when there are none does it fall back to
    ''' the earliest among items whose TipoIncasso is not nolNonGestito. Dates are compared as
    ''' strings. "99999999" is returned when nothing qualifies, and GiorniDaUltimoIncasso checks for
    ''' that value.
    ''' </summary>
    Public ReadOnly Property DataUltimoIncasso() As String
        Get
            'Determinta data incasso 06 non saltando mai il Comma 6
            Dim I As Int32
            Dim OK As Boolean
            Dim GgGiorno As String = "99999999"
            For I = 1 To Me.Apparecchi.Count
                If Me.Apparecchi(I).Comma = ndEnumCls.nolCommaEnum.nolComma6 Then
                    If Me.Apparecchi(I).DataUltimoIncasso < GgGiorno Then
                        GgGiorno = Me.Apparecchi(I).DataUltimoIncasso
                        OK = True
                    End If
                End If
            Next

            'Se non c'e il Comma 6 allora determino la data minore 
            If Not OK Then
                For I = 1 To Me.Apparecchi.Count
                    If Me.Apparecchi(I).TipoIncasso <> nolTipoIncassoEnum.nolNonGestito Then
                        If Me.Apparecchi(I).DataUltimoIncasso < GgGiorno Then
                            GgGiorno = Me.Apparecchi(I).DataUltimoIncasso
                            OK = True
                        End If
                    End If
                Next
            End If

            Return GgGiorno
        End Get
    End Property

    ''' <summary>
    ''' Latest DataUltimoIncasso, with the same Comma6-first rule, skipping items whose last
    ''' collection date equals their installation date. With nothing found it returns "000000000",
    ''' which is not one of the values GiorniDaUltimoIncassoReale tests for. That value goes to the
    ''' date conversion there, and an exception gives 0 days.
    ''' </summary>
    Public ReadOnly Property DataUltimoIncassoReale() As String
        Get
            Dim I As Int32
            Dim OK As Boolean
            Dim GgGiorno As String = "000000000"

            For I = 1 To Me.Apparecchi.Count
                If Me.Apparecchi(I).Comma = ndEnumCls.nolCommaEnum.nolComma6 And Me.Apparecchi(I).DataUltimoIncasso <> Me.Apparecchi(I).DataInstallazione Then
                    If Me.Apparecchi(I).DataUltimoIncasso > GgGiorno Then
                        GgGiorno = Me.Apparecchi(I).DataUltimoIncasso
                        OK = True
                    End If
                End If
            Next

            'Se non c'e il Comma 6 allora determino la data maggiore 
            If Not OK Then
                For I = 1 To Me.Apparecchi.Count
                    If Me.Apparecchi(I).TipoIncasso <> nolTipoIncassoEnum.nolNonGestito Then
                        If Me.Apparecchi(I).DataUltimoIncasso > GgGiorno And Me.Apparecchi(I).DataUltimoIncasso <> Me.Apparecchi(I).DataInstallazione Then
                            GgGiorno = Me.Apparecchi(I).DataUltimoIncasso
                            OK = True
                        End If
                    End If
                Next
            End If

            Return GgGiorno
        End Get
    End Property
#End Region
    Public ReadOnly Property MsgAntiriciclaggio() As String
        Get
            Dim msg As String = ""

            ' The text is returned only when bPrelevaTutto is nonzero and the "I" sospeso total is
            ' positive, which is the case ExecutePrelievoIncasso produces.
            If Me.bPrelevaTutto And Me.Sospesi.Totale("I") > 0 Then msg = "In ottemperanza alle leggi antiriclaggio, l'importo di spettanza del locale verra' versato successivamente attraverso una transazione tracciabile."

            Return msg
        End Get
    End Property

    ''' <summary>
    ''' Days from the earliest collection date to today via DateDiff, so a past date gives a
    ''' positive count. The sentinel "99999999", "-" and any value that MAIN_FormatData/CDate cannot
    ''' convert all give 0.
    ''' </summary>
    Public ReadOnly Property GiorniDaUltimoIncasso() As Int32
        Get
            Dim gg As Int32
            Dim ggIncasso As String = Me.DataUltimoIncasso
            Try
                If ggIncasso <> "99999999" And ggIncasso <> "-" Then gg = DateDiff("d", CDate(MAIN_FormatData(ggIncasso)), Date.Today)
            Catch ex As Exception
                gg = 0
            End Try

            Return gg
        End Get
    End Property

    ''' <summary>
    ''' Same computation as GiorniDaUltimoIncasso but on DataUltimoIncassoReale. ExecutePrelievoLDS
    ''' uses this count for its day-based calculations, so a failed conversion makes those LDS
    ''' amounts 0.
    ''' </summary>
    Public ReadOnly Property GiorniDaUltimoIncassoReale() As Int32
        Get
            Dim gg As Int32
            Dim ggIncasso As String = Me.DataUltimoIncassoReale
            Try
                If ggIncasso <> "99999999" And ggIncasso <> "-" Then gg = DateDiff("d", CDate(MAIN_FormatData(ggIncasso)), Date.Today)
            Catch ex As Exception
                gg = 0
            End Try

            Return gg
        End Get
    End Property

#Region " Assegnazione Sospesi "
    Public Sub AssegnaPartite()
    End Sub

    ''' <summary>
    ''' Sets the "U" acconto from the "P" total, capped at what the collector can cover unless the
    ''' CHKACC setting is 0. With no "P" amount it returns before touching an existing "U" entry.
    ''' Example: P 500, IncassoEsattore 300 with U 0 gives impSosp 300, so U becomes 300; with
    ''' CHKACC 0, U becomes 500.
    ''' </summary>
    Public Sub ExecuteUtilizzoAcconti()
        If Me.Acconti.Totale("P") = 0 Then Exit Sub

        ' IncassoEsattore already subtracts the current "U" total, so adding it back measures the
        ' capacity before any usage; this keeps a repeated call from shrinking U each time.
        Dim impSosp As Double = Math.Round(Me.IncassoEsattore + Me.Acconti.Totale("U"), 2)
        If Me.Acconti.Totale("P") <= impSosp Or MAIN_GetSetting("CHKACC") = 0 Then
            Me.Acconti.AddIfNotExist("U").Importo = Me.Acconti.Totale("P")
        Else
            Me.Acconti.AddIfNotExist("U").Importo = impSosp
        End If
        MyLocalSettings.Logger.WriteLog("UTLIZZO ACCONTO [UAAG]:" & impSosp)

        Me.Acconti.IsChanged = 1
    End Sub

    ''' <summary>
    ''' For each item with a suspended collection, SetOn and Refresh run before the item's "P"
    ''' acconto is copied into its "U" entry, so the copy sees the refreshed item. The "I" transfer
    ''' sospeso is then recomputed, since IncassoLocale has changed.
    ''' </summary>
    Public Sub ExecuteIncassoSospeso()
        Dim I As Int32
        For I = 1 To Me.Apparecchi.Count
            If Me.Apparecchi(I).IdIncassoSospeso > 0 Then
                Me.Apparecchi(I).SetOn()
                Me.Apparecchi(I).Refresh()
                Me.Apparecchi(I).Acconti.AddIfNotExist("U").Importo = Me.Apparecchi(I).Acconti("P").Importo
            End If
        Next

        Me.ExecutePrelievoIncasso()
    End Sub

    ''' <summary>
    ''' Resets items with a suspended collection, then recomputes the LDS sospesi before the
    ''' transfer. ExecutePrelievoIncasso subtracts the "L" total, so reversing these two calls would
    ''' use stale LDS amounts.
    ''' </summary>
    Public Sub ResetIncassoSospeso()
        Dim I As Int32
        For I = 1 To Me.Apparecchi.Count
            If Me.Apparecchi(I).IdIncassoSospeso > 0 Then Me.Apparecchi(I).Reset("Manuale")
        Next

        Me.ExecutePrelievoLDS()
        Me.ExecutePrelievoIncasso()
    End Sub

    Public Sub UpdateCaptionPrelievoLDS()
        Dim I As Int32
        Dim Key As String

        For I = 1 To Me.LeggeStabilita.Count
            ' This key must match the one ExecutePrelievoLDS builds, or the caption of an existing
            ' LDS sospeso is not found and is left unchanged.
            Key = "L_C:" & Me.LeggeStabilita(I).ID & If(Me.Sospesi.SocietaDefault > 0, "_S:" & Me.Sospesi.SocietaDefault, "")
            If Me.Sospesi.KeyExist(Key) Then
                Me.Sospesi.Item(Key).Caption = Me.LeggeStabilita(I).ConcessionarioCode
            End If
        Next
    End Sub

#Region " Calcolo Legge Stabilita Entrate "
    ''' <summary>
    ''' Counts or sums over Comma6 items only, by mode. ALL/ALLDAY count items; CONC/CONCDAY count
    ''' those whose concessionario Macro equals Parametro. The *INC modes count only items with
    ''' IncassoConScarto or Bonus not 0, and the *INCDAY, *IN and *PARTE modes add that item's days
    ''' since last collection, TotEntrate or ParteLocale instead of 1. The DAY variants of plain
    ''' counts are multiplied by days in the caller. An unknown mode returns 0.
    ''' </summary>
    Public Function LDSCount(ByVal Modo As String, Optional ByVal Parametro As String = "") As Double
        Dim I As Int32
        LDSCount = 0

        For I = 1 To Me.Apparecchi.Count
            If Me.Apparecchi(I).Comma = ndEnumCls.nolCommaEnum.nolComma6 Then
                Select Case Modo
                    Case "ALL"
                        LDSCount += 1
                    Case "CONC"
                        ' Looks up the concessionario as "C" plus IdConcessionario in
                        ' MyParameters.Concessionari.
                        If MyParameters.Concessionari("C" & Me.Apparecchi(I).IdConcessionario).Macro = Parametro Then LDSCount += 1
                    Case "ALLDAY"
                        LDSCount += 1
                    Case "CONCDAY"
                        If MyParameters.Concessionari("C" & Me.Apparecchi(I).IdConcessionario).Macro = Parametro Then LDSCount += 1
                    Case "ALLINC"
                        If Me.Apparecchi(I).IncassoConScarto <> 0 Or Me.Apparecchi(I).Bonus <> 0 Then LDSCount += 1
                    Case "CONCINC"
                        If (Me.Apparecchi(I).IncassoConScarto <> 0 Or Me.Apparecchi(I).Bonus <> 0) And MyParameters.Concessionari("C" & Me.Apparecchi(I).IdConcessionario).Macro = Parametro Then LDSCount += 1
                    Case "ALLINCDAY"
                        If Me.Apparecchi(I).IncassoConScarto <> 0 Or Me.Apparecchi(I).Bonus <> 0 Then LDSCount += Me.Apparecchi(I).GiorniDaUltimoIncasso
                    Case "CONCINCDAY"
                        If (Me.Apparecchi(I).IncassoConScarto <> 0 Or Me.Apparecchi(I).Bonus <> 0) And MyParameters.Concessionari("C" & Me.Apparecchi(I).IdConcessionario).Macro = Parametro Then LDSCount += Me.Apparecchi(I).GiorniDaUltimoIncasso
                    Case "ALLIN"
                        If Me.Apparecchi(I).IncassoConScarto <> 0 Or Me.Apparecchi(I).Bonus <> 0 Then LDSCount += Me.Apparecchi(I).TotEntrate
                    Case "CONCIN"
                        If (Me.Apparecchi(I).IncassoConScarto <> 0 Or Me.Apparecchi(I).Bonus <> 0) And MyParameters.Concessionari("C" & Me.Apparecchi(I).IdConcessionario).Macro = Parametro Then LDSCount += Me.Apparecchi(I).TotEntrate
                    Case "ALLPARTE"
                        If Me.Apparecchi(I).IncassoConScarto <> 0 Or Me.Apparecchi(I).Bonus <> 0 Then LDSCount += Me.Apparecchi(I).ParteLocale
                    Case "CONCPARTE"
                        If (Me.Apparecchi(I).IncassoConScarto <> 0 Or Me.Apparecchi(I).Bonus <> 0) And MyParameters.Concessionari("C" & Me.Apparecchi(I).IdConcessionario).Macro = Parametro Then LDSCount += Me.Apparecchi(I).ParteLocale
                End Select
            End If
        Next
    End Function

    ''' <summary>
    ''' For each LeggeStabilita rule, computes an amount and keeps one "L" sospeso per rule (and per
    ''' default society) in step with it. Case 1: ValoreCalcolo times the real days since last
    ''' collection. Case 2: item count times days times ValoreCalcolo. Case 3: summed per-item days
    ''' times ValoreCalcolo. Cases 4 and 5: percentage of entrate or ParteLocale, rounded to cents.
    ''' TipoRecupero 0 counts all Comma6 items; any other value counts only those of the rule's
    ''' concessionario. Any other TipoCalcolo leaves the amount 0.
    ''' </summary>
    Public Sub ExecutePrelievoLDS()
        Dim I As Int32
        Dim c As Int32
        Dim ImportoC As Double
        Dim idSos As String
        Dim Importo As Double
        Dim importoAcc As Double
        Dim S As md_clsSospeso

        For I = 1 To Me.LeggeStabilita.Count
            Importo = 0
            Select Case Me.LeggeStabilita(I).TipoCalcolo
                Case 1
                    Importo = Me.LeggeStabilita(I).ValoreCalcolo * Me.GiorniDaUltimoIncassoReale
                Case 2
                    If Me.LeggeStabilita(I).TipoRecupero = 0 Then
                        ' LDSCount returns Double but c is Int32, so the product is rounded on
                        ' assignment. Example: 3 items and 10 days give c = 30; with ValoreCalcolo
                        ' 1.5 the amount is 45.
                        c = Me.LDSCount("ALLDAY") * Me.GiorniDaUltimoIncassoReale
                    Else
                        c = Me.LDSCount("CONCDAY", Me.LeggeStabilita(I).ConcessionarioCode) * Me.GiorniDaUltimoIncassoReale
                    End If
                    Importo = c * Me.LeggeStabilita(I).ValoreCalcolo
                Case 3
                    If Me.LeggeStabilita(I).TipoRecupero = 0 Then
                        c = Me.LDSCount("ALLINCDAY")
                    Else
                        c = Me.LDSCount("CONCINCDAY", Me.LeggeStabilita(I).ConcessionarioCode)
                    End If
                    Importo = c * Me.LeggeStabilita(I).ValoreCalcolo
                Case 4
                    If Me.LeggeStabilita(I).TipoRecupero = 0 Then
                        ImportoC = Me.LDSCount("ALLIN")
                    Else
                        ImportoC = Me.LDSCount("CONCIN", Me.LeggeStabilita(I).ConcessionarioCode)
                    End If
                    ' Example: 1000 of entrate at ValoreCalcolo 2 gives Round(1000 * 0.02, 2) =
                    ' 20.00.
                    Importo = Math.Round(ImportoC * (Me.LeggeStabilita(I).ValoreCalcolo / 100), 2)
                Case 5
                    If Me.LeggeStabilita(I).TipoRecupero = 0 Then
                        ImportoC = Me.LDSCount("ALLPARTE")
                    Else
                        ImportoC = Me.LDSCount("CONCPARTE", Me.LeggeStabilita(I).ConcessionarioCode)
                    End If
                    Importo = Math.Round(ImportoC * (Me.LeggeStabilita(I).ValoreCalcolo / 100), 2)
            End Select
            MyLocalSettings.Logger.WriteLog("LDS Par:[TR:" & Me.LeggeStabilita(I).TipoRecupero & "] [TC:" & Me.LeggeStabilita(I).TipoCalcolo & "] [val:" & Me.LeggeStabilita(I).ValoreCalcolo & "] [ID:" & Me.LeggeStabilita(I).ID & "]")
            MyLocalSettings.Logger.WriteLog("LDS Data:[Importo:" & ImportoC & "] [Apparecchi:" & c & "]")
            MyLocalSettings.Logger.WriteLog("LDS Result:[Somma:" & Importo & "] [Totale:" & importoAcc & "]")

            ' Caps each rule's amount at IncassoLocale unless the STANEG setting is nonzero, in
            ' which case the larger amount is only logged and kept.
            If Importo > Me.IncassoLocale() Then
                If MAIN_GetSetting("STANEG") = 0 Then
                    Importo = Me.IncassoLocale()
                Else
                    MyLocalSettings.Logger.WriteLog("LDS OLTRE INCASSO [STANEG]:" & Importo)
                End If
            End If
            ' For rules with LimitaAccumulo, importoAcc carries the running total across rules so
            ' that together they do not pass LeggeStabilita.Residuo. Example: Residuo 50, first
            ' such rule 30, second 40 gives 30, then 50 - 30 = 20.
            If Me.LeggeStabilita(I).LimitaAccumulo > 0 Then
                If Me.LeggeStabilita.Residuo - importoAcc < Importo Then Importo = Me.LeggeStabilita.Residuo - importoAcc
                importoAcc += Importo
            End If


            If Me.Sospesi.SocietaDefault > 0 Then
                idSos = "L_C:" & Me.LeggeStabilita(I).ID & "_S:" & Me.Sospesi.SocietaDefault
            Else
                idSos = "L_C:" & Me.LeggeStabilita(I).ID
            End If

            ' A positive amount creates the sospeso with a new progressive or reuses the existing
            ' one. The IsChanged flag and progressive refresh are set only when the amount
            ' actually differs. Zero or negative amounts remove any existing entry for the rule.
            If Importo > 0 Then
                If Not Me.Sospesi.KeyExist(idSos) Then
                    S = Me.Sospesi.Add("L", Me.LeggeStabilita(I).ID, Importo, Me.Sospesi.SocietaDefault)
                    S.Progressivo = MyLocalSettings.getNextProgessivo
                    S.IdSocieta = Me.Sospesi.SocietaDefault
                    S.Categoria = Me.LeggeStabilita(I).ID
                    MyLocalSettings.Logger.Trace("Contabilita Locale", "Inserito recupero LDS" & Me.Nome, "D", , S.Importo)
                Else
                    S = Me.Sospesi(idSos)
                End If
                S.Caption = Me.LeggeStabilita(I).ConcessionarioCode
                If Importo <> S.Importo Then
                    MyLocalSettings.Logger.Trace("Contabilita Locale", "Aggiornato recupero LDS" & Me.Nome, "D", , S.Importo)
                    S.Importo = Importo
                    Me.Sospesi.IsChanged = 1
                    Me.Sospesi.RefreshProgressivo()
                End If
                MyLocalSettings.Logger.WriteLog("LDS Rientro:" & S.Importo)
            Else
                If Me.Sospesi.KeyExist(idSos) Then
                    Me.Sospesi.Remove(idSos)
                    Me.Sospesi.IsChanged = 1
                    Me.Sospesi.RefreshProgressivo()
                End If
            End If
        Next
    End Sub
#End Region
    ''' <summary>
    ''' When bPrelevaTutto is set, computes the "I" sospeso. The base is IncassoLocale if the
    ''' profile's BO_Apparecchi is "TUTTI"; any other value, and the no-profile default "Comma6",
    ''' uses IncassoLocaleC6. With BO_Limite "1000" a base under 1000 becomes 0. The "R" total is
    ''' subtracted when ANTRIE is positive, and the "L" total is always subtracted. Example: C6
    ''' 1500, limit "1000", L 200 gives 1300.
    ''' </summary>
    Public Sub ExecutePrelievoIncasso()
        Dim ImportoDaBonificare As Double
        Dim Appa As String
        Dim LimPrel As String

        If Me.bPrelevaTutto Then

            If Me.IdProfilo > 0 Then
                LimPrel = MyParameters.Profili("P" & Me.IdProfilo).BO_Limite
                Appa = MyParameters.Profili("P" & Me.IdProfilo).BO_Apparecchi

            Else
                LimPrel = ""
                Appa = "Comma6"
            End If

            If Appa = "TUTTI" Then
                ImportoDaBonificare = Me.IncassoLocale
            Else
                ImportoDaBonificare = Me.IncassoLocaleC6
            End If
            If LimPrel = "1000" Then
                If ImportoDaBonificare < 1000 Then ImportoDaBonificare = 0
            End If

            If MAIN_GetSetting("ANTRIE") > 0 Then ImportoDaBonificare -= Me.Sospesi.Totale("R")
            MyLocalSettings.Logger.WriteLog("Calcolo Bonifico: Importo da bonificare:" & ImportoDaBonificare)

            ImportoDaBonificare = ImportoDaBonificare - Me.Sospesi.Totale("L")
            MyLocalSettings.Logger.WriteLog("Calcolo Bonifico: Importo LDS:" & Me.Sospesi.Totale("L"))
            MyLocalSettings.Logger.WriteLog("Calcolo Bonifico: Importo da bonificare (LDS):" & ImportoDaBonificare)


            ' A negative result is clamped to 0 unless BONNEG is nonzero, in which case the
            ' negative amount is kept and logged.
            If ImportoDaBonificare < 0 Then
                If MAIN_GetSetting("BONNEG") = 0 Then
                    ImportoDaBonificare = 0
                Else
                    MyLocalSettings.Logger.WriteLog("BONIFICO NEGATIVO [BONNEG]:" & ImportoDaBonificare)
                End If
            End If

            Me.Sospesi.AddIfNotExist("I").Importo = ImportoDaBonificare
            ' If the "I" total still exceeds the target after setting one entry, there are further
            ' "I" entries; all are cleared and a single one is re-added so the total equals
            ' ImportoDaBonificare.
            If Me.Sospesi.Totale("I") > ImportoDaBonificare Then
                Me.Sospesi.ClearTipo("I")
                Me.Sospesi.AddIfNotExist("I").Importo = ImportoDaBonificare
            End If
            Me.Sospesi.RefreshProgressivo()
            Me.Sospesi.IsChanged = 1
        Else
            ' This branch zeroes the amount without marking Sospesi as changed or refreshing
            ' progressives.
            Me.Sospesi.AddIfNotExist("I").Importo = 0
        End If
    End Sub

    ''' <summary>
    ''' With SOSRSS enabled and a positive "P" sospeso, sets the "R" sospeso to IncassoLocale minus
    ''' the "L" total, capped at the "P" total. Example: IncassoLocale 800, L 100, P 500 gives 700,
    ''' capped to 500. Without "P", no entry is written, and the log shows 0.
    ''' </summary>
    Public Sub ExecuteRientro()
        If MAIN_GetSetting("SOSRSS") = 0 Then Exit Sub
        Dim ImportoDaRientro As Double

        If Me.Sospesi.Totale("P") > 0 Then
            ImportoDaRientro = Me.IncassoLocale() - Me.Sospesi.Totale("L")
            If ImportoDaRientro > Me.Sospesi.Totale("P") Then ImportoDaRientro = Me.Sospesi.Totale("P")
            Me.Sospesi.AddIfNotExist("R").Importo = ImportoDaRientro
        End If
        MyLocalSettings.Logger.WriteLog("RIENTRO AUTOMATICO [SOSRSS]:" & ImportoDaRientro)
    End Sub

    ''' <summary>
    ''' Needs the RIEFOR setting and a profile, and acts only while the "S" total exceeds the "R"
    ''' total. RS_Modo "IMP" sets "R" to RS_Valore capped at the "S" total; "PER" sets it to that
    ''' percentage of IncassoLocale, with the same cap. Any other mode leaves "R" as it is. Example:
    ''' PER 20 on 1000 gives 200, capped to an S of 150.
    ''' </summary>
    Public Sub ExecuteRientroForzato()
        If MAIN_GetSetting("RIEFOR") = 0 Or Me.IdProfilo = 0 Then Exit Sub

        Dim Rfr_Valore As Double = MyParameters.Profili("P" & Me.IdProfilo).RS_Valore
        Dim Rfr_Modo As String = MyParameters.Profili("P" & Me.IdProfilo).RS_Modo
        Dim ImportoDaRientro As Double

        If Me.Sospesi.Totale("S") - Me.Sospesi.Totale("R") > 0 Then
            If Rfr_Modo = "IMP" Then
                If Rfr_Valore > Me.Sospesi.Totale("S") Then
                    Me.Sospesi.AddIfNotExist("R").Importo = Me.Sospesi.Totale("S")
                Else
                    Me.Sospesi.AddIfNotExist("R").Importo = Rfr_Valore
                End If
            End If

            If Rfr_Modo = "PER" Then
                ImportoDaRientro = Me.IncassoLocale() * (Rfr_Valore / 100)
                If ImportoDaRientro > Me.Sospesi.Totale("S") Then ImportoDaRientro = Me.Sospesi.Totale("S")
                Me.Sospesi.AddIfNotExist("R").Importo = ImportoDaRientro
            End If
        End If
    End Sub

    ''' <summary>
    ''' Needs HOPFOR, a profile and a nonzero PercentualeHopper. It resets the "H" sospeso to 0,
    ''' then for each item writes RientroHopper and adds it to "H", so "H" ends as the sum over
    ''' items.
    ''' </summary>
    Public Sub DoHopperForzato()
        If MAIN_GetSetting("HOPFOR") = 0 Or Me.IdProfilo = 0 Or Me.PercentualeHopper = 0 Then Exit Sub

        Dim I As Int32
        Dim RImportoDaRientro As Double
        Dim saldoAtt As Double
        Dim saldoPrec As Double
        Dim RimborsoHopperLocale As Int32

        Dim Srh_Valore As Double = MyParameters.Profili("P" & Me.IdProfilo).RH_Valore
        Dim Srh_Modo As String = MyParameters.Profili("P" & Me.IdProfilo).RH_Modo

        Me.Sospesi.AddIfNotExist("H").Importo = 0
        For I = 1 To Me.Apparecchi.Count
            saldoPrec = Me.Apparecchi(I).HopperCaricaIniziale
            ' Target is the hopper starting load times PercentualeHopper; what remains to recover
            ' is that target minus HopperSaldoAggiornatoLoc. Example: load 1000 at 20 gives 200,
            ' and with 150 already recovered, 50 remains.
            saldoAtt = saldoPrec * (Me.PercentualeHopper / 100)
            RImportoDaRientro = 0

            RImportoDaRientro = 0
            If Me.Apparecchi(I).HopperSaldoAggiornatoLoc > 0 Then
                RimborsoHopperLocale = Fix(Me.Apparecchi(I).HopperSaldoAggiornato) / Me.Apparecchi(I).HopperSaldoAggiornatoLoc
            Else
                RimborsoHopperLocale = 0
            End If

            ' IMP takes RH_Valore but no more than the remainder (80 against 50 gives 50); PER
            ' takes that percentage of the item's ParteLocale rounded to cents, with the same cap.
            ' Any other RH_Modo writes 0 for the item.
            If Srh_Modo = "IMP" Then
                If Srh_Valore > (saldoAtt - Me.Apparecchi(I).HopperSaldoAggiornatoLoc) Then
                    RImportoDaRientro = (saldoAtt - Me.Apparecchi(I).HopperSaldoAggiornatoLoc)
                Else
                    RImportoDaRientro = Srh_Valore
                End If
            End If

            If Srh_Modo = "PER" Then
                RImportoDaRientro = Math.Round(Me.Apparecchi(I).ParteLocale * (Srh_Valore / 100), 2)
                If RImportoDaRientro > (saldoAtt - Me.Apparecchi(I).HopperSaldoAggiornatoLoc) Then RImportoDaRientro = (saldoAtt - Me.Apparecchi(I).HopperSaldoAggiornatoLoc)
            End If

            Me.Apparecchi(I).RientroHopper = RImportoDaRientro
            Me.Sospesi.Item("H").Importo += RImportoDaRientro
        Next
    End Sub
#End Region
    Public Sub New()
    End Sub
End Class
