''' <summary>
''' Describes one move of a device from a source to a destination, each coded "M" or "L": Direzione
''' gives OUT when the destination is M, CHA when both ends are L, otherwise IN, and Tipo gives DIS,
''' INM or INL from the same codes. The constructor defaults to M to L, Effettuato 0, the current
''' yyyyMMddHHmm time and empty counter collections. UpdateLocalVars copies the device's name, rates
''' and ids from key "A{id}_{tipo}", reading MyParameters.Apparecchi when the source is M and
''' otherwise the MyJobLocali entry "L" plus ProvenienzaId. Check returns "OK" or the joined
''' messages, with Mid dropping the leading ", ".
''' </summary>
Public Class md_clsSpostamento
    Public Key As String

    Public PianificazioneId As Long
    Public Progressivo As Long
    Public ApparecchioId As Long
    Public ApparecchioTipo As String

    Public ProvenienzaId As Long
    Public ProvenienzaTipo As String
    Public DestinazioneId As Long
    Public DestinazioneTipo As String
    Public DataPianificazione As String
    Public DataOraMovimento As String

    ' dati del cliente (vengono presi all'inizio dell'apertura della pianificazione cliente dall'apparecchio)
    Public ApparecchioNome As String
    Public TipoIncasso As Integer
    Public PercTassePreu As Double
    Public PercTasseAAMS As Double
    Public PercDivisione As Double
    Public PercRete As Double
    Public ReteImportoFisso As Double

    Public ReteTipo As ndEnumCls.nolTipoReteEnum
    Public PercLocaleSuNetto As ndEnumCls.nolPercentualeSuNettoEnum

    Public IdConcessionario As Long
    '-HOPPER-
    Public HopperId As Long

    Public Effettuato As Byte
    Public Saldo As Double
    Public Note As String
    Public Durata As Long
    Public Contatori As md_colContatori
    Public ContatoriHopper As md_colContatori
    Public ToSend As Byte

    Public Function getIcona() As String
        getIcona = 13
        If Direzione = "OUT" Then getIcona = 14
        If Direzione = "OUT" And DestinazioneTipo = "L" Then getIcona = 15

    End Function

    Public ReadOnly Property Check() As String
        Get
            Check = ""

            If ProvenienzaTipo = "L" And ProvenienzaId = 0 Then Check = Check & ", manca Locale"
            If ApparecchioId = 0 Then Check = Check & ", manca Apparecchio"

            If Check = "" Then Check = "OK" Else Check = Mid(Check, 3)

        End Get
    End Property

    Public ReadOnly Property Direzione() As String
        Get
            If Me.DestinazioneTipo = "M" Then
                Direzione = "OUT"
            ElseIf Me.DestinazioneTipo = "L" And Me.ProvenienzaTipo = "L" Then
                Direzione = "CHA"
            Else
                Direzione = "IN"
            End If
        End Get
    End Property
    Public ReadOnly Property Tipo() As String
        Get
            If DestinazioneTipo = "M" Then
                Tipo = "DIS"
            Else
                If ProvenienzaTipo = "M" Then
                    Tipo = "INM"
                Else
                    Tipo = "INL"
                End If
            End If
        End Get
    End Property
    Public ReadOnly Property TipoText() As String
        Get
            Dim TipoA As String = Me.Tipo
            Select Case TipoA
                Case "DIS"
                    Return "Disinstallazione"
                Case "INL"
                    Return "Installazione (L)"
                Case Else
                    Return "Installazione (M)"
            End Select
        End Get
    End Property
    Public ReadOnly Property ProvenienzaText() As String
        Get
            If Me.ProvenienzaTipo = "M" Then
                ProvenienzaText = "Magazzino"
            Else
                ProvenienzaText = MyLocaliLst("L" & Me.ProvenienzaId).Nome
            End If
        End Get
    End Property
    Public ReadOnly Property DestinazioneText() As String
        Get
            If Me.DestinazioneTipo = "M" Then
                DestinazioneText = "Magazzino"
            Else
                DestinazioneText = MyLocaliLst("L" & Me.DestinazioneId).Nome
            End If
        End Get
    End Property
    Public ReadOnly Property ApparecchioText() As String
        Get
            Dim Key As String = "A" & Me.ApparecchioId & "_" & Me.ApparecchioTipo
            If ProvenienzaTipo = "M" Then
                ApparecchioText = MyParameters.Apparecchi(Key).Etichetta
            Else
                If MyJobLocali.KeyExist("L" & Me.ProvenienzaId) Then
                    ApparecchioText = MyJobLocali.Item("L" & Me.ProvenienzaId).Apparecchi(Key).Etichetta
                Else
                    ApparecchioText = "(Errore Apparecchio)"
                End If
            End If
        End Get
    End Property
    Public Sub UpdateLocalVars()
        Dim Key As String = "A" & Me.ApparecchioId & "_" & Me.ApparecchioTipo
        Dim App As md_clsApparecchio
        If ProvenienzaTipo = "M" Then
            With MyParameters.Apparecchi(Key)
                Me.ApparecchioNome = .Etichetta
                Me.TipoIncasso = .TipoIncasso
                Me.PercTassePreu = .PercTassePreu
                Me.PercTasseAAMS = .PercTasseAAMS
                Me.PercDivisione = .PercDivisione
                Me.PercRete = .PercRete
                Me.ReteImportoFisso = .ReteImportoFisso
                Me.ReteTipo = .ReteTipo
                Me.PercLocaleSuNetto = .PercLocaleSuNetto
                Me.IdConcessionario = .IdConcessionario
                Me.HopperId = CType(Val(.HopperId), Long)
            End With
        Else
            App = MyJobLocali("L" & ProvenienzaId).Apparecchi(Key)
            With App
                Me.ApparecchioNome = .Etichetta
                Me.TipoIncasso = .TipoIncasso
                Me.PercTassePreu = .PercTassePreu
                Me.PercTasseAAMS = .PercTasseAAMS
                Me.PercDivisione = .PercDivisione
                Me.PercRete = .PercRete
                Me.ReteImportoFisso = .ReteImportoFisso
                Me.ReteTipo = .ReteTipo
                Me.PercLocaleSuNetto = .PercLocaleSuNetto
                Me.IdConcessionario = .IdConcessionario
                Me.HopperId = CType(Val(.HopperId), Long)
            End With
        End If

    End Sub

    Public Sub New()
        Me.DataOraMovimento = Format(Date.Now, "yyyyMMddHHmm")
        Me.ProvenienzaTipo = "M"
        Me.DestinazioneTipo = "L"
        Me.Effettuato = 0 '"0" l'operazione deve essere ancora eseguita                
        Me.Contatori = New md_colContatori
        Me.ContatoriHopper = New md_colContatori
    End Sub

End Class
