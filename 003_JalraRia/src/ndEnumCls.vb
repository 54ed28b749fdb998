Option Explicit On 

Public Class ndEnumCls

    ''' <summary>
    ''' Values are explicit and not consecutive, so code that stores or compares the Integer
    ''' depends on these exact numbers.
    ''' </summary>
    Public Enum nolTipoEnum As Integer
        nolMobile = 0
        nolScheda = 1
        nolDedicato = 2
        nolAccessorio = 3
        nolCambiamonete = 4
        nolDistributore = 15
        nolSconto = 20
        nolSospeso = 30
        nolRientro = 40
    End Enum
    Public Enum nolTipoReteEnum As Integer
        nolRetePercentuale = 0
        nolRetePerGiorno = 1
    End Enum

    Public Enum nolPercentualeSuNettoEnum As Integer  'la percentuale é sul lordo
        ''' <summary>
        ''' The values -1 and 0 match CInt(True) and CInt(False), so a converted Boolean maps
        ''' straight to nolSI or nolNO.
        ''' </summary>
        nolSI = -1   'la percentuale é sul netto
        nolNO = 0
        nolSISI = 1  'la percentuale é sul sul lordo ma calcola IVA doppia su sconto
    End Enum

    Public Enum nolTipoStampa As Integer  'stampa dei documenti con Moduli continui C6 e C7
        nolStampaTutti = 0
        nolStampaC6 = 1
        nolStampaC7 = 2
    End Enum

    Public Enum nolCommaEnum As Integer
        nolCommaNone = 0
        nolComma6 = 1
        nolComma7a = 2
        nolComma7b = 3
        nolComma7c = 4
    End Enum
End Class
