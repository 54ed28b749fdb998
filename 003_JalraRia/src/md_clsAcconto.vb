''' <summary>
''' Describes one amount entry identified by a type letter, with a composite key, display text for
''' its type, a lock flag and a currency-formatted amount.
''' </summary>
Public Class md_clsAcconto
    Public Key, Data As String
    Public ID, IdSocieta, Progressivo As Long
    Public Importo As Double
    Public Tipo As String

    ''' <summary>
    ''' Key is not kept in step automatically, so call this after Tipo, IdSocieta and ID are set.
    ''' </summary>
    Public Sub CreateKey()
        Me.Key = GetKey()
    End Sub

    ''' <summary>
    ''' Zero or negative parts are left out. For example, Tipo "N", IdSocieta 5 and ID 12 give
    ''' "N_S:5_I:12", and with IdSocieta 0 the result is "N_I:12".
    ''' </summary>
    Public Function GetKey() As String
        Dim tKey As String = Tipo
        If IdSocieta > 0 Then tKey = tKey & "_S:" & IdSocieta
        If ID > 0 Then tKey = tKey & "_I:" & ID
        Return tKey
    End Function

    Public ReadOnly Property TipoText() As String
        Get
            Dim value As String = "(Nessuno)"
            Select Case Tipo
                Case "P"
                    value = "Precedente"
                Case "U"
                    value = "Utilizzato"
                Case "N"
                    value = "Nuovo"
                Case "D"
                    value = "Dettaglio"
            End Select
            Return value
        End Get
    End Property

    Public ReadOnly Property Locked() As Boolean
        Get
            ' The string "false" converts to Boolean False; only types P and D lock the entry.
            Dim retValue As Boolean = "false"
            Select Case Tipo
                Case "P", "D"
                    retValue = True
            End Select
            Return retValue
        End Get
    End Property

    Public ReadOnly Property ImportoValuta() As String
        Get
            ' Two decimals, with grouping and negative style from system defaults and no leading
            ' zero, so 0.5 shows its fraction without a 0 before the separator.
            Return FormatCurrency(Importo, 2, TriState.False, TriState.UseDefault, TriState.UseDefault)
        End Get
    End Property

End Class
