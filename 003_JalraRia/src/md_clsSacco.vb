' Holds one entry tied to an IdLocale and an IdApparecchio, with a unit amount, a quantity and a
' value-kind code in TipoValore. md_colSacchi assigns Key when the entry is added and filters
' entries by IdLocale, IdApparecchio and TipoApparecchio. Totale multiplies amount by quantity,
' and TipoValoreText maps the code to an Italian label, returning empty text for unknown codes.
Option Strict Off
Option Explicit On 

Public Class md_clsSacco
    Implements System.ICloneable
    Public Key As String
    Public Progressivo As Long
    ''' <summary>
    ''' Stamped with creation time as yyyyMMddHHmm text, so entries made in the same minute share
    ''' this value.
    ''' </summary>
    Public DataOra As String = Format(Date.Now, "yyyyMMddHHmm")
    Public IdLocale As Long
    Public NomeLocale As String
    Public IdApparecchio As Long
    Public TipoApparecchio As String
    Public TipoValore As String = "AINC"
    Public Etichetta As String
    Public ImportoUnitario As Double
    Public Quantità As Integer
    Public Automatico As Byte
    ''' <summary>
    ''' Shallow copy that also copies Key; adding the clone to md_colSacchi gives it a fresh key.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return Me.MemberwiseClone
    End Function
    Public ReadOnly Property Totale() As Double
        Get
            Totale = ImportoUnitario * Quantità
        End Get
    End Property
    Public ReadOnly Property TipoValoreText() As String
        Get
            Dim ret As String = ""
            Select Case Me.TipoValore
                Case "AINC" : ret = "Incasso reale"
                Case "AACC" : ret = "Acconto"
                Case "AHOP" : ret = "Cassa Hopper"
                Case "AREE" : ret = "Refill Effettuato"
                Case "AREC" : ret = "Refill recuperato"
                Case "LACC" : ret = "Acconto Locale"
                Case Else
            End Select
            Return ret
        End Get
    End Property
End Class
