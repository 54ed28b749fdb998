''' <summary>
''' Set Stampante, PortaPrn and OutPutStream before Print. Stampante must not be Nothing, because
''' ToUpper is called on it.
''' </summary>
Public Class clsPrint
    'variabili utilizzate per tutte le stampanti
    Public Stampante As String
    Public PortaPrn As Integer
    Public OutPutStream As String
    'comandi speciali per le stampanti seriali epson-like(EpsonDrv)
    Public Cmd_AltezzaNormale As String = ""
    Public Cmd_DoppiaAltezza As String = ""
    Public Cmd_InizioLinea As String = ""
    Public Cmd_FineLinea As String = ""
    Public Cmd_BarCodeStart As String = "" 'al momento inutilizzato in questa build
    Public Cmd_BarCodeEnd As String = "" 'al momento inutilizzato in questa build
    'oggetti speciali per le stampanti pidiom e seriali
    Private PrinterIsReady As Boolean
    Private curPrinter As New Cydevik.SELVEMEX.Printer.Printer
    Private curSeriale As New Seriale

    Public Sub Print()
        'si occupa di inizializzare il giusto oggetto stampante e in seguito controlla lo stream da stampare
        'va impostato prima Stampante, PortaPrn, e OutPutStream
        Select Case Stampante.ToUpper
            Case "INTERNA", "PIDION"
                ' Port 0 is the built-in printer.
                PrinterIsReady = CBool(curPrinter.Open(0)) 'porta interna (usb o rs232)
                curPrinter.SetLineSpacing(24)
                curPrinter.SetDensity(4)
            Case Else
                curSeriale.PortNumber = CStr(PortaPrn)
                ' Serial printers run at 9600 baud on port PortaPrn.
                PrinterIsReady = curSeriale.InitSer(9600)
        End Select
        'da qui in poi la stampa è uguale per tutti i tipi di stampante
        PrintDocument()
        'chiudo la porta in funzione di quella che ho aperto prima
        Select Case Stampante.ToUpper
            Case "INTERNA", "PIDION"
                ' Reached even when PrintDocument stopped at a failed line, so the port is closed
                ' unless an exception is thrown.
                curPrinter.Close()
            Case Else
                curSeriale.ClosePort()
        End Select
    End Sub


    Private Sub PrintDocument()
        Dim Result As Boolean
        'funzione che esamina una variabile contenente la stampa da effettuare
        'da notare che ogni riga è preceduta da 2 caratteri che ne determinano la dimensione e il tipo.
        If Not PrinterIsReady Then
            MyLocalSettings.Logger.WriteLog("Print: errore - stampante non inizializzata")
            Exit Sub
        End If
        Dim Str() As String
        ' Each line is one size character ("L" for large), one kind character (L text, B barcode,
        ' P bitmap), then the content. For example, "LLTotale" prints "Totale" large. Empty lines
        ' are skipped.
        Str = Split(OutPutStream, vbCrLf)
        Dim i As Integer, Riga As String, Tipo As String, FontSize As String

        For i = 0 To Str.Length - 1
            If Str(i) <> "" Then
                'fa il flag di riga larga, tutte le altre istruzioni
                FontSize = Mid(Str(i), 1, 1)
                Tipo = Mid(Str(i), 2, 1)
                Riga = Mid(Str(i), 3)
                If Stampante.ToUpper = "INTERNA" Or Stampante.ToUpper = "PIDION" Then
                    Result = Print_Stampante(Riga, Tipo, FontSize)
                Else
                    Result = Print_Seriale(Riga, Tipo, FontSize)
                End If
                ' The first failing line stops the rest of the document. An unknown kind character
                ' also returns False on both printer types. The logged line number is 0-based.
                If Not Result Then
                    MyLocalSettings.Logger.WriteLog("Print: errore - fallito un comando alla riga " & i & " [" & Stampante.ToUpper & "], output: " & Str(i))
                    Exit For
                End If
            End If

        Next
        If Stampante.ToUpper = "INTERNA" Or Stampante.ToUpper = "PIDION" Then
            ' Waits for the built-in printer to finish before Print closes it.
            curPrinter.WaitUntilPrintEnd()
        End If

    End Sub

    Public Declare Sub Sleep Lib "Coredll.dll" (ByVal dwMilliseconds As Int64)
    Private Function Print_Stampante(ByVal Riga As String, ByVal Tipo As String, ByVal FontSize As String) As Boolean
        Select Case Tipo
            Case "L"
                curPrinter.SetDensity(4)
                If FontSize = "L" Then
                    ' Large text uses font 16 with spacing 24. Normal text uses font 0 with
                    ' spacing 30.
                    curPrinter.SetLineSpacing(24)
                    Print_Stampante = curPrinter.PrintText(Riga & vbCrLf, 16)
                Else
                    curPrinter.SetLineSpacing(30)
                    Print_Stampante = curPrinter.PrintText(Riga & vbCrLf, 0)
                End If
            Case "B"
                Print_Stampante = curPrinter.PrintBarcode(Riga, 75, 3, 73, 2)
                Call Sleep(600)
                ' Puts text spacing and density back after the barcode.
                curPrinter.SetLineSpacing(30)
                curPrinter.SetDensity(4)
            Case "P"
                Print_Stampante = curPrinter.PrintBitmap("\test.bmp", 0)
        End Select
        If Not Print_Stampante Then MyLocalSettings.Logger.WriteLog("Print: errore riga " & Riga & " tipo [" & Tipo & "] fontSize:" & FontSize)
    End Function
    Private Function Print_Seriale(ByVal Riga As String, ByVal Tipo As String, ByVal FontSize As String) As Boolean
        Select Case Tipo
            Case "L"
                If FontSize = "L" Then
                    ' The command strings are empty by default, so without setup the line is sent
                    ' unchanged.
                    Print_Seriale = curSeriale.PrintLine(Me.Cmd_DoppiaAltezza & Me.Cmd_InizioLinea & Riga & Me.Cmd_FineLinea)
                Else
                    Print_Seriale = curSeriale.PrintLine(Me.Cmd_AltezzaNormale & Me.Cmd_InizioLinea & Riga & Me.Cmd_FineLinea)
                End If
            Case "B" 'gestione del codice a barre
                ' The send result is returned. With the default empty commands, the barcode content
                ' prints as a plain line.
                Print_Seriale = curSeriale.PrintLine(Me.Cmd_BarCodeStart & Riga & Me.Cmd_BarCodeEnd)
            Case "P" 'stampa del bmp (non implementato)
                ' per ora non posso farlo
                Print_Seriale = True
        End Select

        ' A volte sembra che la riga stampata perda dei caratteri (potrebbe centrare l'arrivo prima che termini il 'invio precedente?)
        Call Sleep(200)

    End Function

End Class
