''' <summary>
''' Decodes a comma-separated QR text from a device into typed counters, dates and times.
''' ReadFromString reads the first field as the layout (QRPER, QRCONT or QR1) and probes one field
''' that layout needs. It then copies each field, by its fixed position, into the public fields.
''' Numbers pass through Val or implicit conversion to Single, and dates and times have their
''' separators rewritten. An unknown layout, an empty input or a too-short input leaves Tipo as
''' "Nessuno", which md_clsQrCode tests to tell failure from success.
''' </summary>
Public Class clsQRCode
    Public Tipo As String 'QR1, QRPER, QRCONT
    Public CodeID As String ' Codice ID Dispositivo [UNIQUEID]
    Public Data, DataIncasso, OraIncasso, Data2, Ora, Ora2 As String ' La stringa arriva nella forma 2009-05-02T02.03
    Public DataInizio, OraInizio As String ' La stringa arriva nella forma 2009-05-02T02.03

    'La versione è QR1 dovrebbe arrivarmi così:
    Public COININ As Double
    Public COINOUT As Double
    Public Hopper1 As Single
    Public Hopper2 As Single
    Public Hopper1Reale As Single
    Public Hopper2Reale As Single
    Public Cassa As Single
    Public Refill As Single
    Public CNTTOTIN As Single           'Totale da inizio anno
    Public CNTTOTOT As Single
    Public CNTCL, CNTIN, CNTOT, CNTNT, CNTNP As Single
    Public OTULTCI, OTPENCI, DPULTCI As Single
    Public DPPENCI As String ' Valore Cncatenato 
    Public PARZIN, PARZOUT As Single
    Public Preu As Single
    Public Rete As Single
    Public PERCNOL As Single
    Public LIVHOP0, LIVHOP1 As Single
    Public ULTIMOREFILL As Single
    Public ULTIMAVINCITA As Single
    Public CNTTOTINANNOPREC As Single
    Public CNTTOTOTANNOPREC As Single
    Public IDSK As String

    'da QR PER e QR CONT ho aggiaunto questi due
    Public CNTTOTINPeriodo As Single


    ''' <summary>
    ''' Splits the QR text on commas, and the first field selects the layout. If a field is missing,
    ''' the exception is logged and swallowed and Tipo becomes "Nessuno", as for an unknown code.
    ''' </summary>
    Public Sub ReadFromString(ByVal strQrCode As String)

        Try
            ' An empty input splits into a single empty field. That field falls to Case Else and
            ' gives Nessuno without a log entry.
            Dim ret160() As String = Split(strQrCode, ",")
            Dim x As String
            Dim splitdatetable() As String


            ' This first pass only probes a field of the chosen layout, so a string too short to
            ' reach it throws into the Catch before Tipo is set. x is not used afterwards.
            Select Case ret160(0)
                Case "QRPER"
                    x = Replace(ret160(1), ".", "/")
                Case "QRCONT"
                    x = Replace(ret160(1), ".", "/")
                Case "QR1"
                    ' QR1 needs at least 25 fields to reach the probed date-time field.
                    splitdatetable = Split(ret160(24), "T")
                    x = Replace(splitdatetable(0), "-", "/")
                Case Else
                    If strQrCode <> "" Then
                        MyLocalSettings.Logger.WriteLog("Codice QR non valido [" & strQrCode & "]")
                    End If
                    Tipo = "Nessuno"
                    Exit Sub
            End Select

            ' Tipo is set before the fields are copied. If a later index is missing, the Catch
            ' resets Tipo, but fields already copied keep their values.
            Tipo = ret160(0)

            Select Case ret160(0)
                ' QRPER uses fields 0 to 15. Dates have '.' replaced by '/' and Ora has '.'
                ' replaced by ':', while OraInizio is kept as read.
                Case "QRPER"
                    Data = Replace(ret160(1), ".", "/")
                    CodeID = ret160(2)
                    Ora = Replace(ret160(3), ".", ":")
                    DataInizio = Replace(ret160(4), ".", "/")
                    OraInizio = ret160(5)
                    COININ = Val(ret160(6))
                    COINOUT = Val(ret160(7))
                    Hopper1 = Val(ret160(8))
                    Hopper2 = Val(ret160(9))
                    Hopper1Reale = Val(ret160(10))
                    Hopper2Reale = Val(ret160(11))
                    Cassa = Val(ret160(12))
                    Refill = Val(ret160(13))
                    CNTTOTIN = Val(ret160(14))
                    CNTTOTOT = Val(ret160(15))

                ' QRCONT uses fields 0 to 19. Fields assigned without Val are converted implicitly
                ' to Single; that conversion follows the current culture and throws on non-numeric
                ' text, sending control to the Catch. Val reads leading digits with '.' as the
                ' decimal point and gives 0 for text that is not a number, so Val("12.5x") is
                ' 12.5.
                Case "QRCONT"
                    Data = Replace(ret160(1), ".", "/")
                    CodeID = ret160(2)
                    CNTTOTIN = ret160(3)
                    CNTTOTOT = ret160(4)
                    CNTCL = Val(ret160(5))
                    CNTIN = Val(ret160(6))
                    CNTOT = Val(ret160(7))
                    CNTNT = Val(ret160(8))

                    Ora = Replace(ret160(9), ".", ":")
                    IDSK = ret160(10)
                    Cassa = ret160(11)
                    Refill = ret160(12)
                    Hopper1 = ret160(13)
                    Hopper2 = ret160(14)
                    Hopper1Reale = Val(ret160(15))
                    Hopper2Reale = Val(ret160(16))

                    DataIncasso = Replace(ret160(17), ".", "/")
                    OraIncasso = Replace(ret160(18), ".", ":")

                    CNTTOTINPeriodo = ret160(19)

                ' QR1 uses fields 0 to 27, and field 14 stays text in DPPENCI.
                Case "QR1"
                    IDSK = ret160(1)
                    CodeID = ret160(2)
                    CNTTOTIN = Val(ret160(3))
                    CNTTOTOT = Val(ret160(4))
                    CNTCL = Val(ret160(5))
                    CNTIN = Val(ret160(6))
                    CNTOT = Val(ret160(7))
                    CNTNP = Val(ret160(8))
                    Cassa = Val(ret160(9))
                    Refill = ret160(10)
                    OTULTCI = ret160(11)
                    OTPENCI = ret160(12)
                    DPULTCI = ret160(13)
                    DPPENCI = ret160(14)
                    PARZIN = ret160(15)
                    PARZOUT = ret160(16)
                    Preu = ret160(17)
                    Rete = ret160(18)
                    PERCNOL = ret160(19)
                    LIVHOP0 = ret160(20)
                    LIVHOP1 = ret160(21)
                    ULTIMOREFILL = ret160(22)
                    ULTIMAVINCITA = ret160(23)
                    ' A value shaped yyyy-MM-ddThh.mm is split on T, giving Data yyyy/MM/dd and
                    ' Ora hh:mm. A value without T makes splitdatetable(1) throw into the Catch.
                    splitdatetable = Split(ret160(24), "T")
                    Data = Replace(splitdatetable(0), "-", "/")
                    Ora = Replace(splitdatetable(1), ".", ":")
                    CNTTOTINANNOPREC = ret160(25)
                    CNTTOTOTANNOPREC = ret160(26)
                    splitdatetable = Split(ret160(27), "T")
                    Data2 = Replace(splitdatetable(0), "-", "/")
                    Ora2 = Replace(splitdatetable(1), ".", ":")
            End Select
        Catch ex As Exception
            ' Err.Description carries the message of the exception just caught.
            MyLocalSettings.Logger.WriteLog("QRCODE Parse [" & strQrCode & "] - Errore" & Err.Description)
            Tipo = "Nessuno"
        End Try
    End Sub
End Class
