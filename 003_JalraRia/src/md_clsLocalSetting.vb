''' <summary>
''' Holds the device settings in public fields. loadFileIni reads them from an XML file with a CFG
''' root, and saveFileIni rewrites that file under the same tag names. The progressive and receipt
''' counters are also mirrored in the registry under CurrentUser. Each getNext call takes the larger
''' of the registry and file values, increments it, and saves both. UpdateDataStart and
''' UpdateDataEnd keep the work start and end times as yyyyMMddHHmm text and replace them when the
''' day changes.
''' </summary>
Public Class md_clsLocalSetting
    Public Code, Stampante, LettoreQR As String
    Public Counter, Scontrino, FirstProgressivo, LastProgressivo, SelectedGiro, CurEsattore, CurTecnico, CurAutomezzo As Long
    Public PortaPrn, PortaScan, PortaContadividi, PortaLetture, NumMinimoLista As Integer
    Public Seriale As String = "0001AD_"
    Public UseSortByGiro, AutoShowNumKeyBoards, EnableMoneyGateSearch, LogAttivo, StampaSoloIncassati As Byte
    Public KmStart, KmEnd, WorkStartDate, WorkEndDate, LastSincro, TemaColori As String
    Public FileName, DefAutomezzo, DefEsattore, DefGateway, CodiceCliente As String
    Public Logger As New md_clsLog
    Public SessionCode, CurEsattoreNome As String
    Public AccessiPending As Integer

    ''' <summary>
    ''' Stores FileName before checking that the file exists, so a later saveFileIni creates the
    ''' file even when none was there. A missing file leaves every field at its default. A failure
    ''' while reading shows a message box, and the fields read before the failure keep their new
    ''' values.
    ''' </summary>
    Sub loadFileIni(ByVal sFileName As String)
        Dim xmlNode As Xml.XmlNode
        Dim xmlDoc As Xml.XmlDocument

        FileName = sFileName
        LettoreQR = "Integrato"
        Try
            If Not IO.File.Exists(FileName) Then
                Return
            End If
            xmlDoc = New Xml.XmlDocument()
            xmlDoc.Load(sFileName)
            ' Every value below is read from a child of the CFG root, using the same tag names
            ' that saveFileIni writes.
            xmlNode = xmlDoc.SelectSingleNode("CFG")

            Code = XMLGetValue(xmlNode, "CODE")
            Counter = XMLGetValueNum(xmlNode, "COUNTER")
            Scontrino = XMLGetValueNum(xmlNode, "COUNTERPRINT")
            Stampante = XMLGetValue(xmlNode, "PRINTER")
            PortaPrn = XMLGetValueNum(xmlNode, "PORTPRN")
            PortaScan = XMLGetValueNum(xmlNode, "PORTSCAN")
            PortaLetture = XMLGetValueNum(xmlNode, "PORTLETT")
            PortaContadividi = XMLGetValueNum(xmlNode, "PORTCONT")
            UseSortByGiro = XMLGetValueNum(xmlNode, "USESORTGIRO")
            Seriale = XMLGetValue(xmlNode, "SERIALE")
            DefGateway = XMLGetValue(xmlNode, "DEFGAT")
            DefEsattore = XMLGetValue(xmlNode, "DEFESA")
            DefAutomezzo = XMLGetValue(xmlNode, "DEFAUTO")
            KmStart = XMLGetValueNum(xmlNode, "KMSTART")
            KmEnd = XMLGetValueNum(xmlNode, "KMEND")
            NumMinimoLista = XMLGetValueNum(xmlNode, "NUMMIN")
            EnableMoneyGateSearch = XMLGetValueNum(xmlNode, "ENMONGA")
            LastSincro = XMLGetValue(xmlNode, "LASTSINCRO")
            TemaColori = XMLGetValue(xmlNode, "TEMA")
            LettoreQR = XMLGetValue(xmlNode, "LETTORE")
            CodiceCliente = XMLGetValue(xmlNode, "CODCLI")
            AccessiPending = XMLGetValueNum(xmlNode, "ACCPEN")
            AutoShowNumKeyBoards = XMLGetValueNum(xmlNode, "AUTOK")
            WorkStartDate = XMLGetValue(xmlNode, "WSTART")
            WorkEndDate = XMLGetValue(xmlNode, "WEND")
            StampaSoloIncassati = XMLGetValueNum(xmlNode, "STAMPAINCASSATI")
            CurTecnico = XMLGetValueNum(xmlNode, "TECNICODEFA")
            LogAttivo = XMLGetValueNum(xmlNode, "LOG")
            ' Any nonzero LOG value turns the logger on, and zero turns it off.
            Logger.Active = LogAttivo <> 0
            ' An empty LETTORE tag falls back to the same default that was set before the file was
            ' read.
            If LettoreQR = "" Then
                LettoreQR = "Integrato"
            End If
        Catch ex As Exception
            MsgBox("Errore sul file di configurazione " & vbCrLf & Err.Description)
        End Try

    End Sub
    ''' <summary>
    ''' Rewrites the whole file from the current fields, so any tag added here must also be read in
    ''' loadFileIni. If loadFileIni was never called, FileName is empty, and the method only writes
    ''' a log line and returns.
    ''' </summary>
    Sub saveFileIni()
        If FileName = "" Then
            Logger.WriteLog("ERRORE - Nome file INI mancante [" & Counter & "]")
            Return
        End If
        Dim xmlwritersettings As System.Xml.XmlWriterSettings = New Xml.XmlWriterSettings()
        xmlwritersettings.Indent = True
        xmlwritersettings.IndentChars = " "
        ' XmlWriter.Create replaces any existing file, and the numeric fields are written as their
        ' text form.
        Using xmlwriter As Xml.XmlWriter = Xml.XmlWriter.Create(FileName, xmlwritersettings)
            xmlwriter.WriteStartDocument()
            xmlwriter.WriteStartElement("CFG")
            xmlwriter.WriteElementString("CODE", Code)
            xmlwriter.WriteElementString("COUNTER", Counter)
            xmlwriter.WriteElementString("COUNTERPRINT", Scontrino)
            xmlwriter.WriteElementString("PRINTER", Stampante)
            xmlwriter.WriteElementString("PORTPRN", PortaPrn)
            xmlwriter.WriteElementString("PORTSCAN", PortaScan)
            xmlwriter.WriteElementString("PORTLETT", PortaLetture)
            xmlwriter.WriteElementString("PORTCONT", PortaContadividi)
            xmlwriter.WriteElementString("USESORTGIRO", UseSortByGiro)
            xmlwriter.WriteElementString("SERIALE", Seriale)
            xmlwriter.WriteElementString("DEFGAT", DefGateway)
            xmlwriter.WriteElementString("DEFESA", DefEsattore)
            xmlwriter.WriteElementString("DEFAUTO", DefAutomezzo)
            xmlwriter.WriteElementString("KMSTART", KmStart)
            xmlwriter.WriteElementString("KMEND", KmEnd)
            xmlwriter.WriteElementString("NUMMIN", NumMinimoLista)
            xmlwriter.WriteElementString("ENMONGA", EnableMoneyGateSearch)
            xmlwriter.WriteElementString("LASTSINCRO", LastSincro)
            xmlwriter.WriteElementString("TEMA", TemaColori)
            xmlwriter.WriteElementString("AUTOK", AutoShowNumKeyBoards)
            xmlwriter.WriteElementString("LETTORE", LettoreQR)
            xmlwriter.WriteElementString("LOG", LogAttivo)
            xmlwriter.WriteElementString("CODCLI", CodiceCliente)
            xmlwriter.WriteElementString("ACCPEN", AccessiPending)
            xmlwriter.WriteElementString("WSTART", WorkStartDate)
            xmlwriter.WriteElementString("WEND", WorkEndDate)
            xmlwriter.WriteElementString("STAMPAINCASSATI", StampaSoloIncassati)
            xmlwriter.WriteElementString("TECNICODEFA", CurTecnico)

            xmlwriter.WriteEndElement()
            xmlwriter.WriteEndDocument()
        End Using
    End Sub
    ''' <summary>
    ''' Reconciles Counter with the copy kept in the registry. A missing key or value throws, the
    ''' exception is swallowed, and the registry copy then counts as 0. Counter is raised to the
    ''' larger of the two values, and Counter + 1 is stored, which is the number getNextProgessivo
    ''' is about to issue. For example, file 41 and registry 45 give Counter 45 and registry 46, and
    ''' the caller then returns 46, so resetting the file does not reuse numbers.
    ''' </summary>
    Private Sub updateCounter()
        Dim registro As Microsoft.Win32.RegistryKey
        Dim vecchio As Long

        Try
            registro = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("SOFTWARE\\MD\\Settings")
            vecchio = Val(registro.GetValue("Counter").ToString)
        Catch ex As System.Exception

        Finally
            If registro IsNot Nothing Then registro.Close()
        End Try
        If vecchio > Counter Then
            Counter = vecchio
        End If
        ' CreateSubKey opens the key for writing, or creates it on first use.
        registro = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("SOFTWARE\\MD\\Settings")
        registro.SetValue("Counter", Counter + 1)
        registro.Close()
    End Sub
    ''' <summary>
    ''' Same reconciliation as updateCounter, applied to the receipt number under the registry value
    ''' Scontrino.
    ''' </summary>
    Private Sub updateScontrino()
        Dim registro As Microsoft.Win32.RegistryKey
        Dim vecchio As Long

        Try
            registro = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("SOFTWARE\\MD\\Settings")
            vecchio = Val(registro.GetValue("Scontrino").ToString)
        Catch ex As System.Exception

        Finally
            If registro IsNot Nothing Then registro.Close()
        End Try
        If vecchio > Scontrino Then
            Scontrino = vecchio
        End If
        registro = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("SOFTWARE\\MD\\Settings")
        registro.SetValue("Scontrino", Scontrino + 1)
        registro.Close()
    End Sub
    ''' <summary>
    ''' Issues numbers only when IsRegistered is true; otherwise it shows a message and returns 0.
    ''' The steps run in order: reconcile with the registry, increment, then save the file, so both
    ''' stores hold the number returned. FirstProgressivo is set once, while it is still 0, and
    ''' LastProgressivo follows every call, so together they give the range issued since startup.
    ''' </summary>
    Function getNextProgessivo() As Long
        If IsRegistered Then
            updateCounter()
            Counter += 1
            saveFileIni()
            If FirstProgressivo = 0 Then
                FirstProgressivo = Counter
            End If
            LastProgressivo = Counter
            Return Counter
        Else
            MsgBox("La versione non è registrata! I dati non saranno salvati.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
            Return 0
        End If

    End Function
    ''' <summary>
    ''' Same sequence as getNextProgessivo, but with no registration check and no range tracking.
    ''' </summary>
    Function getNextScontrino() As Long
        updateScontrino()
        Scontrino += 1
        saveFileIni()
        Return Scontrino

    End Function

    Sub UpdateDataStart()
        If WorkStartDate = "" Then
            WorkStartDate = Format(DateTime.Now, "yyyyMMddHHmm")
        End If
        ' Compares only the yyyyMMdd part, so the start time of the first call of the day is kept.
        ' A value left over from an earlier day is replaced with the current time.
        If Mid(WorkStartDate, 1, 8) <> Mid(Format(DateTime.Now, "yyyyMMddHHmm"), 1, 8) Then
            WorkStartDate = Format(DateTime.Now, "yyyyMMddHHmm")
        End If

    End Sub
    Sub UpdateDataEnd()
        If WorkEndDate = "" Then
            WorkEndDate = Format(DateTime.Now, "yyyyMMddHHmm")
        End If
        ' Like UpdateDataStart, this keeps the first end time stamped each day, not the latest
        ' one.
        If Mid(WorkEndDate, 1, 8) <> Mid(Format(DateTime.Now, "yyyyMMddHHmm"), 1, 8) Then
            WorkEndDate = Format(DateTime.Now, "yyyyMMddHHmm")
        End If

    End Sub
End Class
