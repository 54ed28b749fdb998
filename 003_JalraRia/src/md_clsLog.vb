''' <summary>
''' Writes two kinds of output. WriteLog and WriteLogDebug append plain text lines to fileName when
''' Active is set. Trace appends XML records built by md_clsLogItem to fileTrace when TraceOn is set
''' and fileTrace is not empty. Each call records its outcome in LastError, and LogOk turns that
''' into a status string. Each md_clsLogItem serialises itself as one LG element, including an MD5
''' checksum of its main fields.
''' </summary>
Public Class md_clsLog

    Public fileName As String = ""
    Public fileTrace As String = ""
    Public Active As Boolean
    Public TraceOn As Boolean
    Public LastError As String

    ''' <summary>
    ''' When tracing is off or fileTrace is empty, nothing is written and LastError is left as it
    ''' was. Each record is appended as one LG element followed by CRLF, so the trace file is a
    ''' series of fragments rather than a document with a single root.
    ''' </summary>
    Sub Trace(ByVal Riferimento As String, ByVal Azione As String, ByVal Tipo As String, Optional ByVal Progressivo As Long = 0, Optional ByVal ValoreAttuale As String = "", Optional ByVal ValorePrecedente As String = "")

        Try
            If TraceOn And fileTrace <> "" Then
                Dim Log As New md_clsLogItem

                Log.Azione = Azione
                Log.Tipo = Tipo
                Log.Riferimento = Riferimento
                Log.ValoreAttuale = ValoreAttuale
                Log.ValorePrecedente = ValorePrecedente
                Log.Progressivo = Progressivo
                Using w As IO.StreamWriter = IO.File.AppendText(fileTrace)
                    w.Write(Log.ToXml)
                End Using
                LastError = ""
            End If

        Catch ex As Exception
            ' A failed write is recorded in LastError only, with no message shown.
            LastError = Err.Description
        End Try


    End Sub

    ''' <summary>
    ''' Clears LastError even when logging is inactive. A failure shows a message box and keeps its
    ''' description in LastError.
    ''' </summary>
    Sub WriteLog(ByVal LogMessage As String)
        Try
            If Active Then
                Using w As IO.StreamWriter = IO.File.AppendText(fileName)
                    Log(LogMessage, w)
                End Using
            End If
            LastError = ""

        Catch e As Exception
            MsgBox("Errore log " & Err.Description)
            LastError = Err.Description
        End Try
    End Sub
    ''' <summary>
    ''' Same body as WriteLog; only the error message differs.
    ''' </summary>
    Sub WriteLogDebug(ByVal LogMessage As String)
        Try
            If Active Then
                Using w As IO.StreamWriter = IO.File.AppendText(fileName)
                    Log(LogMessage, w)
                End Using
            End If
            LastError = ""

        Catch e As Exception
            MsgBox("roore log")
            LastError = Err.Description
        End Try
    End Sub

    ''' <summary>
    ''' Returns "SI" after a successful call, or "NO - " followed by the stored error.
    ''' </summary>
    Function LogOk() As String
        If LastError = "" Then
            Return "SI"
        Else
            Return "NO - " & LastError
        End If
    End Function

    ''' <summary>
    ''' Each line holds the build version from the resources, a timestamp, a tab and the message.
    ''' </summary>
    Private Sub Log(ByVal logMessage As String, ByVal w As IO.TextWriter)
        ' Write the string to the file.
        w.Write("b." & My.Resources.Versione & " - ")
        w.Write(Format(Date.Now(), "yyyMMdd HH:mm:ss"))
        w.WriteLine(vbTab & logMessage)
    End Sub

End Class

Public Class md_clsLogItem
    ''' <summary>
    ''' Captured when the item is created, so the time recorded is when it was built, not when it
    ''' was written.
    ''' </summary>
    Public DataOra As String = Format(Date.Now(), "yyyyMMddHHmm")
    Public Riferimento As String
    Public Azione As String
    Public ValoreAttuale, ValorePrecedente As String
    Public Progressivo As Long
    Public Tipo As String
    Public Latidudine, Longitudine As Single

    ''' <summary>
    ''' Azione and Riferimento are trimmed in the output, while CheckSum hashes the untrimmed
    ''' values, so recomputing the hash from the written text matches only when they had no
    ''' surrounding spaces.
    ''' </summary>
    Public ReadOnly Property ToXml() As String
        Get
            Dim sOut As String
            sOut = ""
            sOut += "<LG>"
            sOut += XMLTagNoReturn("D", DataOra)
            sOut += XMLTagNoReturn("A", Trim(Azione), True)
            sOut += XMLTagNoReturn("R", Trim(Riferimento), True)
            sOut += XMLTagNoReturn("T", Tipo)
            sOut += XMLTagNoReturn("VA", ValoreAttuale, True)
            sOut += XMLTagNoReturn("VP", ValorePrecedente, True)
            sOut += XMLTagNoReturn("PR", Progressivo)
            sOut += XMLTagNoReturn("LA", Latidudine)
            sOut += XMLTagNoReturn("LO", Longitudine)
            sOut += XMLTagNoReturn("CH", CheckSum, True)

            sOut += "</LG>" & vbCrLf
            Return sOut
        End Get

    End Property

    Public ReadOnly Property CheckSum() As String
        Get
            ' Riferimento follows DataOra with no separator. Progressivo and the coordinates are
            ' not hashed, so changing them leaves the checksum unchanged.
            Dim DataToProcess As String = DataOra & Riferimento & "_" & Tipo & "_" & Azione & "_" & ValoreAttuale & "_" & ValorePrecedente
            ' Create a new instance of the MD5 object.
            Using md5Hasher As System.Security.Cryptography.MD5 = System.Security.Cryptography.MD5.Create()

                ' Hash the data and convert the output of the hash to a long,
                ' hexadecimal-formatted string.
                Dim hashedDataStr As String = GetMd5Hash(md5Hasher, DataToProcess)
                Return hashedDataStr
            End Using
        End Get
    End Property

    ''' <summary>
    ''' Hashes the UTF-8 bytes of the input. Each of the 16 digest bytes becomes two lowercase hex
    ''' digits, giving a 32-character string.
    ''' </summary>
    Public Shared Function GetMd5Hash(ByVal md5Hash As System.Security.Cryptography.MD5, ByVal input As String) As String

        ' Convert the input string to a byte array and compute the hash.
        Dim data As Byte() = md5Hash.ComputeHash(System.Text.Encoding.UTF8.GetBytes(input))

        ' Create a new Stringbuilder to collect the bytes and create a String.
        Dim sBuilder As New System.Text.StringBuilder()

        ' Loop through each byte in the has array, format each one as a 
        ' hexadecimal string, and append it to the Stringbuilder.
        Dim i As Integer
        For i = 0 To data.Length - 1
            sBuilder.Append(data(i).ToString("x2"))
        Next i

        ' Return the hexadecimal string to the calling method.
        Return sBuilder.ToString()

    End Function
End Class
