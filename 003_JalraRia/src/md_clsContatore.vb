''' <summary>
''' Holds one meter as an old and a new reading with a unit price, stored under its Tipo code in
''' md_colContatori. Parziale and Valore both give the difference between the readings, Valore
''' multiplied by Prezzo and rounded to two decimals, and both report 0 while no new reading has
''' been entered. The leading letters of Tipo decide whether the meter counts towards collection and
''' how it is labelled.
''' </summary>
Public Class md_clsContatore
    Public Key As String
    Public Tipo As String
    Public cnOld As Double
    Public cnNew As Double
    Public Prezzo As Double = 1
    Public Index As Integer
    Public ReadOnly Property Parziale() As Double
        Get
            Parziale = 0
            ' A cnNew of 0 means not yet read, so no delta is computed: cnOld 1200 with cnNew 0
            ' gives 0, not -1200.
            If Me.cnNew <> 0 Then
                Parziale = Me.cnNew - Me.cnOld
            Else
            End If
        End Get
    End Property
    Public ReadOnly Property Valore() As Double
        Get
            Valore = 0
            If Me.cnNew <> 0 Then
                Valore = System.Math.Round((Me.cnNew - Me.cnOld) * Me.Prezzo, 2)
            Else
            End If
        End Get
    End Property
    Public ReadOnly Property Coerente() As Boolean
        Get
            ' Also true when both readings are 0, which is why
            ' md_colContatori.ContatoriUtilizzabili checks cnNew separately.
            Coerente = Me.cnNew >= Me.cnOld
        End Get
    End Property
    Public ReadOnly Property ForIncasso() As Boolean
        Get
            'Restituisce se il contatore è da riscuotere o meno
            ForIncasso = Left(Me.Tipo, 1) = "C"
        End Get
    End Property

    Public ReadOnly Property TipoText() As String
        Get
            TipoText = ""
            ' The two-letter prefixes "HS" and "HL" are tested before the plain "H", so "HS1"
            ' becomes "Hopper Soc 1" rather than "Hopper S1"; any other prefix leaves the text
            ' empty.
            If Left(Me.Tipo, 1) = "C" Then
                TipoText = "Contatore " & Mid(Me.Tipo, 2)
            ElseIf Left(Me.Tipo, 2) = "RT" Then
                TipoText = "Contatore Rete " & Mid(Me.Tipo, 3)
            ElseIf Left(Me.Tipo, 2) = "HS" Then
                TipoText = "Hopper Soc " & Mid(Me.Tipo, 3)
            ElseIf Left(Me.Tipo, 2) = "HL" Then
                TipoText = "Hopper Loc " & Mid(Me.Tipo, 3)
            ElseIf Left(Me.Tipo, 1) = "H" Then
                TipoText = "Hopper " & Mid(Me.Tipo, 2)
            End If

        End Get
    End Property
    Public ReadOnly Property OldFormattato() As String
        Get
            ' Whole values are shown without decimals and others with two; the last argument turns
            ' digit grouping off.
            If Fix(Me.cnOld) = Me.cnOld Then
                OldFormattato = FormatNumber(Me.cnOld, 0, , , TriState.False)
            Else
                OldFormattato = FormatNumber(Me.cnOld, 2, , , TriState.False)
            End If
        End Get
    End Property
    Public ReadOnly Property NewFormattato() As String
        Get
            If Fix(Me.cnNew) = Me.cnNew Then
                NewFormattato = FormatNumber(Me.cnNew, 0, , , TriState.False)

            Else
                NewFormattato = FormatNumber(Me.cnNew, 2, , , TriState.False)

            End If
        End Get
    End Property


End Class
