''' <summary>
''' Represents one cash-change movement: a kind code in Tipo ("R" or "I"), a denomination code in
''' Taglio and an amount. GetKey joins Tipo and Taglio into the string key that md_colChange stores
''' it under, so both Add overloads there call CreateKey before inserting. TipoText turns the two
''' codes into an Italian label, with unknown codes adding nothing.
''' </summary>
Public Class md_clsChange
    Public Index As Integer
    Public Key As String
    Public Taglio As String 'BG,B100...
    Public Importo As Double
    Public Tipo As String 'R,I
    Public Sub CreateKey()
        Key = Me.GetKey
    End Sub
    Public Function GetKey() As String
        Dim ret As String
        ret = Me.Tipo
        ' An empty Taglio yields just the Tipo: Tipo "R" gives key "R", while Taglio "BG" gives
        ' "R_BG".
        If Me.Taglio <> "" Then
            ret = ret & "_" & Me.Taglio
        End If
        GetKey = ret
    End Function
    Public ReadOnly Property TipoText() As String
        Get
            Dim ret As String = "(Nessuno)"
            Select Case Me.Tipo
                Case "R" : ret = "Ritiro"
                Case "I" : ret = "Introdotto"
                Case Else
            End Select
            Select Case Me.Taglio
                Case "BG" : ret = ret & " banconote"
                Case "B100" : ret = ret & " 100€ (banc.)"
                Case "B50" : ret = ret & " 50€ (banc.)"
                Case "B20" : ret = ret & " 20€ (banc.)"
                Case "B10" : ret = ret & " 10€ (banc.)"
                Case "B5" : ret = ret & " 5€ (banc.)"
                Case "MG" : ret = ret & " monete"
                Case "M2" : ret = ret & " 2€ (mon.)"
                Case "M1" : ret = ret & " 1€ (mon.)"
                Case "M50" : ret = ret & " 50c (mon.)"
                Case Else
            End Select
            TipoText = ret
        End Get
    End Property


End Class
