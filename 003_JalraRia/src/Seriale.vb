' Drives one serial port for three jobs: passing scanner text to listeners, the ReadContatori
' request-and-reply exchange, and line-by-line printing. Each public operation reopens the port
' through InitSer at its own speed and sets CurProcedura. The receive handler checks CurProcedura,
' so only scanner mode forwards incoming data through OnReadComplete. Scanner data comes either
' from the port's DataReceived event or from the Ascolto polling timer, while ReadContatori reads
' the port itself in a blocking loop. Failures go to the log, to LastError or OnReadComplete, and
' to md_clsErrore.
Imports System.Text
Public Class Seriale
    Private WithEvents MySer As New System.IO.Ports.SerialPort

    Public PortNumber As String
    Public LastError As String
    ''' <summary>
    ''' Mode tag set by each operation; only "RXSCANNER" lets received data through, and it starts
    ''' as Nothing, so nothing is forwarded before ReadScanner runs.
    ''' </summary>
    Private CurProcedura As String
    ''' <summary>
    ''' Scanner mode appends to this and nothing shown clears it, so each OnReadComplete carries all
    ''' text received so far; ReadContatori replaces it with one whole reply.
    ''' </summary>
    Public DataReceived As String = ""

    Event OnReadComplete(ByVal bError As String, ByVal Data As String)


    ''' <summary>
    ''' Raised once per printed line with a zero-based index, so three lines report 0, 1 and 2 of 3,
    ''' never 3 of 3.
    ''' </summary>
    Event OnPrintProgress(ByVal CurLine As Integer, ByVal TotLine As Integer)

    Declare Sub Sleep Lib "Coredll.dll" (ByVal dwMilliseconds As Long)

    Public Function ClosePort() As Boolean
        Try
            MySer.Close()
            Return True
        Catch ex As Exception
            Return False
        End Try


    End Function

    ''' <summary>
    ''' Closes and reopens the port on each call, applying 8-N-1 framing, no handshake and
    ''' one-second timeouts; on failure it raises OnReadComplete, records an md_clsErrore and
    ''' returns the default False.
    ''' </summary>
    Public Function InitSer(Optional ByVal baudrate As Integer = 9600) As Boolean
        Try
            If MySer.IsOpen Then
                MySer.Close()
            End If
            MySer.DtrEnable = True
            MySer.BaudRate = baudrate
            MySer.Parity = System.IO.Ports.Parity.None
            MySer.StopBits = System.IO.Ports.StopBits.One
            MySer.DataBits = 8
            MySer.Handshake = System.IO.Ports.Handshake.None
            Try
                MySer.ReceivedBytesThreshold = 1
            Catch ex As NotImplementedException
                ' Mono does not implement it; 1 is the default.
            End Try
            MySer.ReadTimeout = 1000
            MySer.WriteTimeout = 1000

            MySer.PortName = "COM" & PortNumber
            MySer.Open()
            ' Polling starts only after a successful Open; the tick switches itself off once the
            ' port is closed.
            Ascolto.Enabled = True
            MyLocalSettings.Logger.WriteLog("SERIALE OPEN [" & PortNumber & "]: " & MySer.IsOpen & " BaudRate:[" & baudrate & "]")
            Return MySer.IsOpen
        Catch ex As Exception
            RaiseEvent OnReadComplete("Errore nell'apertura della porta", "")
            Dim ErrClass As New md_clsErrore("PortaSeriale", "Porta Seriale [COM" & PortNumber & "] errore apertura: periferica non collegata o porta non corretta", True, Err)
            ErrClass = Nothing
        End Try
    End Function

    Private Sub MySer_DataReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles MySer.DataReceived
        ' ReadContatori collects its reply itself; the scanner's code comes in here.
        If CurProcedura <> "RXSCANNER" Then Exit Sub
        DataReceived &= MySer.ReadExisting()
        RaiseEvent OnReadComplete(LastError, DataReceived)
    End Sub

    ' Mono never raises SerialPort.DataReceived, so an open port is polled for it.
    Private WithEvents Ascolto As New System.Windows.Forms.Timer With {.Interval = 100}
    ''' <summary>
    ''' A Windows Forms timer, so it ticks on the UI thread every 100 ms and feeds waiting bytes to
    ''' the same handler the port event uses.
    ''' </summary>
    Private Sub Ascolto_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Ascolto.Tick
        Ascolto.Enabled = MySer.IsOpen
        If MySer.IsOpen AndAlso MySer.BytesToRead > 0 Then MySer_DataReceived(MySer, Nothing)
    End Sub

    Private Sub MySer_ErrorReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialErrorReceivedEventArgs) Handles MySer.ErrorReceived
        MyLocalSettings.Logger.WriteLog("SERIALE: ERR " & e.EventType.ToString)
        RaiseEvent OnReadComplete("Errore sulla porta seriale", "")
        Dim ErrClass As New md_clsErrore("PortaSeriale", "Porta Seriale [COM" & PortNumber & "] errore trasmissione " & CurProcedura & " " & e.EventType.ToString, True, Err)
        ErrClass = Nothing

    End Sub


    ''' <summary>
    ''' Opens at 9600 and switches to scanner mode; the data then arrives later through
    ''' OnReadComplete, not through this return value.
    ''' </summary>
    Public Function ReadScanner() As Boolean
        If Not InitSer(9600) Then
            Return False
        End If
        CurProcedura = "RXSCANNER"
        LastError = ""
        Return True

    End Function


    ''' <summary>
    ''' Blocking exchange at 19200: sends Cmd, collects bytes until the line goes quiet, stores them
    ''' in DataReceived and sends an acknowledgement, showing progress in MyControl.Text while
    ''' DoEvents keeps the form responsive.
    ''' </summary>
    Public Function ReadContatori(ByVal Cmd As String, ByRef MyControl As System.Windows.Forms.Control) As Boolean
        LastError = ""
        If Not InitSer(19200) Then
            LastError = "Errore nella apertura della porta seriale"
            Return False
        End If
        MyControl.Text = "OK - Apertura porta"
        System.Windows.Forms.Application.DoEvents()
        CurProcedura = "RXAWP"
        Dim Contextr As Integer = 0
        Dim TextR As New StringBuilder
        Dim CurTextR As String = ""
        'Scrive la Comandio
        MySer.DiscardInBuffer()
        MySer.DiscardOutBuffer()
        Sleep(10)
        MyLocalSettings.Logger.WriteLog("SERIALE: TX " & Cmd)
        Try
            MyControl.Text = "OK - Inviata Richiesta"
            System.Windows.Forms.Application.DoEvents()
            MySer.Write(Cmd)
        Catch ex As Exception
            LastError = "Errore nella trasmissione della richiesta"
            MyLocalSettings.Logger.WriteLog("SERIALE: TX Errore" & Err.Description)
            Return False
        End Try
        MyLocalSettings.Logger.WriteLog("SERIALE: RX Start")
        Sleep(25)
        ' Contextr counts idle time in 10 ms steps and resets whenever bytes arrive, so the loop
        ' ends after about 350 quiet passes; a 40-byte reply followed by silence is accepted,
        ' while fewer than 10 bytes fails as a time-out.
        Do
            While MySer.BytesToRead > 0
                CurTextR = Chr(MySer.ReadChar())
                Contextr = 0
                TextR.Append(CurTextR)
            End While
            Sleep(10)
            Contextr = Contextr + 10
            MyControl.Text = "OK - Ricevo Risposta (" & TextR.Length & ")"
            System.Windows.Forms.Application.DoEvents()

            'Aspetto 3 Secondi
            If Contextr > 3500 Then
                If TextR.Length < 10 Then
                    MyLocalSettings.Logger.WriteLog("SERIALE: RX EMPTY " & TextR.ToString)
                    LastError = "Errore nella lettura (time out)"
                    Return False
                Else
                    Exit Do
                End If
            End If
        Loop
        MyLocalSettings.Logger.WriteLog("SERIALE: RX [" & TextR.ToString & "]")
        DataReceived = TextR.ToString
        Sleep(10)
        Try
            ' Fixed acknowledgement, sent only after a reply of at least 10 bytes has been stored.
            MySer.Write("150~000c~113")
        Catch ex As Exception
            LastError = "Errore nell'invio della conferma"
            MyLocalSettings.Logger.WriteLog("SERIALE: TX Errore Conferma" & Err.Description)
            Return False
        End Try


        Return True
    End Function

    ''' <summary>
    ''' Writes on the port as it was last opened and does not call InitSer, so a prior open is
    ''' required; WriteLine appends the port's NewLine.
    ''' </summary>
    Public Function PrintLine(ByVal Line As String) As Boolean
        Try
            MySer.WriteLine(Line)
            Return True

        Catch ex As Exception

            Dim ErrClass As New md_clsErrore("PrintSeriale", "Porta Seriale [COM" & PortNumber & "] errore scrittura " & Err.Description, True, Err)
            ErrClass = Nothing
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Opens at 9600, splits Cmd on CRLF and writes each piece as its own line; the 101 DoEvents
    ''' calls after each line pump UI messages between writes.
    ''' </summary>
    Public Function Print(ByVal Cmd As String, ByVal PrintProgress As [Delegate]) As Boolean
        Try
            'Scrive la Comandio
            If Not Me.InitSer(9600) Then
                Return False
            End If

            CurProcedura = "SDPRINT"

            Dim SingleCmd() As String = Split(Cmd, vbCrLf)

            For I As Integer = 0 To SingleCmd.Length - 1
                MySer.WriteLine(SingleCmd(I))
                For II As Integer = 0 To 100
                    System.Windows.Forms.Application.DoEvents()
                Next
                RaiseEvent OnPrintProgress(I, SingleCmd.Length)
            Next

            Return True
        Catch ex As Exception
            Dim ErrClass As New md_clsErrore("PrintSeriale", "Porta Seriale [COM" & PortNumber & "] errore scrittura " & Err.Description, True, Err)
            ErrClass = Nothing
        End Try

    End Function




End Class
