''' <summary>
''' Holds one local profile. The constructor defaults remain in any profile created by the lookup
''' fallbacks of md_colProfiliLocale.
''' </summary>
Public Class md_clsProfiloLocale
    Public Key As String
    Public IdProfilo As Long
    Public Descrizione As String
    Public BO_Limite As String
    Public BO_Apparecchi As String
    Public BO_Modo As String
    Public RS_Modo As String
    Public RS_Valore As Double
    Public RH_Modo As String
    Public RH_Valore As Double
    'Backoffice e aggiornamenti
    Public BN_Max As String

    ''' <summary>
    ''' These defaults last until the loader or a caller overwrites the fields.
    ''' </summary>
    Public Sub New()
        BO_Modo = "B"
        BO_Apparecchi = "C6"
        BO_Limite = "0"

        RS_Modo = "NONE"
        RH_Modo = "NONE"
    End Sub



End Class
