' Holds one machine's stored record (dates, codes, percentages, hopper balances, and the counter
' and advance collections) together with the takings figures derived from it, and turns meter
' readings into money shares. Refresh is the core. It zeroes the calculated fields, picks the
' reading formula by TipoIncasso, then derives takings, cash box, taxes, network charge and
' profit. Incasso calls Refresh on every read, and ParteSocieta, ParteLocale and QuotaEsattore
' build on the fields it leaves behind. SetOn marks the machine as worked by giving it a
' Progressivo and a DataIncasso, while Reset undoes that and clears the entered amounts. Init must
' run before any member that touches Change, Acconti or Ricambi, since New creates only the two
' counter collections.
Imports JalraRia.ndEnumCls


Public Class md_clsApparecchio

#Region "VariabiliDB"

    'DB
    Public Key As String
    Public IdDb As String

    Public Nome As String
    ''' <summary>
    ''' Dates are stored as text and read through MAIN_FormatData. SetOn writes DataIncasso as
    ''' yyyyMMddHHmm and Reset empties it.
    ''' </summary>
    Public DataIncasso As String
    Public DataUltimoIncasso As String
    Public DataInstallazione As String
    Public DataLetturaConcessionario As String

    Public Codice As String
    Public Identificativo As String
    Public NullaOsta As String
    Public Categoria As String
    Public Comma As ndEnumCls.nolCommaEnum
    Public Tipo As ndEnumCls.nolTipoEnum
    ''' <summary>
    ''' Reading method code, from -1 to 10. It selects the Refresh formula, how many counters Reset
    ''' clears, and the labels in TipoIncassoText and TipoIncassoNomeContatore. New and Init start
    ''' it at -1.
    ''' </summary>
    Public TipoIncasso As Integer


    ''' <summary>
    ''' Zero means the machine is not worked in the current round. SetOn assigns the next number and
    ''' Reset sets it back to zero, and several members act only when it is above zero.
    ''' </summary>
    Public Progressivo As Int64
    Public IdSocieta As Int64
    Public IdAssociato As Int64
    Public IdConcessionario As Int64


    'Contabilita'
    Public PercLocaleSuNetto As ndEnumCls.nolPercentualeSuNettoEnum
    ''' <summary>
    ''' Tax percentages, applied to the TotSoldi base for Comma 6 machines only.
    ''' </summary>
    Public PercTassePreu As Double
    Public PercTasseAAMS As Double
    ''' <summary>
    ''' Percentage of the net given to the Loc side by ParteLocale, with ParteSocieta taking the
    ''' rest.
    ''' </summary>
    Public PercDivisione As Double
    ''' <summary>
    ''' Loc share of hopper refills in CalcolaRefillDaContatori; a value of 0 or less turns the
    ''' split off.
    ''' </summary>
    Public PercHopper As Double
    ''' <summary>
    ''' Network percentage. A value of -1 or below leaves a manually entered Rete untouched by
    ''' Refresh on Comma 6 machines.
    ''' </summary>
    Public PercRete As Double
    ''' <summary>
    ''' Per-day network amount, rounded to cents by each Refresh. A positive value on a machine that
    ''' is not Comma 6 forces the per-day network.
    ''' </summary>
    Public ReteImportoFisso As Double
    Public ReteTipo As ndEnumCls.nolTipoReteEnum
    Public ReteImporto As Double

    'Hopper
    Public HopperId As String
    Public HopperSaldoSoc As Double
    Public HopperSaldoLoc As Double
    Public HopperSaldoRefillSoc As Double
    Public HopperSaldoRefillLoc As Double
    ''' <summary>
    ''' Byte flags used as booleans, where any non-zero value means set.
    ''' </summary>
    Public HopperChiuso As Byte
    Public HopperContato As Byte
    Public VLT_AccumuloJackpot As Double
    Public DisplayCassetto As Double
    Public DisplaySaldoHopper As Double
    ''' <summary>
    ''' Refills entered in this round; Reset zeroes them, and a negative value reads as Recuperato
    ''' in the refill texts.
    ''' </summary>
    Public RefillSocieta As Double
    Public RefillLocale As Double
    Public RefillRimborsati As Double
    Public Scarto As Double
    Public TipoScarto As String
    Public NoConteggio As Byte
    Public LetturaAutomatica As Byte
    ''' <summary>
    ''' When above zero, Refresh exits with all totals zeroed while Progressivo is still 0. Reset
    ''' also leaves the counter readings alone, and SetOn may reuse DataInstallazione as the takings
    ''' date.
    ''' </summary>
    Public IdIncassoSospeso As Int64

    Public Contatori As md_colContatori
    Public ContatoriHopper As md_colContatori
    Public Change As md_colChange
    Public Acconti As md_colAcconti
    Public Ricambi As md_colRicambi

#End Region

#Region "VariabiliCalcolo"
    ''' <summary>
    ''' These fields are filled by Refresh and are current only after it has run.
    ''' </summary>
    Public IncassoConScarto As Double
    Public Utile As Double
    Public Tasse As Double
    Public Rete As Double
    Public AAMS As Double
    Public RetePercReal As Double
    Public TotEntrate As Double
    Public TotUscite As Double
    Public Bonus As Double
    Public Cassetto As Double
    Public RientroHopper As Double
    Public isChanged As Byte
    Public NonIncassabile As Byte
    Public VLTIN As Double
    Public VLTBet As Double
    Public VLTPayout As Double
    Public VLTPayoutE As Double
    Public VLTWin As Double
    Public VLTGrossWin As Double

    ''' <summary>
    ''' Backing value of Incasso, written only by Refresh and Reset. ControllaIncasso and the share
    ''' properties read it directly, so they see the result of the last Refresh.
    ''' </summary>
    Private mVarIncasso As Double
#End Region

    ''' <summary>
    ''' Alias that reads and writes DataLetturaConcessionario.
    ''' </summary>
    Public Property EsperantoDataReset() As String
        Get
            Return DataLetturaConcessionario
        End Get
        Set(ByVal Value As String)
            DataLetturaConcessionario = Value
        End Set
    End Property

    ''' <summary>
    ''' Adds the FA1 and FA2 counters, both at zero, only for nolDedicato machines that have no
    ''' counter of type FA yet. It does so only when the current month is December, January or
    ''' February, and Reset removes these counters again.
    ''' </summary>
    Public Sub AddContatoriFineAnno()
        If Contatori.CountTipo("FA") = 0 And Tipo = nolTipoEnum.nolDedicato Then
            If DateTime.Now.Month = 12 Or DateTime.Now.Month = 1 Or DateTime.Now.Month = 2 Then
                Contatori.Add("FA1", "0", "0", 1)
                Contatori.Add("FA2", "0", "0", 1)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Kept in the ESP counter's old reading, while the monete twin below uses its new reading. The
    ''' setter creates ESP with zero readings when it is missing; the getter does not.
    ''' </summary>
    Public Property EsperantoSaldoBanconote() As Double
        Get
            Return Contatori("ESP").cnOld
        End Get
        Set(ByVal Value As Double)
            If Not Contatori.KeyExist("ESP") Then
                Contatori.Add("ESP", 0, 0, 1)
            End If

            Contatori("ESP").cnOld = Value
        End Set
    End Property

    Public Property EsperantoSaldoMonete() As Double
        Get
            Return Contatori("ESP").cnNew
        End Get
        Set(ByVal Value As Double)
            If Not Contatori.KeyExist("ESP") Then
                Contatori.Add("ESP", 0, 0, 1)
            End If
            Contatori("ESP").cnNew = Value
        End Set
    End Property

    Public ReadOnly Property Etichetta() As String
        Get
            Return CodiceApparecchio & " " & Nome
        End Get
    End Property


    ''' <summary>
    ''' Default indexed property telling whether the machine passes a print filter. C6 keeps only
    ''' Comma 6 machines, C7 keeps the rest except category CHA, ALLNC drops CHA, and CHA keeps only
    ''' CHA. ALL or any unknown filter passes everything.
    ''' </summary>
    Default Public ReadOnly Property TipoStampa(ByVal Filtro As String) As Boolean
        Get
            Dim Ris As Boolean = False
            Select Case Filtro
                Case "ALL"
                    Ris = True
                Case "ALLNC"
                    If Categoria <> "CHA" Then
                        Ris = True
                    End If
                Case "C6"
                    If Comma = nolCommaEnum.nolComma6 Then
                        Ris = True
                    End If
                Case "C7"
                    If Comma <> nolCommaEnum.nolComma6 And Categoria <> "CHA" Then
                        Ris = True
                    End If
                Case "CHA"
                    If Categoria = "CHA" Then
                        Ris = True
                    End If
                Case Else
                    Ris = True
            End Select

            Return Ris
        End Get
    End Property

#Region "Funzioni"
    ''' <summary>
    ''' Uses Identificativo when it is not empty and the NOIDE setting is 0; otherwise it falls back
    ''' to Codice.
    ''' </summary>
    Public ReadOnly Property CodiceApparecchio() As String
        Get
            If Identificativo <> "" And MAIN_GetSetting("NOIDE") = 0 Then
                Return Identificativo
            Else
                Return Codice
            End If
        End Get
    End Property

    Public ReadOnly Property DataIncassoDate() As String
        Get
            Dim StrDate As String
            StrDate = MAIN_FormatData(DataIncasso)
            ' If DataIncasso cannot be formatted into a date, today's date is returned instead,
            ' converted to text.
            If Not IsDate(StrDate) Then StrDate = Date.Today
            Return StrDate
        End Get
    End Property

    ''' <summary>
    ''' Payout as a percentage of entries, computed only for TipoIncasso 3, 4, 7 and 8, the methods
    ''' that fill TotUscite. For example, TotEntrate 500 and TotUscite 300 give 60. Every other
    ''' code, and zero entries, yield 0; the values come from the last Refresh.
    ''' </summary>
    Public ReadOnly Property PercentualeVincita() As Double
        Get
            Dim Ret As Double
            Ret = 0
            Select Case TipoIncasso
                Case 0, 1, 2, 5, 6
                    Ret = 0
                Case 3, 4, 7, 8
                    If TotUscite > 0 And TotEntrate <> 0 Then
                        Ret = Math.Round(TotUscite / TotEntrate * 100, 2)
                    End If
            End Select
            Return Ret
        End Get
    End Property

    ''' <summary>
    ''' Builds a slash-separated activity code only for worked machines. Each condition appends a
    ''' segment, then Mid drops the leading slash, so takings plus an advance give INC/ACC. With
    ''' Progressivo at 0 the result is empty.
    ''' </summary>
    Public ReadOnly Property StatoAttivita() As String
        Get
            Dim Ris As String = ""
            If Progressivo > 0 Then
                If IncassoConScarto <> 0 Or Bonus <> 0 Then Ris = Ris & "/INC"
                If Acconti("N").Importo <> 0 Or Acconti("U").Importo <> 0 Then Ris = Ris & "/ACC"
                If RefillLocale <> 0 Or RefillSocieta <> 0 Then Ris = Ris & "/REF"
                If Categoria = "CHA" And (Change.Count() > 0 Or EsperantoSaldoBanconote <> 0 Or EsperantoSaldoMonete <> 0) Then Ris = Ris & "/OPE"
            End If
            Return Mid(Ris, 2)
        End Get
    End Property

    ''' <summary>
    ''' Maps Categoria to an icon index as text, with several categories sharing an index. An
    ''' unknown category is logged and gets 7.
    ''' </summary>
    Public ReadOnly Property Image() As String
        Get
            Select Case Categoria
                Case "NSL"
                    Return "0"
                Case "VLT"
                    Return "1"
                Case "C7A"
                    Return "2"
                Case "C7B"
                    Return "2"
                Case "C7C"
                    Return "2"
                Case "MOB"
                    Return "3"
                Case "SCH"
                    Return "3"
                Case "DIS"
                    Return "4"
                Case "CHA"
                    Return "5"
                Case "ACC"
                    Return "6"
                Case "MEC"
                    Return "2"
                Case "GIO"
                    Return "2"

                Case Else
                    MyLocalSettings.Logger.WriteLog("Icona non trovata per " & Etichetta() & " categoria " & Categoria)
                    Return "7"
            End Select
        End Get
    End Property

    Public ReadOnly Property CommaText() As String
        Get
            Select Case Comma
                Case nolCommaEnum.nolCommaNone : Return "(nessuno)"
                Case nolCommaEnum.nolComma6 : Return "Comma 6"
                Case nolCommaEnum.nolComma7a : Return "Comma 7a"
                Case nolCommaEnum.nolComma7b : Return "Comma 7b"
                Case nolCommaEnum.nolComma7c : Return "Comma 7c"
                Case Else : Return ""
            End Select
        End Get
    End Property

    Public ReadOnly Property TipoText() As String
        Get
            Select Case Tipo
                Case nolTipoEnum.nolMobile : Return "Mobile"
                Case nolTipoEnum.nolScheda : Return "Scheda"
                Case nolTipoEnum.nolDedicato : Return "Dedicato"
                Case nolTipoEnum.nolDistributore : Return "Distributore"
                Case nolTipoEnum.nolAccessorio : Return "Accessorio"
                Case Else : Return ""
            End Select
        End Get
    End Property

    ''' <summary>
    ''' The percentage network shows the rate, or " Manuale" when the rate is not positive; the
    ''' per-day network shows the fixed daily amount. The leading space is part of the text.
    ''' </summary>
    Public ReadOnly Property TipoReteText() As String
        Get
            Select Case ReteTipo
                Case nolTipoReteEnum.nolRetePercentuale
                    If PercRete > 0 Then
                        Return " " & CStr(PercRete) & "%"
                    Else
                        Return " Manuale"
                    End If
                Case nolTipoReteEnum.nolRetePerGiorno
                    Return " " & MAIN_Format(ReteImportoFisso) & " / giorno"
                Case Else
                    Return ""
            End Select
        End Get
    End Property

    Public ReadOnly Property TipoIncassoText() As String
        Get
            Select Case TipoIncasso
                Case -1 : Return "(Accessorio)"
                Case 0 : Return "Contanti"
                Case 1 : Return "Contamonete"
                Case 2 : Return "1 Contatore"
                Case 3 : Return "2 Contatori Diff."
                Case 4 : Return "3 Contatori Diff."
                Case 5 : Return "2 Contatori Somma"
                Case 6 : Return "3 Contatori Somma"
                Case 7 : Return "4 Contatori (E+M)"
                Case 8 : Return "Prova"
                Case 9 : Return "VLT - Cassa"
                Case 10 : Return "VLT - Competenza"
                Case Else : Return ""
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Label of counter Index (1-based) for the current reading method. Methods with a single
    ''' counter ignore Index, and an index past the method's count gives an empty string.
    ''' </summary>
    Public ReadOnly Property TipoIncassoNomeContatore(ByVal Index As Integer) As String
        Get
            Select Case TipoIncasso
                Case -1 : Return "(Accessorio)"
                Case 0 : Return "Contanti"
                Case 1 : Return "Contamonete"
                Case 2 : Return "Contatore"
                Case 3
                    Select Case Index
                        Case 1 : Return "IN"
                        Case 2 : Return "OUT"
                        Case Else : Return ""
                    End Select
                Case 4, 6
                    Select Case Index
                        Case 1 : Return "Cont. 1"
                        Case 2 : Return "Cont. 2"
                        Case 3 : Return "Cont. 3"
                        Case Else : Return ""
                    End Select
                Case 5
                    Select Case Index
                        Case 1 : Return "Cont. 1"
                        Case 2 : Return "Cont. 2"
                        Case Else : Return ""
                    End Select
                Case 7
                    Select Case Index
                        Case 1 : Return "IN"
                        Case 2 : Return "OUT"
                        Case 3 : Return "IN (Mec)"
                        Case 4 : Return "OUT (Mec)"
                        Case Else : Return ""
                    End Select
                Case 8 : Return "Prova"

                Case 9
                    Select Case Index
                        Case 1 : Return "IN"
                        Case 2 : Return "Payout"
                        Case 3 : Return "Bet"
                        Case 4 : Return "Payout Eff."
                        Case Else : Return ""
                    End Select
                Case 10
                    Select Case Index
                        Case 1 : Return "Bet"
                        Case 2 : Return "Win"
                        Case 3 : Return "Cash In"
                        Case Else : Return ""
                    End Select

                Case Else : Return ""
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Number of counters the reading method uses, matching the labels above; Reset clears this
    ''' many counters by position. A code outside -1 to 10 matches no case and yields the Integer
    ''' default 0.
    ''' </summary>
    Public ReadOnly Property TipoIncassoNumContatori() As Integer
        Get
            Select Case TipoIncasso
                Case -1 : Return 0
                Case 0 : Return 1
                Case 1 : Return 1
                Case 2 : Return 1
                Case 3 : Return 2
                Case 4 : Return 3
                Case 5 : Return 2
                Case 6 : Return 3
                Case 7 : Return 4
                Case 8 : Return 0
                Case 9 : Return 4
                Case 10 : Return 3
            End Select
        End Get

    End Property

    ''' <summary>
    ''' Any non-zero PercLocaleSuNetto counts as Netto.
    ''' </summary>
    Public ReadOnly Property PercLocaleSuNettoText() As String
        Get
            If PercLocaleSuNetto <> 0 Then
                Return "Netto"
            Else
                Return "Lordo"
            End If
        End Get
    End Property

    Public ReadOnly Property PercDivisioneText() As String
        Get
            If PercLocaleSuNetto <> 0 Then
                Return "Netto " & CStr(PercDivisione) & "%"
            Else
                Return "Lordo " & CStr(PercDivisione) & "%"
            End If
        End Get
    End Property

    Public ReadOnly Property HopperRefillSocText() As String
        Get
            If RefillSocieta < 0 Then
                Return "Recuperato"
            Else
                Return "Effettuato"
            End If

        End Get
    End Property

    Public ReadOnly Property HopperRefillLocText() As String
        Get
            If RefillLocale < 0 Then
                Return "Recuperato"
            Else
                Return "Effettuato"
            End If

        End Get
    End Property
    ''' <summary>
    ''' Days from DataUltimoIncasso to today. An empty date skips the Return and yields the Integer
    ''' default 0, and a date that will not convert is logged and also gives 0.
    ''' </summary>
    Public ReadOnly Property GiorniDaUltimoIncassoOggi() As Integer
        Get
            Try
                If DataUltimoIncasso <> "" Then
                    Return CInt(DateDiff("d", CDate(MAIN_FormatData(DataUltimoIncasso)), Date.Today))
                End If
            Catch ex As Exception
                MyLocalSettings.Logger.WriteLog("Errore nelle date durante il calcolo dei giorni")
                Return 0
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Days between the previous and the current takings date, used by Refresh for the per-day
    ''' network charge; for example, two dates 14 days apart give 14. Missing dates or a conversion
    ''' error give 0.
    ''' </summary>
    Public ReadOnly Property GiorniDaUltimoIncasso() As Integer
        Get
            Try
                If DataUltimoIncasso <> "" And DataIncasso <> "" Then
                    Return CInt(DateDiff("d", CDate(MAIN_FormatData(DataUltimoIncasso)), CDate(MAIN_FormatData(DataIncasso))))
                End If
            Catch ex As Exception
                MyLocalSettings.Logger.WriteLog("Errore nelle date durante il calcolo dei giorni")
                Return 0
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Same difference as text with " gg" appended, empty when either date is missing. It has no
    ''' error handler, so a date that will not convert raises to the caller.
    ''' </summary>
    Public ReadOnly Property GiorniDaUltimoIncassoText() As String
        Get
            Dim Ret As String = ""
            If DataUltimoIncasso <> "" And DataIncasso <> "" Then
                Ret = CStr(DateDiff("d", CDate(MAIN_FormatData(DataUltimoIncasso)), CDate(MAIN_FormatData(DataIncasso)))) & " gg"
            End If
            Return Ret
        End Get
    End Property
#End Region

#Region "GestioneHopper"

    ''' <summary>
    ''' Stored hopper balances of both sides, plus the refills entered in this round, plus the
    ''' stored refill balances. HopperSaldoCorrente below is the same sum without this round's
    ''' refills.
    ''' </summary>
    Public ReadOnly Property HopperSaldoAggiornato() As Double
        Get
            Return HopperSaldoLoc + HopperSaldoSoc + (RefillLocale + RefillSocieta) + (HopperSaldoRefillLoc + HopperSaldoRefillSoc)
        End Get
    End Property

    Public ReadOnly Property HopperSaldoAggiornatoSoc() As Double
        Get
            Return HopperSaldoSoc + RefillSocieta + HopperSaldoRefillSoc
        End Get
    End Property

    Public ReadOnly Property HopperSaldoAggiornatoLoc() As Double
        Get
            Return HopperSaldoLoc + RefillLocale + HopperSaldoRefillLoc
        End Get
    End Property

    Public ReadOnly Property HopperSaldoCorrente() As Double
        Get
            Return HopperSaldoLoc + HopperSaldoSoc + (HopperSaldoRefillLoc + HopperSaldoRefillSoc)
        End Get
    End Property

    Public ReadOnly Property HopperCaricaIniziale() As Double
        Get
            Return HopperSaldoLoc + HopperSaldoSoc
        End Get
    End Property

    Public ReadOnly Property HopperCaricaInizialeSocieta() As Double
        Get
            Return HopperSaldoSoc + HopperSaldoRefillSoc
        End Get
    End Property

    Public ReadOnly Property HopperCaricaInizialeLocale() As Double
        Get
            Return HopperSaldoLoc + HopperSaldoRefillLoc
        End Get
    End Property

    ''' <summary>
    ''' When HopperChiuso is non-zero, returns the Soc part of the stored hopper balance together
    ''' with its stored refill; otherwise returns 0.
    ''' </summary>
    Public ReadOnly Property HopperRecuperoDaChiusura() As Double
        Get
            If HopperChiuso Then
                Return HopperSaldoSoc + HopperSaldoRefillSoc
            Else
                Return 0
            End If
        End Get
    End Property

    Public ReadOnly Property HopperSaldoRefill() As Double
        Get
            Return HopperSaldoRefillLoc + HopperSaldoRefillSoc
        End Get
    End Property

#End Region

    Public ReadOnly Property RefillTotale() As Double
        Get
            Return RefillSocieta + RefillLocale + RefillRimborsati
        End Get
    End Property

    ''' <summary>
    ''' Takings with scarto, less the used advance U and the Soc refill, floored at 0. For example,
    ''' 200 - 20 - 30 gives 150.
    ''' </summary>
    Public ReadOnly Property CassettoTeorico() As Double
        Get
            Dim Ris As Double
            Ris = IncassoConScarto - Acconti("U").Importo - RefillSocieta
            If Ris < 0 Then
                Ris = 0
            End If
            Return Ris
        End Get
    End Property

#Region "Contabilita'"


    ''' <summary>
    ''' Every read calls Refresh, which recomputes all calculated fields and may change
    ''' RefillSocieta and the U advance, so reading Incasso has side effects.
    ''' </summary>
    Public ReadOnly Property Incasso() As Double
        Get
            Refresh()
            Return mVarIncasso
        End Get
    End Property


    ''' <summary>
    ''' Only for machines whose category maps to nolCHA, the Loc refill becomes the Change
    ''' collection total.
    ''' </summary>
    Public Sub CalcolaRefillChange()
        If MAIN_StringToCatIncasso(Categoria) = nolCategoriaIncassoEnum.nolCHA Then
            RefillLocale = Change.Totale
        End If
    End Sub

    ''' <summary>
    ''' Sums the hopper counters and splits the sum into Soc and Loc refills. Category CHA and
    ''' machines without hopper counters are left unchanged.
    ''' </summary>
    Public Sub CalcolaRefillDaContatori()
        Dim i As Integer
        Dim ValHopper As Double

        If Categoria = "CHA" Then
            Return
        End If

        If ContatoriHopper.Count() = 0 Then
            'non gestito refill
            Return
        End If

        ' The counter collection is indexed from 1.
        For i = 1 To ContatoriHopper.Count()
            ValHopper = ValHopper + ContatoriHopper(i).Valore
        Next

        ' With a hopper percentage the Loc side gets that share. A sum of 100 with PercHopper 30
        ' gives RefillSocieta 70 and RefillLocale 30; the Loc part is taken as the remainder, so
        ' the two refills add up to the sum.
        If PercHopper > 0 Then
            RefillSocieta = Math.Round(ValHopper * (1 - (PercHopper / 100)), 2)
            RefillLocale = ValHopper - RefillSocieta
        Else
            ' Without a percentage, a manually entered Loc refill is kept when the current pair
            ' already adds to the sum, with Soc taking the rest. Otherwise the whole sum goes to
            ' Soc and Loc is zeroed. For example, a sum of 100 keeps 60+40 as it is but turns
            ' 50+40 into 100+0.
            If RefillSocieta + RefillLocale <> ValHopper Then
                RefillSocieta = ValHopper
                RefillLocale = 0
            Else
                RefillSocieta = ValHopper - RefillLocale
            End If
        End If
    End Sub

    ''' <summary>
    ''' Derives refills from the values shown by the machine, each step gated by its setting. ATHOP
    ''' computes the displayed hopper balance, ATREF turns the growth of that balance into the Soc
    ''' refill, and ATRIM adds reimbursed refills.
    ''' </summary>
    Public Sub CalcolaRefillDaSaldo()
        If MAIN_GetSetting("ATHOP") > 0 Then
            If DisplayCassetto > 0 Then
                ' Reading Incasso runs Refresh first. Example: a current balance of 200, takings
                ' of 190, a displayed cash box of 170 and a used advance of 0 give a displayed
                ' hopper balance of 220.
                DisplaySaldoHopper = HopperSaldoCorrente + (Incasso - DisplayCassetto - Acconti("U").Importo)
            End If
        End If


        If MAIN_GetSetting("ATREF") > 0 Then
            RefillSocieta = 0
            ' Continuing the example, 220 - 200 gives RefillSocieta 20; with no positive displayed
            ' balance, the Soc refill stays 0.
            If DisplaySaldoHopper > 0 Then
                RefillSocieta = DisplaySaldoHopper - HopperSaldoCorrente
            End If
        End If


        If MAIN_GetSetting("ATRIM") > 0 Then
            RefillSocieta += RefillRimborsati
            If MAIN_GetSetting("ATHOP") > 0 Then
                DisplaySaldoHopper += RefillRimborsati
            End If
        End If

    End Sub

    ''' <summary>
    ''' Moves the advance total P into the used advance U. It moves P in full when P does not exceed
    ''' the takings or the CHKACC setting is 0; otherwise it caps U at Incasso, so P 300 against
    ''' takings of 190 uses 190. Nothing happens when P totals 0, and afterwards a message shows the
    ''' amount and SetOn marks the machine worked.
    ''' </summary>
    Public Sub ExecuteUtilizzoAcconti()
        If Acconti.Totale("P") = 0 Then
            Return
        End If

        If Acconti.Totale("P") <= Incasso Or MAIN_GetSetting("CHKACC") = 0 Then
            Acconti.AddIfNotExist("U").Importo = Acconti.Totale("P")
        Else
            Acconti.AddIfNotExist("U").Importo = Incasso
        End If

        MsgBox("Acconto utilizzato per " & CStr(Acconti.AddIfNotExist("U").Importo), MsgBoxStyle.Information)
        SetOn()
    End Sub

    ''' <summary>
    ''' Offers a reset when profit or the Soc share is negative. It reads mVarIncasso and the
    ''' calculated fields as the last Refresh left them, and does nothing when the takings are zero.
    ''' </summary>
    Public Sub ControllaIncasso()
        Dim Desc As String
        Dim Stringa As String

        If mVarIncasso = 0 Then Return

        If Utile < 0 Or ParteSocieta < 0 Then

            Desc = ""
            If Utile < 0 Then Desc = "Utile "
            If ParteSocieta < 0 Then
                If Desc <> "" Then Desc = Desc & " e "
                Desc = Desc & "Parte Societa "
            End If
            Stringa = Desc & " in negativo. Vuoi Resettare l'incasso?."
            If MsgBox(Stringa, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                Reset("macchina negativa")
            End If
        End If

    End Sub
#End Region

#Region "Sub"
    ''' <summary>
    ''' Assigns a Progressivo and a takings date only on the first call; later calls just flag the
    ''' record as changed. The trace call reads QuotaEsattore, which refreshes now that Progressivo
    ''' is set.
    ''' </summary>
    Public Sub SetOn()
        If Progressivo = 0 Then
            Progressivo = MyLocalSettings.getNextProgessivo
            ' A suspended takings keeps DataInstallazione as its date unless the ICSDI setting is
            ' non-zero.
            If IdIncassoSospeso > 0 And MAIN_GetSetting("ICSDI") = 0 Then
                DataIncasso = DataInstallazione
            Else
                DataIncasso = Format(Date.Now, "yyyyMMddHHmm")
            End If

            MyLocalSettings.Logger.Trace("Contabilita Apparecchio", "Lavorato " & Etichetta() & " (" & StatoAttivita() & ")", "I", Progressivo, QuotaEsattore, "")
        End If

        isChanged = 1
    End Sub

    ''' <summary>
    ''' Undoes SetOn for a worked machine and clears the entered amounts; on an unworked machine it
    ''' does nothing, not even set the changed flag. Message is carried into the reading record
    ''' written for Comma 6 machines.
    ''' </summary>
    Public Sub Reset(Optional ByVal Message As String = "Manuale")
        If Progressivo > 0 Then
            Progressivo = 0
            DataIncasso = ""

            mVarIncasso = 0
            IncassoConScarto = 0
            HopperChiuso = 0
            HopperContato = 0
            ' Comma 6 machines queue a reading built from Identificativo and counters C1 and C2
            ' before those counters are cleared.
            If Comma = nolCommaEnum.nolComma6 Then
                Dim l As New md_clsLettura
                l.CreateString(Identificativo, Contatori("C1"), Contatori("C2"), Message)
                MyJobLetture.Add(l)
            End If
            ' Clears the new reading of the first TipoIncassoNumContatori counters by position,
            ' except for a suspended takings.
            If IdIncassoSospeso <= 0 Then
                For i As Integer = 1 To TipoIncassoNumContatori()
                    Contatori(i).cnNew = 0
                Next
            End If
            If Contatori.CountTipo("FA") > 0 Then
                Contatori.Remove("FA1")
                Contatori.Remove("FA2")
            End If


            ' Recalculates from the cleared readings with Progressivo now at 0; the fields cleared
            ' below are not fed into this pass.
            Refresh()
            Bonus = 0
            Scarto = 0
            TipoScarto = ""
            Cassetto = 0

            DisplayCassetto = 0
            DisplaySaldoHopper = 0
            RefillLocale = 0
            RefillRimborsati = 0
            RefillSocieta = 0
            If Acconti.KeyExist("N") Then Acconti.Remove("N")
            If Acconti.KeyExist("U") Then Acconti.Remove("U")
            isChanged = 1
            MyLocalSettings.Logger.Trace("Contabilita Apparecchio", "Resettato " & Etichetta, "M", 0, "", "")
        End If
    End Sub

    ''' <summary>
    ''' Recomputes every calculated field from the counters, and the order matters. Totals are
    ''' zeroed first, then the reading method fills TotEntrate and TotUscite (or the VLT fields).
    ''' Takings, hopper refills, cash box, taxes, network and profit follow, and the optional
    ''' settings adjust advances and refills last.
    ''' </summary>
    Public Sub Refresh()
        Dim TotSoldi As Double

        mVarIncasso = 0
        Cassetto = 0
        Tasse = 0
        ' Rete is kept from the previous pass only for Comma 6 machines whose PercRete is -1 or
        ' below, so a manual network amount survives a refresh.
        If PercRete > -1 Then Rete = 0
        If Comma <> nolCommaEnum.nolComma6 Then Rete = 0
        AAMS = 0
        TotEntrate = 0
        TotUscite = 0
        Utile = 0
        VLTBet = 0
        VLTIN = 0
        VLTPayout = 0
        VLTPayoutE = 0
        VLTWin = 0
        VLTGrossWin = 0
        ' A suspended takings that has not been worked ends here with everything at zero.
        If IdIncassoSospeso > 0 And Progressivo = 0 Then Return


        'calcolo il teorico'
        Select Case TipoIncasso
            ' Cash method: the amount is typed into C1's new reading, and its old reading is
            ' forced to 0.
            Case 0
                Contatori("C1").cnOld = 0
                TotEntrate = Contatori("C1").cnNew

            Case 1, 2 'contamonete e contatore
                ' If a required counter fails its Coerente check, Refresh stops with the totals at
                ' zero.
                If Not Contatori("C1").Coerente Then Return
                TotEntrate = Contatori("C1").Valore
                TotUscite = 0

            Case 3, 8 'contatori differenziali
                If Not Contatori("C1").Coerente Or Not Contatori("C2").Coerente Then Return
                TotEntrate = Contatori("C1").Valore
                TotUscite = Contatori("C2").Valore


            ' This method has no Coerente check. C1 and C2 are used only when both values are
            ' non-negative, and with SIMEC on, C3 and C4 replace them when all four are
            ' non-negative.
            Case 7
                If Contatori("C1").Valore >= 0 And Contatori("C2").Valore >= 0 Then
                    TotEntrate = Contatori("C1").Valore
                    TotUscite = Contatori("C2").Valore
                End If
                If MAIN_GetSetting("SIMEC") > 0 Then
                    If Contatori("C3").Valore >= 0 And Contatori("C4").Valore >= 0 And _
                    Contatori("C1").Valore >= 0 And Contatori("C2").Valore >= 0 Then
                        TotEntrate = Contatori("C3").Valore
                        TotUscite = Contatori("C4").Valore
                    End If
                End If

            ' Three counters: C1 counts entries, while C2 and C3 together make up the exits.
            Case 4
                If Not Contatori("C1").Coerente Or Not Contatori("C2").Coerente Then Return
                TotEntrate = Contatori("C1").Valore
                TotUscite = Contatori("C2").Valore + Contatori("C3").Valore


            Case 5   'due contatori sommati
                If Not Contatori("C1").Coerente Or Not Contatori("C2").Coerente Then Return
                TotEntrate = Contatori("C1").Valore + (Contatori("C2").Valore)
                TotUscite = 0

            Case 6   'tre contatori sommati
                If Not Contatori("C1").Coerente Or Not Contatori("C2").Coerente Then Return
                TotEntrate = Contatori("C1").Valore + Contatori("C2").Valore + Contatori("C3").Valore
                TotUscite = 0

            ' The VLT methods fill only the VLT fields, so TotEntrate and TotUscite stay at 0.
            Case 9 'vlt
                VLTIN = Contatori("C1").Valore
                VLTPayout = Contatori("C2").Valore
                VLTBet = Contatori("C3").Valore
                VLTPayoutE = Contatori("C4").Valore

            Case 10
                VLTBet = Contatori("C1").Valore
                VLTWin = Contatori("C2").Valore
                VLTGrossWin = VLTBet - VLTWin

        End Select

        ' Example for method 3: C1 at 500, C2 at 300 and Scarto 10 give takings of 190 and
        ' IncassoConScarto of 200. TotSoldi, the tax base, is the entries here and the bet for
        ' VLT.
        If Categoria <> "VLT" Then
            mVarIncasso = TotEntrate - TotUscite - Scarto
            mVarIncasso = Math.Round(mVarIncasso, 2)
            'ripristino lo scarto
            IncassoConScarto = mVarIncasso + Scarto
            TotSoldi = TotEntrate
        Else
            ' For the VLT category only methods 0, 9 and 10 produce takings; any other method
            ' leaves them at 0.
            If TipoIncasso = 0 Then
                mVarIncasso = TotEntrate
            ElseIf TipoIncasso = 9 Then
                mVarIncasso = VLTIN - VLTPayout
            ElseIf TipoIncasso = 10 Then
                mVarIncasso = VLTBet - VLTWin
            End If
            IncassoConScarto = mVarIncasso
            TotSoldi = VLTBet
        End If

        ' Hopper counters are split into refills before the cash box uses them.
        If ContatoriHopper.Count() > 0 Then
            CalcolaRefillDaContatori()
        End If


        'cassetto
        Cassetto = mVarIncasso - (RefillSocieta - RefillLocale)

        ' The cash box is the takings less the net refill (Soc minus Loc), floored at 0; takings
        ' of 190 with refills of 30 and 10 give 170.
        If Cassetto < 0 Then Cassetto = 0

        ReteImportoFisso = Math.Round(ReteImportoFisso, 2)

        ' Comma 6 only: taxes are percentages of TotSoldi, so 500 at 12% gives 60. The network is
        ' either per day (the fixed amount times GiorniDaUltimoIncasso, such as 1.5 x 14 = 21,
        ' charged only with a valid last date and some movement) or a percentage of entries.
        ' Neither replaces a manual Rete when PercRete is -1 or below.
        If Comma = nolCommaEnum.nolComma6 Then
            Tasse = Math.Round(TotSoldi / 100 * PercTassePreu, 2)
            AAMS = Math.Round(TotSoldi / 100 * PercTasseAAMS, 2)
            If ReteTipo = nolTipoReteEnum.nolRetePerGiorno Then
                If IsDate(MAIN_FormatData(DataUltimoIncasso)) And Not DataIncasso = "" _
                    And (TotEntrate > 0 Or TotUscite > 0) Then
                    If PercRete > -1 Then Rete = ReteImportoFisso * GiorniDaUltimoIncasso
                End If
            Else
                If PercRete > -1 Then Rete = Math.Round(TotEntrate / 100 * PercRete, 2)
            End If
        End If

        ' Machines that are not Comma 6 and have a fixed amount are switched to the per-day
        ' network, and PercRete is zeroed once both dates are present.
        If Comma <> nolCommaEnum.nolComma6 And ReteImportoFisso > 0 Then
            ReteTipo = nolTipoReteEnum.nolRetePerGiorno
            If DataUltimoIncasso <> "" And Not DataIncasso = "" Then
                Rete = ReteImportoFisso * GiorniDaUltimoIncasso
                PercRete = 0
            End If
        End If

        ' Profit before the shares; the share properties repeat this same subtraction.
        Utile = mVarIncasso - Tasse - Rete - AAMS

        ' 15.5.2010
        If MAIN_GetSetting("UAAU") > 0 Then
            ' With UAAU on, a positive P advance is copied into U and capped at the takings, so P
            ' 300 against 190 gives U 190.
            If Acconti("P").Importo > 0 And mVarIncasso > 0 Then
                Acconti.AddIfNotExist("U").Importo = Acconti("P").Importo
                If Acconti("U").Importo > mVarIncasso Then
                    Acconti("U").Importo = mVarIncasso
                End If
            End If
        End If

        ' With HOPRIA on, when the takings cover the stored Soc refill balance, RefillSocieta
        ' becomes its negative to recover it. This runs after the cash box, which used the earlier
        ' refill value.
        If MAIN_GetSetting("HOPRIA") > 0 Then
            If HopperSaldoRefillSoc <> 0 And mVarIncasso >= Math.Abs(HopperSaldoRefillSoc) Then
                RefillSocieta = HopperSaldoRefillSoc * -1
            End If
        End If

        ' Method 8 keeps its totals, taxes and profit but reports zero takings.
        If TipoIncasso = 8 Then
            mVarIncasso = 0
        End If


    End Sub
#End Region

    ''' <summary>
    ''' Soc share of the net after taxes, network and AAMS, less Bonus; reading it rounds Bonus in
    ''' place. For Comma 6 with PercLocaleSuNetto set to nolNO, the Loc share is taken from gross
    ''' entries and Soc gets the rest of the net. Otherwise Soc gets (100 - PercDivisione)% of the
    ''' net, so a net of 200 at 40% gives 120.
    ''' </summary>
    Public ReadOnly Property ParteSocieta() As Double
        Get
            Dim Parte As Double

            Bonus = Math.Round(Bonus, 2)

            Parte = mVarIncasso - Tasse - Rete - AAMS
            ' 5.4.2011 importo da sottrarre ad incasso prima di calcoalre le parti
            If Comma = nolCommaEnum.nolComma6 And PercLocaleSuNetto = nolPercentualeSuNettoEnum.nolNO Then
                Dim TotSoldi As Double
                ' For example, entries of 500 at PercDivisione 40 give 500 - 300 = 200 to Loc, and
                ' Soc gets the net minus 200.
                TotSoldi = TotEntrate - Math.Round(TotEntrate / 100 * (100 - PercDivisione), 2)
                Return Parte - Math.Round(TotSoldi, 2) - Bonus
            Else
                Return Math.Round(((Parte) * (1 - (PercDivisione / 100))), 2) - Bonus
            End If
        End Get
    End Property

    ''' <summary>
    ''' Mirror of ParteSocieta with Bonus added instead of subtracted, so the two shares add up to
    ''' the net, apart from rounding on the percentage path. In the examples above, the Loc share is
    ''' 80, or 200 on the gross path.
    ''' </summary>
    Public ReadOnly Property ParteLocale() As Double
        Get
            Dim Parte As Double
            Bonus = Math.Round(Bonus, 2)

            Parte = mVarIncasso - Tasse - Rete - AAMS
            ' 5.4.2011 importo da sottrarre ad incasso prima di calcoalre le parti
            If Comma = nolCommaEnum.nolComma6 And PercLocaleSuNetto = nolPercentualeSuNettoEnum.nolNO Then
                Dim TotSoldi As Double
                TotSoldi = TotEntrate - Math.Round(TotEntrate / 100 * (100 - PercDivisione), 2)
                Return Math.Round(TotSoldi, 2) + Bonus
            Else
                Return Math.Round(((Parte) * (PercDivisione / 100)), 2) + Bonus
            End If

        End Get
    End Property

    ''' <summary>
    ''' Combines the Soc share, minus its refill, with taxes, network, AAMS, the jackpot accrual and
    ''' the N advances, then subtracts the used U advances. Reimbursed refills are also subtracted
    ''' when ATRIM is set. For example, a share of 120, a refill of 30 and taxes of 60, with
    ''' everything else at zero, give 150; method 8 always gives 0.
    ''' </summary>
    Public ReadOnly Property QuotaEsattore() As Double
        Get
            If TipoIncasso <> 8 Then

                Dim Quota As Double
                ' Refreshes first when the takings look unset on a worked machine, as happens
                ' right after SetOn.
                If mVarIncasso = 0 And Not Progressivo = 0 Then
                    Refresh()
                End If

                Quota = ParteSocieta - RefillSocieta + Tasse + Rete + AAMS + VLT_AccumuloJackpot _
                    + Acconti.Totale("N") - Acconti.Totale("U")

                If MAIN_GetSetting("ATRIM") <> 0 Then
                    Quota -= RefillRimborsati
                End If

                Return Math.Round(Quota, 2)
            Else
                Return 0
            End If
        End Get
    End Property
#Region "New Init"
    ''' <summary>
    ''' Leaves Change, Acconti and Ricambi as Nothing; Init creates them.
    ''' </summary>
    Public Sub New()
        TipoIncasso = -1
        Contatori = New md_colContatori
        ContatoriHopper = New md_colContatori
    End Sub

    ''' <summary>
    ''' Rebuilds the object from scratch with new empty collections and method -1, then runs Refresh
    ''' so the calculated fields start out consistent.
    ''' </summary>
    Public Sub Init()
        TipoIncasso = -1
        Contatori = New md_colContatori

        ContatoriHopper = New md_colContatori
        Change = New md_colChange()
        Acconti = New md_colAcconti()
        Ricambi = New md_colRicambi()
        Refresh()
    End Sub
#End Region
End Class
