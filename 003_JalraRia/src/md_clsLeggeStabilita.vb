''' <summary>
''' Holds a setting with owed and paid amounts and numeric calculation and recovery types, which it
''' turns into display labels. Calculation types 4 and 5 count as percentages.
''' </summary>
Public Class md_clsLeggeStabilita
    Public ID, FKStabilita As Long
    Public Debito, Versato As Double
    Public LimitaAccumulo As Byte
    Public TipoRecupero, TipoCalcolo As Integer
    Public ValoreCalcolo As Double
    Public ConcessionarioCode As String

    Public ReadOnly Property TipoCalcoloText() As String
        Get
            Dim retValue As String = ""
            ' Known codes run from 0 to 5; any other value yields an empty string.
            Select Case TipoCalcolo
                Case 0
                    retValue = "Manualmente"
                Case 1
                    retValue = "Fisso per locale x giorno"
                Case 2
                    retValue = "Fisso per macchina installata x giorno"
                Case 3
                    retValue = "Fisso per macchina incassata x giorno"
                Case 4
                    retValue = "Percentuale IN"
                Case 5
                    retValue = "Percentuale parte locale"
            End Select
            Return retValue
        End Get

    End Property

    Public ReadOnly Property TipoRecuperoText() As String
        Get
            Dim retValue As String = ""
            ' Only 0 and 1 are known; any other value gives an empty string.
            Select Case TipoRecupero
                Case 0
                    retValue = "Per Locale"
                Case 1
                    retValue = "Per Concessionario"
            End Select
            Return retValue
        End Get
    End Property

    Public ReadOnly Property TipoCalcoloIsPercentuale() As Boolean
        Get
            ' The other path has no Return, so the property yields the Boolean default, False, for
            ' every type except 4 and 5.
            If TipoCalcolo = 4 Or TipoCalcolo = 5 Then
                Return True
            End If
        End Get
    End Property

    Public ReadOnly Property TipoCalcoloLabel() As String
        Get
            Dim retValue As String = ""
            ' Uses the same 4-or-5 test as TipoCalcoloIsPercentuale; other types get an empty
            ' label.
            If TipoCalcolo = 4 Or TipoCalcolo = 5 Then
                retValue = "Percentuale"
            End If
            Return retValue
        End Get
    End Property
End Class
