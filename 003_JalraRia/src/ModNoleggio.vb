Imports System.Text
Module ModNoleggio
    Public Tema As New VisualTheme
    Public MyLocalSettings As New md_clsLocalSetting   'Oggetto contenente la configurazione e la mappa del sito
    Public MyParameters As New md_clsParameters 'Oggetto contenente i parametri dell applicazione (ambienti , utenti ecc..)
    Public MyJobLocali As New md_colLocali 'Contiene tutti i dati da scaricare dalla sede
    Public MyJobGuasti As New md_colGuasti 'Contiene tutti i dati da scaricare dalla sede
    Public MyJobTodo As New md_colToDo 'Contiene tutti i dati da scaricare dalla sede
    Public MyJobMove As New md_colSpostamenti 'Contiene tutti i dati da scaricare dalla sede
    Public MyJobAttivita As New md_colAttivita 'Contiene tutti i dati da scaricare dalla sede
    Public MyJobMovimenti As New md_colMovimenti 'Contiene tutti i dati da scaricare dalla sede
    Public MyJobQrCode As New md_colQrCodes 'Contiene tutti i dati creati dbase
    Public MyJobLetture As New md_colLetture 'Contiene tutti i dati creati dbase
    Public MyJobRicambiMove As New md_colRicambioMovimenti 'Contiene tutti i dati creati dbase
    Public MyJobSacchi As New md_colSacchi 'Contiene tutti i dati da scaricare dalla sede
    Public GenFileManager As New md_clsFileManager 'Oggetto che gestisce tutta la gestione dei file temporanei
    Public MyLocaliLst As New md_colLocaliList 'Oggetto contenete la lista dei locali (usato in finestra di ricerca)
    Public MyMessage As New md_colMessaggi 'Contiene i messaggi di richiesta inserimento
    Public IsRegistered As Boolean 'Tiene traccia dello stato permanete della licenza
    Public isExpired As Boolean
    Public isPending As Boolean
    Public ExpireMessage As String
    Public StringaConfigurazione As String
    Public AutorizzazioniOperative As String
    Public Const GlbFormatoDataOra As String = "yyyyMMddHHmm"
    Public SeparatoreDecimale As String           ' separatore decimale
    Public SeparatoreMigliaia As String         'separatore delle migliaia
    Public ZoomFactor As Single = 1

    Public Sub CheckSpace()
        Dim MyFreeSpace As Long
        Const MyPath As String = "\"

        ' Free space in whole megabytes: bytes / 1048576, rounded to 2 places, then CLng rounds
        ' again. For example, 1.6 MB becomes 2 and passes the check.
        MyFreeSpace = CLng(Math.Round(DiskSpace.GetDiskFreeSpace(MyPath).FreeBytesAvailable / (1024 * 1024), 2))
        MyLocalSettings.Logger.WriteLog("Spazio su disco: [" & MyFreeSpace & "]")
        If MyFreeSpace < 2 Then
            ' Below 2 MB, old logs, recovery files and backup zips are pruned. Recovery files get
            ' a different third argument than logs and backups.
            GenFileManager.DeleteFilesOld(GenFileManager.AppPath & "\stuff\log", "txt", 2)
            GenFileManager.DeleteFilesOld(GenFileManager.AppPath & "\stuff\recovery", "lbk", 1)
            GenFileManager.DeleteFilesOld(GenFileManager.AppPath & "\stuff\backup", "zip", 2)
            ' Space is measured again after pruning, so the warning appears only if cleanup did
            ' not bring it back to 2 MB.
            MyFreeSpace = CLng(Math.Round(DiskSpace.GetDiskFreeSpace(MyPath).FreeBytesAvailable / (1024 * 1024), 2))
            If MyFreeSpace < 2 Then MsgBox("Attenzione liberare spazio sul device, ci potrebbero essere delle perdite di dati", MsgBoxStyle.Critical)
        End If
    End Sub


    Public Sub Main()
        ' The folders must exist before the logger is pointed at \stuff\log, and before any work,
        ' print or backup file is written.
        GenFileManager.CheckPath("\stuff")
        GenFileManager.CheckPath("\stuff\data")
        GenFileManager.CheckPath("\stuff\in")
        GenFileManager.CheckPath("\stuff\backup")
        GenFileManager.CheckPath("\stuff\recovery")
        GenFileManager.CheckPath("\stuff\print")
        GenFileManager.CheckPath("\stuff\spool")
        GenFileManager.CheckPath("\stuff\log")
        MyLocalSettings.Logger.Active = True
        MyLocalSettings.Logger.TraceOn = True
        ' The file name is "Log" plus yyyyMMdd, so there is one log file per calendar day.
        MyLocalSettings.Logger.fileName = GenFileManager.AppPath & "\stuff\log\Log" & Format(Now, "yyyyMMdd") & ".txt"
        MyLocalSettings.Logger.WriteLog("*) Avvio Programma")

        MyLocalSettings.loadFileIni(GenFileManager.PathIniFile)
        ' Set again after loadFileIni, so logging is on from here whatever loading the settings
        ' did.
        MyLocalSettings.Logger.Active = True
        ' These separators are read once at startup. MAIN_GetNumber and XMLGetValueNum depend on
        ' them, so they must be set before any parsing.
        SeparatoreDecimale = System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator
        SeparatoreMigliaia = System.Globalization.NumberFormatInfo.CurrentInfo.NumberGroupSeparator

        ' This only warns and startup goes on. Number helpers assume "." for thousands and "," for
        ' decimals.
        If System.Globalization.CultureInfo.CurrentCulture.EnglishName <> "Italian (Italy)" Then MsgBox("Attenzione impostare la lingua su italiano, adesso è " & System.Globalization.CultureInfo.CurrentCulture.EnglishName)

        Dim fMain As New fMain
        MyLocalSettings.Logger.WriteLog("Avvio main form")
        Try
            Application.Run(fMain)
        Catch ex As ObjectDisposedException
            ' Mono's Application.Run throws when DoExit closed the maximized main form during its Load.
        End Try
    End Sub

    Public Function MAIN_ByteToString(ByVal bValue As Byte) As Object
        ' Any nonzero byte gives "SI".
        If bValue Then
            MAIN_ByteToString = "SI"
        Else
            MAIN_ByteToString = "NO"
        End If

    End Function

    ''' <summary>
    ''' Uses the current culture. Under Italian settings, 1234.5 gives "1.234,50".
    ''' </summary>
    Public Function MAIN_Format(ByVal myImporto As Double) As String
        MAIN_Format = Format(myImporto, "###,##0.00")
    End Function

    ''' <summary>
    ''' Input must be Italian-formatted. Every "." is dropped as a thousands mark and "," becomes
    ''' the local decimal separator, so "1.234,50" gives 1234.5. Empty or non-numeric text gives 0.
    ''' </summary>
    Public Function MAIN_GetNumber(ByVal strFormattata As String) As Double
        Dim strValue As String

        strValue = Replace(strFormattata, ".", "")
        strValue = Replace(strValue, ",", SeparatoreDecimale)

        If IsNumeric(strValue) Then
            MAIN_GetNumber = CDbl(strValue)
        Else
            MAIN_GetNumber = 0
        End If
    End Function
    Public Function MAIN_GetAutorizzazione(ByVal strParam As String) As Byte
        ' True only if the string holds "name:1|". Text comparison ignores case.
        If InStr(AutorizzazioniOperative, "" & strParam & ":1|", CompareMethod.Text) > 0 Then MAIN_GetAutorizzazione = 1 Else MAIN_GetAutorizzazione = 0
    End Function
    Public Function MAIN_GetSetting(ByVal strParam As String) As Byte
        ' The name must sit between two "|". For the first and last entries to match, the string
        ' must begin and end with "|".
        If InStr(StringaConfigurazione, "|" & strParam & "|", CompareMethod.Text) > 0 Then MAIN_GetSetting = 1 Else MAIN_GetSetting = 0
    End Function
    Public Function MAIN_FormatData(ByVal mValue As String) As String
        Try
            ' Input is yyyyMMdd... and the output is dd/MM/yyyy. A Nothing input makes Length
            ' throw, and the Catch turns it into "-".
            If mValue.Length > 4 Then
                Return Mid(mValue, 7, 2) & "/" & Mid(mValue, 5, 2) & "/" & Mid(mValue, 1, 4)
            Else
                Return "-"
            End If
        Catch ex As Exception
            Return "-"
        End Try

    End Function


    Public Function MAIN_FormatDataShort(ByVal mValue As String) As String
        Dim xData As String

        ' Needs more than 8 characters, so a bare yyyyMMdd gives "-". The output is day plus the
        ' current culture's short month name.
        If Len(mValue) > 8 Then
            xData = Mid(mValue, 7, 2) & "/" & Mid(mValue, 5, 2) & "/" & Mid(mValue, 1, 4)
            If IsDate(xData) Then
                Return Format(CDate(xData), "dd MMM")
            Else
                Return "-"
            End If
        Else
            Return "-"
        End If
    End Function

    Public Function MAIN_FormatDataOra(ByVal mValue As String) As String
        ' Expects GlbFormatoDataOra (yyyyMMddHHmm) and gives dd/MM/yyyy HH:mm.
        If Len(mValue) > 8 Then
            MAIN_FormatDataOra = Mid(mValue, 7, 2) & "/" & Mid(mValue, 5, 2) & "/" & Mid(mValue, 1, 4) & " " & Mid(mValue, 9, 2) & ":" & Mid(mValue, 11, 2)
        Else
            MAIN_FormatDataOra = "-"
        End If
    End Function

    Public Function XMLGetValue(ByRef MyXml As System.Xml.XmlNode, ByVal Path As String) As String
        'Return a XML value as string
        Try
            ' A missing node gives "". Errors such as a bad XPath are logged through md_clsErrore
            ' and also give "".
            If MyXml.SelectSingleNode(Path) IsNot Nothing Then
                Return MyXml.SelectSingleNode(Path).InnerText
            Else
                Return ""
            End If
        Catch ex As Exception
            Dim MyErr As New md_clsErrore("XmlGetValue", "Errore nel campo (STR) " & Path, False, Err)
            MyErr = Nothing
            Return ""
        End Try
    End Function
    Public Function XMLGetValueNum(ByRef MyXml As System.Xml.XmlNode, ByVal Path As String) As Double
        Dim rtValue As String = ""
        'Return a XML value as numeric
        Try
            If MyXml.SelectSingleNode(Path) IsNot Nothing Then
                rtValue = MyXml.SelectSingleNode(Path).InnerText
                ' Val always reads "." as the decimal point, so the local separator is swapped
                ' first. For example, "12,5" becomes "12.5", which gives 12.5. The result is
                ' rounded to 2 places, and a missing node gives 0.
                Return Math.Round(Val(Replace(rtValue, SeparatoreDecimale, ".")), 2)
            Else
                Return 0
            End If
        Catch ex As Exception
            Dim MyErr As New md_clsErrore("XmlGetValueNum", "Errore nel campo (NUM) " & Path, False, Err)
            MyErr = Nothing
            Return 0
        End Try
    End Function


    Public Function XMLTag(ByVal TagName As String, ByVal TagValue As String, ByVal IsString As Boolean) As String
        Dim rtString As String

        ' Each element is indented by a tab and ends with CRLF, so there is one element per line.
        rtString = vbTab & "<" & TagName & ">"
        If IsString Then
            rtString = rtString & XMLEncode(TagValue)
        Else
            ' With IsString False the value goes in unescaped, so it must already be valid XML
            ' text, such as a number or nested tags.
            rtString = rtString & TagValue
        End If
        rtString = rtString & "</" & TagName & ">" & vbCrLf
        Return rtString
    End Function

    Public Function XMLTagNoReturn(ByVal TagName As String, ByVal TagValue As String, Optional ByVal IsString As Boolean = False) As String
        Dim rtString As String

        rtString = "<" & TagName & ">"
        If IsString Then
            rtString = rtString & XMLEncode(TagValue)
        Else
            rtString = rtString & TagValue
        End If
        rtString = rtString & "</" & TagName & ">"
        Return rtString
    End Function


    Public Function XMLEncode(ByVal sString As String) As String
        'this function converts all special characters
        'Such as accented letters, copyright signs, etc to the
        'equivelant XML entities for those characters
        Dim i As Integer
        Dim sRet As String

        sRet = ""

        ' "&" must be replaced first, or the "&" of the entities added below would be encoded
        ' again.
        sString = Replace(sString, "&", "&amp;")
        sString = Replace(sString, ">", "&gt;")
        sString = Replace(sString, "<", "&lt;")
        sString = Replace(sString, """", "&quot;")
        ' You can add other elements to the string if required - * < > & " '

        For i = 1 To Len(sString)
            'Examine each character. If there is a character with ascii
            'code greater than 127, then replace it with an HTML entity
            'to at least make sure that the XML file is written out
            'correctly.
            'Please note that this routine will convert all ascii characters
            'above 127 to  &#ascii code; For example, trade sign(TM)
            'will be saved in the XML file as "&#8482;"

            'Ascii code below 31, are control characters
            If Asc(Mid(sString, i, 1)) > 31 Then
                ' Entities use the Unicode code point from AscW. Control characters up to 31,
                ' including tab, CR and LF, are dropped, not encoded.
                If AscW(Mid(sString, i, 1)) > 127 Then
                    sRet = sRet & "&#" & AscW(Mid(sString, i, 1)) & ";"
                Else
                    sRet = sRet & Mid(sString, i, 1)
                End If
            Else
                'control characters are dropped
            End If
        Next
        XMLEncode = sRet
    End Function


    Public Sub StartLiveUpdate()
        Dim ApplicationPath As String
        Dim MyCommand As String
        Dim ErrorNumber As Integer
        Dim ErrorString As String

        ApplicationPath = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
        MyCommand = System.IO.Path.Combine(ApplicationPath, "PalmLiveUpdate.exe")
        Dim proc As System.Diagnostics.Process
        On Error Resume Next
        ' On Error captures a failed Process.Start so the message can be shown. The app exits only
        ' when the launch raised no error.
        proc = System.Diagnostics.Process.Start(MyCommand, "")
        ErrorNumber = Err.Number
        ErrorString = Err.Description
        On Error GoTo 0

        If ErrorNumber <> 0 Then
            MsgBox("Errore: " & ErrorString)
        Else
            DoExit()
        End If
    End Sub


    Public Sub DoCreazioneFondoCassa()
        Dim i As Integer
        Dim ItemFound As Boolean
        Dim suffix As String = ""
        ' Runs only when the current collector has a nonzero float.
        If MyParameters.Utenti.Item(MyLocalSettings.DefEsattore).FondoCassa <> 0 Then

            Dim myMovimento As New md_clsMovimento
            With MyJobMovimenti
                For i = 1 To .Count()
                    ' The float movement is the first one with Tipo "P" and a negative
                    ' Progressivo. Reusing it keeps a single float entry.
                    If .item(i).Tipo = "P" And .item(i).Progressivo < 0 Then
                        'Item trovato
                        myMovimento = .item(i)
                        ItemFound = True
                        Exit For
                    End If
                Next
                'Item not found
                If ItemFound = False Then
                    suffix = "nuovo "
                    ' Negating the next progressive number keeps float entries apart from
                    ' positive-numbered movements.
                    myMovimento = .Add(MyLocalSettings.getNextProgessivo * -1, "P")
                End If
                ' The amount is overwritten on every call with the collector's current float, then
                ' saved to the work file.
                myMovimento.Importo = MyParameters.Utenti.Item(MyLocalSettings.DefEsattore).FondoCassa
                myMovimento.Descrizione = "Fondo cassa iniziale"
                MsgBox("Hai un " & suffix & "fondo cassa assegnato di: " & vbCrLf & FormatCurrency(myMovimento.Importo) & " euro", MsgBoxStyle.Information)

                GenFileManager.SaveFileWork("Assegnazione fondo cassa")
            End With
        End If
    End Sub


    ''' <summary>
    ''' The time with milliseconds, for debug lines.
    ''' </summary>
    Public Function dtOra() As String
        Return Format(Now, "HH:mm:ss.fff")
    End Function

    Public Function MAIN_StringToCatIncasso(ByVal sCategoria As String) As nolCategoriaIncassoEnum
        If sCategoria = "CHA" Then Return nolCategoriaIncassoEnum.nolCHA
        Return nolCategoriaIncassoEnum.nolAltra
    End Function

    Public Function ClearXMLPath(ByVal MyPath As String) As String
        If Right(MyPath, 1) = "/" Then
            ' Strips one trailing "/", so "a/b/" gives "a/b".
            Return MyPath.Substring(0, MyPath.Length - 1)
        Else
            Return MyPath
        End If
    End Function

    Public Sub AggiornaSaldoCassa()
        Dim i As Integer

        For i = 1 To MyJobLocali.Count
            ' Recomputes every site's balance from the movements, matched by IdDb. Call it after
            ' any movement change.
            MyJobLocali.Item(i).SaldoCassa = MyJobMovimenti.TotaleLocale(MyJobLocali.Item(i).IdDb)
        Next

    End Sub

    Public Sub ControllaStatoLicenza(ByVal UsaInternet As Boolean)
        Dim InserisciLicenza As Boolean = True ' Inserimento licenza a prescindere dal codice licenza 
        Dim UtValue As New UtilityCls
        ' InserisciLicenza is always True here, so the check also runs on the simulator.
        If Not UtValue.GetSimulator Or InserisciLicenza Then
            isExpired = False
            isPending = False
            Dim LuBiz As New plm_clsLiveUpdateProtocol
            If LuBiz.getProductLicense(MyLocalSettings.CodiceCliente, "MoneyPalm", UsaInternet) Then
                ' A valid licence resets the pending-start counter. IsRegistered is not changed on
                ' this path.
                MyLocalSettings.AccessiPending = 0
                MyLocalSettings.saveFileIni()
            Else
                Dim Descrizione As String = ""
                Dim bInserisciLicenza As Boolean = False
                ExpireMessage = LuBiz.lastError
                Select Case LuBiz.lastCode
                    Case 0 'FATALERROR = 0
                        Descrizione = "Errore grave della licenza"
                    Case 1 'NOTVALID = 1
                        Descrizione = "La licenza non è valida"
                    Case 3 'NOCONNECTION = 3
                        ' With no connection the app stays usable (IsRegistered True) but is
                        ' flagged expired.
                        bInserisciLicenza = True
                        isExpired = True
                        ExpireMessage = LuBiz.lastError
                    Case 4 'EXPIRED = 4
                        Descrizione = "La licenze è scaduta"
                    Case 5 'PENDING = 5
                        isPending = True
                        ' The counter is saved at once, so pending starts are counted across
                        ' restarts. Fewer than 7 are allowed.
                        MyLocalSettings.AccessiPending = MyLocalSettings.AccessiPending + 1
                        MyLocalSettings.saveFileIni()
                        If MyLocalSettings.AccessiPending < 7 Then
                            bInserisciLicenza = True
                        Else
                            Descrizione = "La licenza non è attiva"
                        End If
                    Case 6 ' OK = 6
                        Descrizione = "La licenza è stata valida."
                End Select
                ' Codes not listed leave Descrizione empty, so no message is shown, and
                ' IsRegistered becomes False.
                If Descrizione <> "" Then MsgBox(Descrizione & vbCrLf & LuBiz.lastError, MsgBoxStyle.Critical)
                IsRegistered = bInserisciLicenza
                MyLocalSettings.Logger.WriteLog("Licenza non valida: " & "[" & LuBiz.lastCode & "] " & LuBiz.lastError)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Values repeat across groups (0 is used by several members), so compare a value only within
    ''' its own group. icn_incassiok_solomoneta is 16, apart from its group; existing values must
    ''' keep their numbers.
    ''' </summary>
    Public Enum IconeListaLocaliEnum
        icn_Locale = 0
        icn_Locale_NoMacchine = 1
        icn_locale_Refill = 2
        icn_locale_Sospesi = 3
        icn_locale_Refille_Sospesi = 4

        icn_incassiok_completi = 5
        icn_incassiok_noncompleti = 6
        icn_incassiok_soloacconti = 7
        icn_incassiok_solomoneta = 16

        icn_guasto_ok = 8
        icn_guasto_ko = 9
        icn_guasto_nuovo = 10

        icn_attivita_ok = 11
        isc_todo_ok = 12

        icn_spostamento_in = 13
        icn_spostamento_out = 14
        icn_spostamento_cambio = 15

        icn_movimento_versamento = 0
        icn_movimento_fondo_cassa = 1
        icn_movimento_nota_spese = 2
        icn_movimento_utilizzo_fondo = 3

        icn_qrCode_OK = 0
        icn_Lettura_Seriale = 1
        icn_Lettura_Rete = 2
        icn_Lettura_Manuale = 3

        icn_MovimentoRic_Carico = 0
        icn_MovimentoRic_Scarico = 1

        icn_Messaggio_IN = 0
        icn_Messaggio_OUT = 1
    End Enum

    ''' <summary>
    ''' Fault icons, as indexes of the venue list's image list (IconeListaLocaliEnum).
    ''' </summary>
    Public Enum GeneralIcons
        GuastoChiuso = IconeListaLocaliEnum.icn_guasto_ok
        Guasto = IconeListaLocaliEnum.icn_guasto_ko
        GuastoNuovo = IconeListaLocaliEnum.icn_guasto_nuovo
    End Enum

    ''' <summary>
    ''' TipoIncasso of a machine that is not collected (an accessory).
    ''' </summary>
    Public Enum nolTipoIncassoEnum
        nolNonGestito = -1
    End Enum

    Public Enum nolCategoriaIncassoEnum
        nolAltra = 0
        nolCHA = 1
    End Enum
End Module
