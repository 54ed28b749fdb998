' Moves the device's working data between disk, memory and the server as XML. ScanFile drives
' startup: it picks up an incoming .aso file, backs up the work file, splits the .aso into
' parameter, warehouse, maintenance, message, print template, work and venue files (several
' encrypted through FileCripta), then loads parameters, the venue list and the work file into the
' global collections such as MyJobLocali, MyJobGuasti and MyLocaliLst. SaveFileWork and the
' SetXMLCls* writers turn those collections back into the serial-named work file, while the
' Get*ClsFromXML readers rebuild objects for LoadFileWork and for venues added later. The Ws*
' methods build upload strings or take in server replies, and SetWorkSent moves ToSend flags after
' a send. Every path is AppPath plus a relative constant; fn_work follows the device serial, so
' RefreshWorkName must run after the serial changes.
Imports System.IO
Imports System.Xml
Imports Renvaren.IO.Zip
Imports System.Text

Public Class md_clsFileManager

	''' <summary>
	''' OnProcess carries a short internal step tag plus a message for the user; OnProgress carries
	''' the current step and the total. ScanFile and LoadFileWork raise both as they go, so a
	''' listener can drive a progress bar without knowing the steps.
	''' </summary>
	Public Event OnProcess(ByVal Funzione As String, ByVal FriendlyMessage As String)
	Public Event OnProgress(ByVal CurStep As Integer, ByVal StepsTotal As Integer)

	''' <summary>
	''' Root folder of the running executable, set once in New. Every path in this class is built as
	''' AppPath followed by a relative constant that starts with a backslash, so AppPath itself must
	''' not end with one.
	''' </summary>
	Public AppPath As String
	''' <summary>
	''' Set False at the start of CreateLocaliLst and LoadLocaliList and True only when they run to
	''' the end; an early exit or an XML error leaves it False.
	''' </summary>
	Public localiListIsLoaded As Boolean
	''' <summary>
	''' Becomes True only at the very end of a LoadFileWork that read every section;
	''' WsSendWorkComplete and WsGetWork clear it and do not set it again.
	''' </summary>
	Public workIsLoaded As Boolean
	''' <summary>
	''' SaveFileWork clears this after the whole work file has been written; a save that throws
	''' leaves it unchanged.
	''' </summary>
	Public DataIsChanged As Boolean

	''' <summary>
	''' Filled by WsGetWork with a comma-prefixed list of venue ids that were not in MyLocaliLst and
	''' had to be fetched through AddLocaleUpdate; for missing ids 12 then 40 it reads ",12,40". It
	''' is reset to empty at the start of each WsGetWork.
	''' </summary>
	Public LocaliMancanti As String

	''' <summary>
	''' Decrypted venue document shared by CreateLocaliLst and AddLocaliJob. Once decrypted it is
	''' kept, so later AddLocaliJob calls read from memory; ResetData drops it, and AddLocaliJob
	''' sets it back to Nothing after a failed decrypt so the next call tries again.
	''' </summary>
	Dim XMLFileLocali As XmlDocument
	''' <summary>
	''' Relative data file names. The encrypted copies carry the same name plus a trailing "c"
	''' (".lstc"), written by FileCripta, which then deletes the plain file; code that reads
	''' encrypted data builds that name by appending "c" or spelling it out.
	''' </summary>
	Const fn_LocaliList As String = "\stuff\data\localilist.lst"
	Const fn_locali As String = "\stuff\data\locali.lst"
	Const fn_Parameter As String = "\stuff\data\parameter.lst"
	Const fn_Magazzino As String = "\stuff\data\magazzino.lst"
	Const fn_Interventi As String = "\stuff\data\interventi.lst"
	Const fn_AloIni As String = "\stuff\alo.ini"
	Const fn_Msg As String = "\stuff\msgin.lst"
	''' <summary>
	''' Work file name, "\stuff\" + serial + "_work.lst"; it is computed in New and RefreshWorkName,
	''' so it follows MyLocalSettings.Seriale only when one of them runs.
	''' </summary>
	Dim fn_work As String

#Region "Gestione file"




	''' <summary>
	''' Startup sequence; the order matters because each step feeds the next. Progress runs against
	''' 600 when no new .aso is found and 1000 when one is, in steps of 100. Without a new .aso the
	''' steps reach 100, 200 (parameters), 300 (venue list), 400 (work), 500 (messages); with one
	''' they reach 200, 300 (backup), 400 (split), 500, 600 (list built), 700 (list saved), 800
	''' (work), 900 (messages). LoadFileWork adds its own offsets above the work step.
	''' </summary>
	Public Sub ScanFile()
		Cursor.Current = Cursors.WaitCursor
		Dim ASOFound As Boolean = False
		Dim ASOFileName As String
		Dim CurVal As Integer
		Dim MaxVal As Integer
		MaxVal = 600
		CurVal = 100
		RaiseEvent OnProgress(CurVal, MaxVal)
		RaiseEvent OnProcess("Cerca ASO", "Ricerca file dati")
		RaiseEvent OnProgress(CurVal, MaxVal)
		' Empty string when no .aso file waits in the input folder or the folder cannot be read.
		ASOFileName = ASOFindFile()

		' Import happens only when a file was found and IsRegistered is True; otherwise the .aso
		' stays in the input folder and the existing data files are used as they are.
		If ASOFileName <> "" And IsRegistered Then
			MaxVal = 1000
			CurVal += 100
			RaiseEvent OnProgress(CurVal, MaxVal)
			RaiseEvent OnProcess("Trovato new ASO", "Trovato nuovo file dati")
			'Backup
			ASOBackup()
			CurVal += 100
			RaiseEvent OnProgress(CurVal, MaxVal)
			RaiseEvent OnProcess("Creato backup", "Creato Backup")
			ASODividiFile(ASOFileName)
			CurVal += 100
			RaiseEvent OnProgress(CurVal, MaxVal)
			RaiseEvent OnProcess("Processato ASO", "Importato nuovo file dati")
			'delete della dir stuff/in
			DeleteFile(ASOFileName)
			ASOFound = True
		End If
		CurVal += 100
		RaiseEvent OnProgress(CurVal, MaxVal)
		RaiseEvent OnProcess("Lettura PARAMETER.LST", "Carico i parametri generali")
		' Parameters always come from the encrypted file, which ASODividiFile has just refreshed
		' when the .aso carried a PARAM section.
		MyParameters.loadFileParameter(AppPath & "\stuff\data\parameter.lstc")

		' After an import the venue list is rebuilt from the encrypted venue file with every
		' counter at zero and then written out; without an import the saved list is read back with
		' its usage markers.
		If ASOFound Then
			CurVal += 100
			RaiseEvent OnProgress(CurVal, MaxVal)
			RaiseEvent OnProcess("Creazione LOCALILST", "Creo lista locali generale")
			CreateLocaliLst()
			CurVal += 100
			RaiseEvent OnProgress(CurVal, MaxVal)
			RaiseEvent OnProcess("Salvo LOCALILST", "Salvo lista locali generale")
			SaveLocaliList()
		Else
			CurVal += 100
			RaiseEvent OnProgress(CurVal, MaxVal)
			RaiseEvent OnProcess("Lettura LOCALILST", "Carico la lista generale dei locali")
			LoadLocaliList()
		End If

		CurVal += 100
		RaiseEvent OnProgress(CurVal, MaxVal)
		RaiseEvent OnProcess("Lettura WORK", "Carico il foglio di lavoro")
		' The work file is read only when parameters loaded, because LoadFileWork marks rounds in
		' MyParameters.Giri and may load the warehouse through MyParameters.
		If MyParameters.paramFileLoaded Then
			LoadFileWork(CurVal, MaxVal)
		Else
			RaiseEvent OnProcess("Lettura WORK", "Errore sul file parametri")
		End If

		CurVal += 100
		RaiseEvent OnProgress(CurVal, MaxVal)
		RaiseEvent OnProcess("Lettura MSG", "Carico i messaggi")
		MyMessage.CheckMsgFile()
		'Inizialmente non Carico il file magazzino,
		'lo faccio solo al momento della richiesta
		'del magazzino

		Cursor.Current = Cursors.Default

	End Sub


	''' <summary>
	''' Returns the full path of the first "*.aso" file that GetFiles yields from stuff\in, or an
	''' empty string. A missing folder raises DirectoryNotFoundException, which derives from
	''' IOException and so lands in the empty Catch, leaving the empty default.
	''' </summary>
	Private Function ASOFindFile() As String
		Dim inPath As New DirectoryInfo(AppPath & "\stuff\in")
		'setto il file default al caso errore in File System
		Dim ASOFileName As String = ""

		Try
			Dim ASOfile As FileInfo
			For Each ASOfile In inPath.GetFiles("*.aso")
				ASOFileName = ASOfile.FullName
				MyLocalSettings.Logger.WriteLog("ASOFind Trovato file ASO: " & ASOFileName)
				Exit For
			Next
		Catch ioex As IOException
			'Eventuale directory mancante o tolto device
		End Try
		Return ASOFileName
	End Function

	''' <summary>
	''' Removes the encrypted parameter and warehouse files and the message file, then clears the
	''' parameters held in memory, so the next load starts without them.
	''' </summary>
	Public Sub ResetParameters()
		DeleteFile(AppPath & fn_Parameter & "c")
		DeleteFile(AppPath & fn_Magazzino & "c")
		DeleteFile(AppPath & fn_Msg)
		MyParameters.ResetParametri()
	End Sub

	''' <summary>
	''' Splits an .aso document into the separate data files. Each known section under the ASO root
	''' is copied by taking its InnerXml, wrapping it in a new root of the same name, re-parsing it
	''' and saving it. Sections that are absent leave their old files untouched, except the work
	''' file, which is always rebuilt. Only XmlException is caught here; file system errors reach
	''' ScanFile.
	''' </summary>
	Private Sub ASODividiFile(ByVal sFileName As String)
		'Controllo: non voglio che l'aso tarocco faccia casino
		Dim strXML As String
		Dim fXMLDoc As XmlDocument
		Try

			Dim ASOFile As New XmlDocument
			' With no resolver, references to external resources inside the received document are
			' not fetched while it loads.
			ASOFile.XmlResolver = Nothing
			MyLocalSettings.Logger.WriteLog("ASO Start Lettura file")
			ASOFile.Load(sFileName)

			RaiseEvent OnProcess("Letto ASO", "Caricato nuovo file dati")
			' The old work file is removed before any section is read; it is written again further
			' down from the WORK-relevant sections of this .aso.
			DeleteFile(AppPath & fn_work)
			' "Is Nothing = False" reads as IsNot Nothing; the section is handled only when the
			' node exists.
			If ASOFile.SelectSingleNode("ASO/PARAM") Is Nothing = False Then
				DeleteFile(AppPath & fn_Parameter)
				' Re-parsing the wrapped string with LoadXml means malformed section content
				' raises XmlException here, before anything is saved for this section.
				strXML = "<?xml version=""1.0"" ?><PARAM>" & ASOFile.SelectSingleNode("ASO/PARAM").InnerXml & "</PARAM>"
				fXMLDoc = New XmlDocument()
				fXMLDoc.LoadXml(strXML)
				fXMLDoc.Save(AppPath & fn_Parameter)

				' Encrypts to parameter.lstc and deletes the plain copy, leaving only the
				' encrypted form on disk.
				FileCripta(AppPath & fn_Parameter, AppPath & "\stuff\data\parameter.lstc")
			Else
				MyLocalSettings.Logger.WriteLog("ASO Parameter not found")
			End If
			MyLocalSettings.Logger.WriteLog("ASO End creazione [Parameter]")

			If Not ASOFile.SelectSingleNode("ASO/MAGAZ") Is Nothing Then
				DeleteFile(AppPath & fn_Magazzino)
				strXML = "<?xml version=""1.0"" ?><MAGAZ>" & ASOFile.SelectSingleNode("ASO/MAGAZ").InnerXml & "</MAGAZ>"
				fXMLDoc = New XmlDocument()
				fXMLDoc.LoadXml(strXML)
				fXMLDoc.Save(AppPath & fn_Magazzino)
				' The warehouse file is also kept only in encrypted form; LoadFileMagazzino reads
				' the .lstc.
				FileCripta(AppPath & fn_Magazzino, AppPath & "\stuff\data\magazzino.lstc")
			End If
			MyLocalSettings.Logger.WriteLog("ASO End creazione [Magazzino]")

			' The maintenance section is saved in plain form with no FileCripta step;
			' PathInterventiFile exposes this path.
			If Not ASOFile.SelectSingleNode("ASO/MANUT") Is Nothing Then
				DeleteFile(AppPath & fn_Interventi)
				strXML = "<?xml version=""1.0"" ?><MANUT>" & ASOFile.SelectSingleNode("ASO/MANUT").InnerXml & "</MANUT>"
				fXMLDoc = New XmlDocument()
				fXMLDoc.LoadXml(strXML)
				fXMLDoc.Save(AppPath & fn_Interventi)
			End If
			MyLocalSettings.Logger.WriteLog("ASO End creazione [Interventi]")

			' The new message file is built from the .aso, then the device's own pending messages
			' are merged in before the old file is replaced.
			If Not ASOFile.SelectSingleNode("ASO/MSG") Is Nothing Then
				strXML = "<?xml version=""1.0"" ?><MSG>" & ASOFile.SelectSingleNode("ASO/MSG").InnerXml & "</MSG>"
				fXMLDoc = New XmlDocument()
				fXMLDoc.LoadXml(strXML)
				' The device's messages not yet sent stay until a send carries them.
				If FileExist(AppPath & fn_Msg) Then
					Dim VecchiMsg As New XmlDocument
					VecchiMsg.Load(AppPath & fn_Msg)
					' XPath picks MSGI children of the old MSG root whose TOS child equals '1'.
					' ImportNode with deep True is needed because a node from another XmlDocument
					' cannot be appended directly.
					For Each MsgNode As XmlNode In VecchiMsg.SelectNodes("MSG/MSGI[TOS='1']")
						fXMLDoc.DocumentElement.AppendChild(fXMLDoc.ImportNode(MsgNode, True))
					Next
				End If
				' The old file is deleted only after its pending entries have been copied into the
				' new document.
				DeleteFile(AppPath & fn_Msg)
				fXMLDoc.Save(AppPath & fn_Msg)
			End If

			' Existing .mdp templates are cleared first, then each PRN node becomes its own file
			' numbered from zero: three PRN nodes give template_0.mdp, template_1.mdp and
			' template_2.mdp.
			If Not ASOFile.SelectNodes("ASO/TEMPLATE/PRNT/PRN") Is Nothing Then
				DeleteFilesInPath(AppPath & "\stuff\print", "mdp")
				'Funziona: leggo le stampe da inviare sul device
				Dim curLocalePDF As XmlNode
				Dim curPrintPdf As Integer = 0
				For Each curLocalePDF In ASOFile.SelectNodes("ASO/TEMPLATE/PRNT/PRN")
					strXML = "<?xml version=""1.0"" ?><PRN>" & curLocalePDF.InnerXml & "</PRN>"
					fXMLDoc = New XmlDocument()
					fXMLDoc.LoadXml(strXML)
					fXMLDoc.Save(AppPath & "\stuff\print\template_" & curPrintPdf & ".mdp")
					curPrintPdf += 1
				Next
			End If
			MyLocalSettings.Logger.WriteLog("ASO End creazione [Stampe]")
			' ATTENZIONE qui gestisco tutto quello che è stato RICEVUTO dalla WS
			' le strutture che verranno poi inviate le gestisco dopo il sincronizza
			MyLocalSettings.Logger.WriteLog("ASO Start creazione [Work]")
			' The new work file starts with CURESATTORE 0 and an empty CURMEZZO; LoadFileWork
			' reads both as numbers, so both load as 0 until SaveFileWork writes the real values.
			strXML = "<?xml version=""1.0"" ?><WORK>"
			strXML += "<CURESATTORE>0</CURESATTORE>"
			strXML += "<CURMEZZO></CURMEZZO>"
			' Each optional scalar is copied only when its node exists in the .aso, so
			' LoadFileWork later reads an absent value as empty.
			If Not ASOFile.SelectSingleNode("ASO/SESSIONCODE") Is Nothing Then
				strXML += "<SESSIONCODE>" & XMLGetValue(ASOFile.SelectSingleNode(ClearXMLPath("ASO/")), "SESSIONCODE") & "</SESSIONCODE>"
			End If
			If Not ASOFile.SelectSingleNode("ASO/AUTH") Is Nothing Then
				strXML += "<AUTH>" & XMLGetValue(ASOFile.SelectSingleNode(ClearXMLPath("ASO/")), "AUTH") & "</AUTH>"
			End If
			If Not ASOFile.SelectSingleNode("ASO/ST") Is Nothing Then
				strXML += "<DEVICECFG>" & XMLGetValue(ASOFile.SelectSingleNode(ClearXMLPath("ASO/")), "ST") & "</DEVICECFG>"
			End If
			' Only the first GU under GUASTI is taken; its children go under WORK/GU, where
			' LoadFileWork looks for GUI items.
			If Not ASOFile.SelectSingleNode("ASO/GUASTI/GU") Is Nothing Then
				'Funziona:						leggo i guasti inviati 
				strXML += "<GU>" & ASOFile.SelectSingleNode("ASO/GUASTI/GU").InnerXml & "</GU>"
			End If
			' Same pattern for moves: the first MOVE/SP becomes WORK/SP, read back as SPI items.
			If Not ASOFile.SelectSingleNode("ASO/MOVE/SP") Is Nothing Then
				'Funziona:						leggo gli spostamenti da fare
				strXML += "<SP>" & ASOFile.SelectSingleNode("ASO/MOVE/SP").InnerXml & "</SP>"
			End If
			' The TD content and the GL content below are copied whole, keeping their TDI and GLI
			' items for LoadFileWork.
			If Not ASOFile.SelectSingleNode("ASO/TD") Is Nothing Then
				'Funziona:						leggo le todo 
				strXML += "<TD>" & ASOFile.SelectSingleNode("ASO/TD").InnerXml & "</TD>"
			End If
			If Not ASOFile.SelectSingleNode("ASO/GL") Is Nothing Then
				'Funziona:						importo i giri 
				strXML += "<GL>" & ASOFile.SelectSingleNode("ASO/GL").InnerXml & "</GL>"
			End If
			' The assembled string is parsed before saving, so a malformed fragment raises
			' XmlException and no work file is written.
			strXML += "</WORK>"
			fXMLDoc = New XmlDocument()
			fXMLDoc.LoadXml(strXML)
			fXMLDoc.Save(AppPath & fn_work)
			MyLocalSettings.Logger.WriteLog("ASO start [Locali]")
			' Venues are written plain and then encrypted to locali.lstc, which CreateLocaliLst
			' and AddLocaliJob decrypt.
			If Not ASOFile.SelectSingleNode("ASO/LOCALI") Is Nothing Then
				' The old encrypted venue file is removed first so a section that fails to parse
				' leaves no stale venue data behind it.
				DeleteFile(AppPath & "\stuff\data\locali.lstc")
				strXML = "<?xml version=""1.0"" ?>"
				strXML = strXML & "<LOCALI>" & ASOFile.SelectSingleNode("ASO/LOCALI").InnerXml & "</LOCALI>"
				fXMLDoc = New XmlDocument()
				fXMLDoc.LoadXml(strXML)
				fXMLDoc.Save(AppPath & fn_locali)
				FileCripta(AppPath & fn_locali, AppPath & "\stuff\data\locali.lstc")
				MyLocalSettings.Logger.WriteLog("ASO End [Locali]")
			Else
				MyLocalSettings.Logger.WriteLog("ASO Locali not found")
			End If
			'Imposto Km di partenza o arrivo
			MyLocalSettings.KmStart = MyLocalSettings.KmEnd
			MyLocalSettings.saveFileIni()

		Catch ex As XmlException
			' Creating md_clsErrore is how errors are reported here; the instance is not used
			' afterwards.
			Dim MyError As New md_clsErrore("ASODividiFile", "Errore scompattamento file ASO", True, Err)
			MyError = Nothing

		End Try
		MyLocalSettings.Logger.WriteLog("ASO End")
	End Sub

	''' <summary>
	''' Zips the current work file, when one exists, into stuff\backup before an import overwrites
	''' it. The name is "bg" plus twelve digits from yyyyMMddHHmm, so the timestamp is to the
	''' minute.
	''' </summary>
	Private Sub ASOBackup()
		MyLocalSettings.Logger.WriteLog("ASOBackup ZIP Start")
		'Creo una nyova ZIP per zippare i dati
		Dim strZipFile As String
		strZipFile = AppPath & "\stuff\backup\bg" & Format(Now, "yyyyMMddHHmm") & ".zip"
		Dim Zip As New ZipArchive(strZipFile, ZipArchiveMode.Create, FileShare.None)
		If Me.FileExist(AppPath & fn_work) Then
			Zip.Add(AppPath & fn_work, "", True, Nothing)
		End If

		Zip.Close()
		Zip = Nothing
		MyLocalSettings.Logger.WriteLog("ASOBackup ZIP Complete")
	End Sub

	''' <summary>
	''' CreateDirectory also creates missing parent folders and does nothing when the folder exists;
	''' any error is ignored.
	''' </summary>
	Public Sub CheckPath(ByVal intPath As String)
		Try
			Directory.CreateDirectory(AppPath & intPath)
		Catch ex As Exception
		End Try
	End Sub

	''' <summary>
	''' Loads the encrypted warehouse file at most once per magazFileLoaded flag; ResetData clears
	''' the flag so the next call reads it again.
	''' </summary>
	Public Sub LoadFileMagazzino()
		If Not MyParameters.magazFileLoaded Then
			MyParameters.loadFileMagazzino(AppPath & "\stuff\data\magazzino.lstc")
		End If
	End Sub

	''' <summary>
	''' Writes every in-memory job collection to the work file. It first copies the current file to
	''' stuff\recovery, then rewrites it from scratch: header values, the loaded rounds, the venues,
	''' then each optional collection only when it has items. ProcedureCaller only goes into the
	''' log. Exceptions inside the Try are logged and the method returns normally.
	''' </summary>
	Public Sub SaveFileWork(ByVal ProcedureCaller As String)
		Dim w_Setting As New XmlWriterSettings
		w_Setting.Indent = True
		w_Setting.IndentChars = (" ")
		If Me.FileExist(AppPath & fn_work) Then

			' Recovery copy named yyyyMMddHHmm_work.lbk; overwrite True means several saves in the
			' same minute keep only the copy taken before the last of them.
			System.IO.File.Copy(AppPath & fn_work, AppPath & "\stuff\recovery\" & Format(Date.Now, "yyyyMMddHHmm") & "_work.lbk", True)


		End If
		Dim LsLoop As Integer
		Try
			DeleteFile(AppPath & fn_work)
			Using w_XmlWr As XmlWriter = XmlWriter.Create(AppPath & fn_work, w_Setting)
				MyLocalSettings.Logger.WriteLog("SaveFileWork Start (Save)")
				w_XmlWr.WriteStartDocument()
				w_XmlWr.WriteStartElement("WORK")
				' LoadFileWork reads back only CURESATTORE, CURMEZZO, SESSIONCODE, DEVICECFG, AUTH
				' and FIRSTP; the other header elements travel with the file when
				' WsSendWorkComplete sends its content.
				w_XmlWr.WriteElementString("CURESATTORE", CStr(MyLocalSettings.CurEsattore))
				'Salvo l'Esattore corrente
				w_XmlWr.WriteElementString("CURMEZZO", CStr(MyLocalSettings.CurAutomezzo))
				w_XmlWr.WriteElementString("CURMEZZOKMS", MyLocalSettings.KmStart)
				w_XmlWr.WriteElementString("CURMEZZOKME", MyLocalSettings.KmEnd)
				w_XmlWr.WriteElementString("SESSIONCODE", MyLocalSettings.SessionCode)
				w_XmlWr.WriteElementString("DEVICESERIAL", MyLocalSettings.Seriale)
				w_XmlWr.WriteElementString("DEVICECFG", StringaConfigurazione)
				w_XmlWr.WriteElementString("DEVICEVERS", My.Resources.Versione)
				w_XmlWr.WriteElementString("AUTH", AutorizzazioniOperative)
				w_XmlWr.WriteElementString("FIRSTP", CStr(MyLocalSettings.FirstProgressivo))
				w_XmlWr.WriteElementString("LASTP", CStr(MyLocalSettings.LastProgressivo))
				w_XmlWr.WriteElementString("WSTART", MyLocalSettings.WorkStartDate)
				w_XmlWr.WriteElementString("WEND", MyLocalSettings.WorkEndDate)
				' When both isExpired and isPending hold, two WARMSG elements are written one
				' after the other.
				If isExpired Then
					w_XmlWr.WriteElementString("WARMSG", expireMessage)
				End If
				If isPending Then
					w_XmlWr.WriteElementString("WARMSG", "La licenza non è attiva")
				End If
				'Info sul giri svolti
				w_XmlWr.WriteStartElement("GL")
				' Giri is indexed from 1; only rounds marked Loaded are listed, and LoadFileWork
				' sets Loaded again from these IDs using the key "G" plus ID.
				For LsLoop = 1 To MyParameters.Giri.Count
					If MyParameters.Giri(LsLoop).Loaded Then
						w_XmlWr.WriteStartElement("GLI")
						w_XmlWr.WriteStartElement("ID")
						w_XmlWr.WriteString(MyParameters.Giri(LsLoop).ID)
						w_XmlWr.WriteEndElement()
						w_XmlWr.WriteEndElement()
					End If
				Next
				w_XmlWr.WriteEndElement()

				'Salvo i locali
				w_XmlWr.WriteStartElement("LOCALI")
				' A venue with SkipOnSave False is always written. One with SkipOnSave True is
				' written only when StatoAttivita is not empty; otherwise it is left out and
				' logged, and so is absent after the next LoadFileWork.
				For LsLoop = 1 To MyJobLocali.Count
					If MyJobLocali(LsLoop).SkipOnSave = False Then
						SetXMLClsLocale(MyJobLocali(LsLoop), w_XmlWr)
					Else
						If MyJobLocali(LsLoop).StatoAttivita <> "" Then
							SetXMLClsLocale(MyJobLocali(LsLoop), w_XmlWr)
						Else
							MyLocalSettings.Logger.WriteLog("SaveFileWork - Locale non salvato (" & MyJobLocali(LsLoop).Nome _
							 & " Stato:[" & MyJobLocali(LsLoop).StatoAttivita & "] Incasso:[" & MyJobLocali(LsLoop).IncassoEsattore & "])" & LsLoop)
						End If
					End If
				Next
				w_XmlWr.WriteEndElement()
				MyLocalSettings.Logger.WriteLog("SaveFileWork - Locali complete (" & MyJobLocali.Count & ")")

				' Empty collections produce no section at all; LoadFileWork copes because an
				' absent path yields an empty node list.
				If MyJobGuasti.Count > 0 Then
					w_XmlWr.WriteStartElement("GU")
					For LsLoop = 1 To MyJobGuasti.Count
						SetXMLClsGuasto(MyJobGuasti(LsLoop), w_XmlWr)
					Next
					w_XmlWr.WriteEndElement()
				End If
				MyLocalSettings.Logger.WriteLog("SaveFileWork - Guasti complete (" & MyJobGuasti.Count & ")")

				If MyJobTodo.Count > 0 Then
					w_XmlWr.WriteStartElement("TD")
					For LsLoop = 1 To MyJobTodo.Count
						SetXMLClsToDo(MyJobTodo(LsLoop), w_XmlWr)
					Next
					w_XmlWr.WriteEndElement()
				End If

				If MyJobMove.Count > 0 Then
					w_XmlWr.WriteStartElement("SP")
					For LsLoop = 1 To MyJobMove.Count
						SetXMLClsSpostamento(MyJobMove(LsLoop), w_XmlWr)
					Next
					w_XmlWr.WriteEndElement()
				End If

				' The Count is used directly as a condition; any non-zero count converts to True,
				' so this behaves like Count > 0.
				If MyJobAttivita.Count Then
					w_XmlWr.WriteStartElement("AT")
					For LsLoop = 1 To MyJobAttivita.Count
						SetXMLClsAttivita(MyJobAttivita(LsLoop), w_XmlWr)
					Next
					w_XmlWr.WriteEndElement()
				End If

				If MyJobMovimenti.Count Then
					w_XmlWr.WriteStartElement("MV")
					For LsLoop = 1 To MyJobMovimenti.Count
						SetXMLClsMovimento(MyJobMovimenti(LsLoop), w_XmlWr)
					Next
					w_XmlWr.WriteEndElement()
				End If

				If MyJobRicambiMove.Count > 0 Then
					w_XmlWr.WriteStartElement("MA")
					For LsLoop = 1 To MyJobRicambiMove.Count
						SetXMLClsRicambioMove(MyJobRicambiMove(LsLoop), w_XmlWr)
					Next
					w_XmlWr.WriteEndElement()
				End If

				If MyJobQrCode.Count > 0 Then
					w_XmlWr.WriteStartElement("QR")
					For LsLoop = 1 To MyJobQrCode.Count
						SetXMLClsQrCode(MyJobQrCode(LsLoop), w_XmlWr)
					Next
					w_XmlWr.WriteEndElement()
				End If

				If MyJobLetture.Count > 0 Then
					w_XmlWr.WriteStartElement("LS")
					For LsLoop = 1 To MyJobLetture.Count
						SetXMLClsLetture(MyJobLetture(LsLoop), w_XmlWr)
					Next
					w_XmlWr.WriteEndElement()
				End If

				' Profiles come from MyParameters rather than from a job collection; LoadFileWork
				' does not read a PR section back.
				If MyParameters.Profili.Count > 0 Then
					w_XmlWr.WriteStartElement("PR")
					For LsLoop = 1 To MyParameters.Profili.Count
						SetXMLClsProfili(MyParameters.Profili(LsLoop), w_XmlWr)
					Next
					w_XmlWr.WriteEndElement()
				End If

				If MyJobSacchi.Count > 0 Then
					w_XmlWr.WriteStartElement("SAC")
					For LsLoop = 1 To MyJobSacchi.Count
						SetXMLClsSacco(MyJobSacchi(LsLoop), w_XmlWr)
					Next
					w_XmlWr.WriteEndElement()
				End If

				w_XmlWr.WriteEndElement()
				w_XmlWr.WriteEndDocument()
				MyLocalSettings.Logger.WriteLog("SaveFileWork Complete [Caller: " & ProcedureCaller & "]")
				' Cleared only after the closing elements are written, so any exception above
				' leaves DataIsChanged as it was.
				DataIsChanged = False
				RaiseEvent OnProcess("Salvataggio WORK terminato", "Salvataggio file lavoro completato")
			End Using
			' CheckSpace runs after the Using block has closed the file.
			CheckSpace()
		Catch ex As Exception
			MyLocalSettings.Logger.WriteLog("SaveFileWork Errore in fase di salvataggio " & Err.Description)
		End Try

	End Sub


	Public Sub LoadFileWork(ByVal CurStep As Integer, ByVal MaxSteps As Integer)
		Dim odNode As XmlNode
		Dim NodeCollection As XmlNodeList
		Dim XMLFileWork As XmlDocument
		Dim NodeType As String = ""
		workIsLoaded = False
		MyLocalSettings.Logger.WriteLog("LoadFileWork Start [" & fn_work & "]")
		Try
			NodeType = "Inizio"
			If Not FileExist(AppPath & fn_work) Then
				MyLocalSettings.Logger.WriteLog("LoadFileWork No file found " & AppPath & fn_work)
				Exit Sub
			End If
			XMLFileWork = New XmlDocument
			XMLFileWork.Load(AppPath & fn_work)
			RaiseEvent OnProcess("Lettura WORK", "Letto file con i dati di lavoro ")
			NodeType = "Variabili principali"
			odNode = XMLFileWork.SelectSingleNode("WORK")
			MyLocalSettings.CurEsattore = CLng(XMLGetValueNum(odNode, "CURESATTORE"))
			MyLocalSettings.CurAutomezzo = CLng(XMLGetValueNum(odNode, "CURMEZZO"))
			MyLocalSettings.SessionCode = XMLGetValue(odNode, "SESSIONCODE")
			StringaConfigurazione = XMLGetValue(odNode, "DEVICECFG")
			AutorizzazioniOperative = XMLGetValue(odNode, "AUTH")
			' An empty AUTH is logged and replaced with a fixed default authorisation string so
			' later checks always have a value.
			If AutorizzazioniOperative = "" Then
				MyLocalSettings.Logger.WriteLog("LoadFileWork ERRORE SU Autorizzazioni")
				AutorizzazioniOperative = "I:1|M:0|G:1|A:1|S:0|C:0|"
			End If
			MyLocalSettings.FirstProgressivo = CLng(XMLGetValueNum(odNode, "FIRSTP"))
			' New empty collections replace the old ones, so loading replaces the in-memory work
			' rather than merging with it.
			MyJobLocali = New md_colLocali
			MyJobMovimenti = New md_colMovimenti
			MyJobGuasti = New md_colGuasti
			MyJobMove = New md_colSpostamenti
			MyJobAttivita = New md_colAttivita
			MyJobTodo = New md_colToDo
			MyJobRicambiMove = New md_colRicambioMovimenti
			MyJobQrCode = New md_colQrCodes
			MyJobLetture = New md_colLetture
			MyJobSacchi = New md_colSacchi



			NodeType = "Giri"
			NodeCollection = XMLFileWork.SelectNodes("WORK/GL/GLI")
			If Not NodeCollection Is Nothing Then
				For Each odNode In NodeCollection
					Dim LocKey As String
					' Rounds are keyed "G" plus ID; an ID not present in MyParameters.Giri is
					' skipped.
					LocKey = "G" & XMLGetValue(odNode, "ID")
					NodeType = "Giro " & LocKey
					If MyParameters.Giri.KeyExist(LocKey) Then
						MyParameters.Giri(LocKey).Loaded = True
					End If
				Next
			End If

			Dim LoadLoc As md_clsLocale
			Dim LoadLocQty As Integer
			Dim StepVal As Integer

			NodeType = "Locali"
			NodeCollection = XMLFileWork.SelectNodes("WORK/LOCALI/L")
			If Not NodeCollection Is Nothing Then
				If NodeCollection.Count > 0 Then
					' 70 progress units are shared among the venues and the quotient is rounded to
					' an Integer. With 3 venues 70/3 gives 23, so progress moves to CurStep+23,
					' +46, +69; with 200 venues 0.35 rounds to 0 and the bar stays at CurStep
					' while they load.
					StepVal = 70 / NodeCollection.Count
				End If
				For Each odNode In NodeCollection
					' Add returns the stored venue, which is then checked; a venue whose
					' CheckProgressivo is above zero marks its list entry as used with the marker
					' "INC\".
					LoadLoc = MyJobLocali.Add(GetLocaleClsFromXML(odNode))
					NodeType = "Locale " & LoadLoc.Nome
					LoadLoc.VerificaProgressivi()
					LoadLoc.VerificaSocietaConcessionari()
					If LoadLoc.CheckProgressivo > 0 Then
						MyLocaliLst(LoadLoc.Key).Utilizzato = 1
						MyLocaliLst(LoadLoc.Key).TipoUtilizzo = "INC\"
					End If
					LoadLocQty += 1
					RaiseEvent OnProcess("Lettura WORK", "Caricato il locale: " & vbNewLine & Left(LoadLoc.Nome, 24))
					RaiseEvent OnProgress(CurStep + (StepVal * LoadLocQty), MaxSteps)
					LoadLoc = Nothing
				Next
			End If
			NodeCollection = XMLFileWork.SelectNodes("WORK/GU/GUI")
			Dim LoadGuast As md_clsGuasto
			NodeType = "Guasti"
			If Not NodeCollection Is Nothing Then
				For Each odNode In NodeCollection


					LoadGuast = MyJobGuasti.Add(GetGuastoClsFromXML(odNode))
					Dim LocKey As String
					' Each fault marks its venue in the list: Utilizzato 1, Guasti plus one and
					' "GUA\" appended, so two faults on one venue give a count of 2 and
					' "GUA\GUA\". A venue not yet among the jobs is loaded from the encrypted
					' venue file through the list entry's Index.
					LocKey = "L" & LoadGuast.IdLocale
					NodeType = "Guasto locale " & LoadGuast.IdLocale
					MyLocaliLst(LocKey).Utilizzato = 1
					MyLocaliLst(LocKey).Guasti = MyLocaliLst(LocKey).Guasti + 1
					MyLocaliLst(LocKey).TipoUtilizzo = MyLocaliLst(LocKey).TipoUtilizzo & "GUA\"
					If MyJobLocali.KeyExist(LocKey) = False Then
						NodeType = "Guasto locale " & LoadGuast.IdLocale
						GenFileManager.AddLocaliJob(MyLocaliLst(LocKey).Index, LoadGuast.IdLocale, "Loading Guasti")
					End If
					LoadGuast = Nothing
				Next
				RaiseEvent OnProcess("Lettura WORK", "Carico i guasti")
				RaiseEvent OnProgress(CurStep + 80, MaxSteps)
			End If

			NodeType = "Spostamenti"
			NodeCollection = XMLFileWork.SelectNodes("WORK/SP/SPI")
			Dim LoadSpos As md_clsSpostamento
			If Not NodeCollection Is Nothing Then
				For Each odNode In NodeCollection
					LoadSpos = MyJobMove.Add(GetSpostamentoClsFromXML(odNode))
					' Only endpoints with a positive id and type "1" count as venues; a move
					' between two venues marks both, each gaining one move and "SPO\".
					If LoadSpos.DestinazioneId > 0 And LoadSpos.DestinazioneTipo = "1" Then
						Dim LocKey As String
						LocKey = "L" & LoadSpos.DestinazioneId
						MyLocaliLst(LocKey).Utilizzato = 1
						MyLocaliLst(LocKey).Spostamenti = MyLocaliLst(LocKey).Spostamenti + 1
						MyLocaliLst(LocKey).TipoUtilizzo = MyLocaliLst(LocKey).TipoUtilizzo & "SPO\"
					End If
					If LoadSpos.ProvenienzaId > 0 And LoadSpos.ProvenienzaTipo = "1" Then
						Dim LocKey As String
						LocKey = "L" & LoadSpos.ProvenienzaId
						MyLocaliLst(LocKey).Utilizzato = 1
						MyLocaliLst(LocKey).Spostamenti = MyLocaliLst(LocKey).Spostamenti + 1
						MyLocaliLst(LocKey).TipoUtilizzo = MyLocaliLst(LocKey).TipoUtilizzo & "SPO\"
					End If
					LoadSpos = Nothing
				Next
				RaiseEvent OnProgress(CurStep + 90, MaxSteps)
				RaiseEvent OnProcess("Lettura WORK", "Carico gli spostamenti")
				' The warehouse is needed only when there are moves, so it is loaded here and
				' otherwise left for the first warehouse request.
				If MyJobMove.Count > 0 Then
					RaiseEvent OnProgress(CurStep + 95, MaxSteps)
					RaiseEvent OnProcess("Lettura WORK", "Carico il magazzino spostamenti")
					LoadFileMagazzino()
				End If
			End If

			NodeType = "Attivita"
			NodeCollection = XMLFileWork.SelectNodes("WORK/AT/ATI")
			If Not NodeCollection Is Nothing Then
				For Each odNode In NodeCollection
					MyJobAttivita.Add(GetAttivitaClsFromXML(odNode))
				Next
				RaiseEvent OnProcess("Lettura WORK", "Carico le attività")
			End If

			Dim LoadTodo As md_clsToDo
			NodeCollection = XMLFileWork.SelectNodes("WORK/TD/TDI")
			If Not NodeCollection Is Nothing Then
				For Each odNode In NodeCollection
					LoadTodo = MyJobTodo.Add(GetTodoClsFromXML(odNode))
					Dim LocKey As String
					LocKey = "L" & LoadTodo.Idlocale
					MyLocaliLst(LocKey).Utilizzato = 1
					MyLocaliLst(LocKey).Todo = MyLocaliLst(LocKey).Todo + 1
					MyLocaliLst(LocKey).TipoUtilizzo = MyLocaliLst(LocKey).TipoUtilizzo & "TODO\"
					LoadTodo = Nothing
				Next
			End If
			NodeType = "Movimenti"
			NodeCollection = XMLFileWork.SelectNodes("WORK/MV/MVI")
			If Not NodeCollection Is Nothing Then
				For Each odNode In NodeCollection
					MyJobMovimenti.Add(GetMovimentoClsFromXML(odNode))
				Next
			End If

			NodeType = "Ricambi Movimenti"
			NodeCollection = XMLFileWork.SelectNodes("WORK/MA/MAI")
			If Not NodeCollection Is Nothing Then
				For Each odNode In NodeCollection
					MyJobRicambiMove.Add(GetRicambioMoveClsFromXML(odNode))
				Next
				RaiseEvent OnProcess("Lettura WORK", "Carico i movimenti ricambi")
			End If

			NodeType = "QrCode"
			NodeCollection = XMLFileWork.SelectNodes("WORK/QR/QRI")
			If Not NodeCollection Is Nothing Then
				For Each odNode In NodeCollection
					MyJobQrCode.Add(GetQrCodeClsFromXML(odNode))
				Next
				RaiseEvent OnProcess("Lettura WORK", "Carico le letture QrCode")
			End If

			NodeType = "Letture"
			NodeCollection = XMLFileWork.SelectNodes("WORK/LS/LSI")
			If Not NodeCollection Is Nothing Then
				For Each odNode In NodeCollection
					MyJobLetture.Add(GetLettureClsFromXML(odNode))
				Next
				RaiseEvent OnProcess("Lettura WORK", "Carico le letture seriali")
			End If
			NodeType = "Sacchi"
			NodeCollection = XMLFileWork.SelectNodes("WORK/SAC/SACI")
			If Not NodeCollection Is Nothing Then
				For Each odNode In NodeCollection
					MyJobSacchi.Add(GetSaccoClsFromXML(odNode))
				Next
				RaiseEvent OnProcess("Lettura WORK", "Carico i sacchi contati")
			End If

			NodeType = "Aggiornamento saldi cassa"
			' Called only after every collection is filled, so the cash balances see all venues
			' and movements.
			AggiornaSaldoCassa()
			' work.bck is refreshed only after the whole file has loaded, so it always holds a
			' file that loaded fully.
			File.Copy(AppPath & fn_work, AppPath & "\stuff\recovery\work.bck", True)

			workIsLoaded = True
		Catch ex As Exception
			' On any error workIsLoaded stays False and the collections keep whatever was read so
			' far; NodeType names the section, for example "Locale" plus the venue name.
			Dim MyError As New md_clsErrore("LoadFileWork", "Errore lettura file dati lavoro: " & NodeType, True, Err)
			MyError = Nothing
		End Try
		MyLocalSettings.Logger.WriteLog("LoadFileWork Complete [Locali:" & MyJobLocali.Count & ", Guasti:" & MyJobGuasti.Count & ", Spostamenti:" & MyJobMove.Count & ", Attivita:" & MyJobAttivita.Count & "]")
	End Sub

	''' <summary>
	''' Fetches one venue from the web service by its IdDb and adds it both to the jobs and to the
	''' venue list, then saves the work file and the list. SkipOnSave is forced False so
	''' SaveFileWork always keeps it. A reply without LOCALI/L shows a message, logs the raw reply
	''' and changes nothing.
	''' </summary>
	Public Sub AddLocaliNew(ByRef LocaleListItem As md_clsLocaliListItem)
		Dim XMLStringWs As String
		Dim XMLDocWs As XmlDocument
		XMLStringWs = ModWsAuto.silWS_GetLocaleForUpdate(LocaleListItem.IdDb)
		XMLDocWs = New XmlDocument
		' No resolver, so nothing external referenced by the reply is fetched while it is parsed.
		XMLDocWs.XmlResolver = Nothing
		Try
			XMLDocWs.LoadXml(XMLStringWs)

			If XMLDocWs.SelectSingleNode("LOCALI/L") Is Nothing Then
				MsgBox("Non è stato possibile aggiornare il locale", MsgBoxStyle.Information)
				MyLocalSettings.Logger.WriteLog("WS GETLOCALE [" & XMLStringWs & "]")
				Exit Sub
			End If
			Dim LocaleNew As md_clsLocale
			LocaleNew = New md_clsLocale
			LocaleNew = GenFileManager.GetLocaleClsFromXML(XMLDocWs.SelectSingleNode("LOCALI/L"))
			LocaleNew.SkipOnSave = False
			MyJobLocali.Add(LocaleNew)
			LocaleListItem.TipoUtilizzo = "INC"
			LocaleListItem.Utilizzato = CByte(1)
			' The list entry is ByRef; its usage fields are set from the fetched venue before it
			' is added to MyLocaliLst.
			LocaleListItem.Apparecchi = LocaleNew.Apparecchi.Count
			MyLocaliLst.Add(LocaleListItem)
			SaveFileWork("Aggiunta nuovo Locale " & LocaleNew.Nome)
			SaveLocaliList()
		Catch ex As Exception
			MyLocalSettings.Logger.WriteLog("AddLocaliNew - Errore " & Err.Description & Chr(13) & Chr(10) & XMLStringWs)
			MsgBox("Errore dati ricevuti.", MsgBoxStyle.Critical)
		End Try
	End Sub

	''' <summary>
	''' Same flow as AddLocaliNew, but for a venue known only by id: the list entry is built here
	''' from the fetched venue's name, locality and address. WsGetWork uses it for venues missing
	''' from MyLocaliLst.
	''' </summary>
	Public Sub AddLocaleUpdate(ByVal IdLocale As Long)

		Dim XMLStringWs As String
		Dim XMLDocWs As XmlDocument
		Dim LocaleNew As md_clsLocale
		XMLStringWs = ModWsAuto.silWS_GetLocaleForUpdate(IdLocale)
		XMLDocWs = New XmlDocument
		XMLDocWs.XmlResolver = Nothing
		Try
			XMLDocWs.LoadXml(XMLStringWs)


			If XMLDocWs.SelectSingleNode("LOCALI/L") Is Nothing Then
				MsgBox("Non è stato possibile aggiornare il locale", MsgBoxStyle.Information)
				MyLocalSettings.Logger.WriteLog("WS GETLOCALE [" & XMLStringWs & "]")
				Exit Sub
			End If

			LocaleNew = New md_clsLocale
			LocaleNew = GenFileManager.GetLocaleClsFromXML(XMLDocWs.SelectSingleNode("LOCALI/L"))
			LocaleNew.SkipOnSave = False
			MyJobLocali.Add(LocaleNew)
			Dim Oldi As New md_clsLocaliListItem
			Oldi.TipoUtilizzo = "INC"
			Oldi.Utilizzato = CByte(1)
			Oldi.Apparecchi = LocaleNew.Apparecchi.Count
			Oldi.IdDb = IdLocale
			Oldi.Nome = LocaleNew.Nome
			Oldi.Localita = LocaleNew.Localita
			Oldi.Indirizzo = LocaleNew.Indirizzo
			MyLocaliLst.Add(Oldi)
			SaveFileWork("Aggiunto nuovo Locale da lavorare")
			SaveLocaliList()
		Catch ex As Exception
			MsgBox("Errore dati ricevuti", MsgBoxStyle.Critical)
		End Try
	End Sub

	''' <summary>
	''' Adds one venue to the jobs from the encrypted venue file. It does nothing when the venue is
	''' already a job, when locali.lstc is missing or when Index is 0. Index is the 1-based position
	''' given by CreateLocaliLst, so the node is Item(Index - 1); the ID found there must equal
	''' IdDb, else a mismatch is reported and nothing is added. For Index 3 and IdDb 40, the third L
	''' node is used only if its ID is 40.
	''' </summary>
	Public Sub AddLocaliJob(ByVal Index As Integer, ByVal IdDb As Long, ByVal ProceduraCaller As String)

		Try
			If MyJobLocali.KeyExist("L" & IdDb) Then
				Exit Sub
			End If


			If Not FileExist(AppPath & "\stuff\data\locali.lstc") Then
				MyLocalSettings.Logger.WriteLog("ERRORE AddLocaliJob: File criptato mancante ")
				Exit Sub
			End If

			If Index = 0 Then
				MyLocalSettings.Logger.WriteLog("ERRORE AddLocaliJob: Indice=0")
				Exit Sub
			End If

			' Decrypts once and keeps the document; on a failed decrypt the field goes back to
			' Nothing so the next call retries.
			If XMLFileLocali Is Nothing Then
				XMLFileLocali = New XmlDocument
				Dim aoCript As New md_clsAloCrypt
				If aoCript.decrypt3DESToXmlDoc(True, AppPath & "\stuff\data\locali.lstc", XMLFileLocali) = False Then
					MyLocalSettings.Logger.WriteLog("ERRORE AddLocaliJob: Errore di decriptaggio")
					XMLFileLocali = Nothing
					Exit Sub
				End If
			End If
			Dim NodeCollection As XmlNodeList
			Dim odNode As XmlNode
			NodeCollection = XMLFileLocali.SelectNodes("LOCALI/L")
			odNode = NodeCollection.Item(Index - 1)
			If IdDb = XMLGetValueNum(odNode, "ID") Then
				MyJobLocali.Add(GetLocaleClsFromXML(odNode))
			Else
				Dim MyError As New md_clsErrore("AddLocaliJob (" & ProceduraCaller & ")", "Dati disallineati: ID(Lista Locali): " & IdDb & " ID(XML): " & XMLGetValueNum(odNode, "ID") & " Indice:" & Index, False, Err)
				MyError = Nothing
			End If

		Catch ex As XmlException
			Dim MyError As New md_clsErrore("AddLocaliJob", "Errore aggiunta locale", True, Err)
			MyError = Nothing
		End Try
	End Sub

	''' <summary>
	''' Builds MyLocaliLst from the decrypted venue file with all usage counters at zero. Index
	''' counts from 1 in document order, which AddLocaliJob relies on to find the same node again.
	''' Apparecchi is the number of child nodes under the venue's APP element. An early exit leaves
	''' localiListIsLoaded False and MyLocaliLst unchanged.
	''' </summary>
	Public Sub CreateLocaliLst()
		localiListIsLoaded = False
		Try
			If FileExist(AppPath & "\stuff\data\locali.lstc") = False Then
				Exit Sub

			End If
			XMLFileLocali = New XmlDocument
			Dim aoCript As New md_clsAloCrypt
			If aoCript.decrypt3DESToXmlDoc(True, AppPath & "\stuff\data\locali.lstc", XMLFileLocali) = False Then
				Exit Sub
			End If
			Dim NodeCollection As XmlNodeList
			Dim odNode As XmlNode
			Dim CurLoc As String
			Dim CurIndex As Integer
			MyLocaliLst = New md_colLocaliList
			NodeCollection = XMLFileLocali.SelectNodes("LOCALI/L")
			MyLocalSettings.Logger.WriteLog("CreateLocaliLst Start")
			If Not NodeCollection Is Nothing Then
				Dim CurLoadLoc As md_clsLocaliListItem
				For Each odNode In NodeCollection
					CurLoc = XMLGetValue(odNode, "ID")
					CurLoadLoc = MyLocaliLst.Add(CurLoc)
					CurIndex += 1
					CurLoadLoc.Nome = XMLGetValue(odNode, "NOME")
					CurLoadLoc.Indirizzo = XMLGetValue(odNode, "IND")
					' The tag is spelled LOCALIITA here, matching GetLocaleClsFromXML and
					' SetXMLClsLocale; the saved list uses LOC instead.
					CurLoadLoc.Localita = XMLGetValue(odNode, "LOCALIITA")
					CurLoadLoc.Apparecchi = odNode.SelectSingleNode("APP").ChildNodes.Count
					CurLoadLoc.Index = CurIndex
					CurLoadLoc.Guasti = 0
					CurLoadLoc.Todo = 0
					CurLoadLoc.Spostamenti = 0
					CurLoadLoc.Utilizzato = 0
					CurLoadLoc.TipoUtilizzo = ""
					CurLoadLoc = Nothing

				Next
			End If
			localiListIsLoaded = True
			MyLocalSettings.Logger.WriteLog("CreateLocaliLst Complete (" & MyLocaliLst.count & ")")
		Catch ex As XmlException
			Dim MyError As New md_clsErrore("CreateLocaliLst", "Errore creazione file locali generale", True, Err)
			MyError = Nothing
		End Try
	End Sub

	''' <summary>
	''' Writes MyLocaliLst in collection order to the plain localilist.lst, including the usage
	''' counters and markers; LoadLocaliList reads the same tags back, so Index stays aligned with
	''' this order.
	''' </summary>
	Public Sub SaveLocaliList()
		Dim w_XmlWrtSett As Xml.XmlWriterSettings
		w_XmlWrtSett = New System.Xml.XmlWriterSettings
		w_XmlWrtSett.Indent = True
		w_XmlWrtSett.IndentChars = " "
		Using w_Writer As XmlWriter = XmlWriter.Create(AppPath & fn_LocaliList, w_XmlWrtSett)
			Dim LocalsCounter As Integer
			MyLocalSettings.Logger.WriteLog("SaveLocaliList Start")
			w_Writer.WriteStartDocument()
			w_Writer.WriteStartElement("LOCLST")
			For LocalsCounter = 1 To MyLocaliLst.Count
				w_Writer.WriteStartElement("LL")
				w_Writer.WriteElementString("ID", CStr(MyLocaliLst(LocalsCounter).IdDb))
				w_Writer.WriteElementString("NOME", MyLocaliLst(LocalsCounter).Nome)
				w_Writer.WriteElementString("IND", MyLocaliLst(LocalsCounter).Indirizzo)
				w_Writer.WriteElementString("LOC", MyLocaliLst(LocalsCounter).Localita)
				w_Writer.WriteElementString("AWP", CStr(MyLocaliLst(LocalsCounter).Apparecchi))
				w_Writer.WriteElementString("GUA", CStr(MyLocaliLst(LocalsCounter).Guasti))
				w_Writer.WriteElementString("TODO", CStr(MyLocaliLst(LocalsCounter).Todo))
				w_Writer.WriteElementString("MOVE", CStr(MyLocaliLst(LocalsCounter).Spostamenti))
				w_Writer.WriteElementString("USATO", CStr(MyLocaliLst(LocalsCounter).Utilizzato))
				w_Writer.WriteElementString("TPUSO", MyLocaliLst(LocalsCounter).TipoUtilizzo)
				w_Writer.WriteEndElement()
			Next
			w_Writer.WriteEndElement()
			w_Writer.WriteEndDocument()
			MyLocalSettings.Logger.WriteLog("SaveLocaliList Complete")
		End Using
	End Sub

	''' <summary>
	''' Builds a separate list from a LOCLST/LL string without touching MyLocaliLst. An empty string
	''' gives an empty collection. Every entry is marked "WEB" and USATO is kept; AWP is not read.
	''' Val of a missing USATO gives 0.
	''' </summary>
	Public Function LoadLocaliList_XML(ByVal sString As String) As md_colLocaliList
		LoadLocaliList_XML = New md_colLocaliList
		If sString.Length = 0 Then
			Exit Function
		End If
		Dim XMLDocLocali As XmlDocument

		XMLDocLocali = New XmlDocument
		XMLDocLocali.LoadXml(sString)

		Dim NodeCollection As XmlNodeList
		Dim odNode As XmlNode
		Dim CurLoc As String
		Dim CurIndex As Integer
		NodeCollection = XMLDocLocali.SelectNodes("LOCLST/LL")
		If Not NodeCollection Is Nothing Then
			Dim CurLoadLoc As md_clsLocaliListItem
			For Each odNode In NodeCollection
				CurLoc = XMLGetValue(odNode, "ID")
				CurLoadLoc = LoadLocaliList_XML.Add(CurLoc)
				CurIndex += CInt(1)
				CurLoadLoc.Nome = XMLGetValue(odNode, "NOME")
				CurLoadLoc.Indirizzo = XMLGetValue(odNode, "IND")
				CurLoadLoc.Localita = XMLGetValue(odNode, "LOC")
				CurLoadLoc.Index = CurIndex
				CurLoadLoc.Guasti = 0
				CurLoadLoc.Todo = 0
				CurLoadLoc.Spostamenti = 0
				CurLoadLoc.Utilizzato = CByte(Val(XMLGetValue(odNode, "USATO")))
				CurLoadLoc.TipoUtilizzo = "WEB"
				CurLoadLoc = Nothing
			Next
		End If
		Return LoadLocaliList_XML
	End Function

	Public Sub LoadLocaliList()
		MyLocalSettings.Logger.WriteLog("LoadLocaliList Start")
		localiListIsLoaded = False
		Try
			If FileExist(AppPath & fn_LocaliList) = False Then
				Exit Sub
			End If

			Dim XMLDocLocali As XmlDocument
			XMLDocLocali = New XmlDocument
			XMLDocLocali.Load(AppPath & fn_LocaliList)

			Dim NodeCollection As XmlNodeList
			Dim odNode As XmlNode
			Dim CurLoc As String
			Dim CurIndex As Integer
			MyLocaliLst = New md_colLocaliList
			NodeCollection = XMLDocLocali.SelectNodes("LOCLST/LL")
			If Not NodeCollection Is Nothing Then
				Dim CurLoadLoc As md_clsLocaliListItem
				For Each odNode In NodeCollection
					CurLoc = XMLGetValue(odNode, "ID")
					CurLoadLoc = MyLocaliLst.Add(CurLoc)
					CurIndex += CInt(1)
					CurLoadLoc.Nome = XMLGetValue(odNode, "NOME")
					CurLoadLoc.Indirizzo = XMLGetValue(odNode, "IND")
					CurLoadLoc.Localita = XMLGetValue(odNode, "LOC")
					CurLoadLoc.Apparecchi = CInt(Val(XMLGetValue(odNode, "AWP")))
					CurLoadLoc.Index = CurIndex
					CurLoadLoc.Guasti = 0
					CurLoadLoc.Todo = 0
					CurLoadLoc.Spostamenti = 0
					CurLoadLoc.Utilizzato = CByte(Val(XMLGetValue(odNode, "USATO")))
					CurLoadLoc.TipoUtilizzo = XMLGetValue(odNode, "TPUSO")
					CurLoadLoc = Nothing
				Next
			End If
			localiListIsLoaded = True
		Catch ex As XmlException
			Dim MyError As New md_clsErrore("LoadlocaliList", "Errore lettura file locali generale", True, Err)
			MyError = Nothing
		End Try
		MyLocalSettings.Logger.WriteLog("LoadLocaliList complete (" & MyLocaliLst.Count & ")")
	End Sub

	''' <summary>
	''' Maps one venue element to an md_clsLocale, tag for tag with SetXMLClsLocale so a save and
	''' load keep every field. Nested lists become collections that are empty when their elements
	''' are absent. Any exception is logged with NodeType and the partly filled venue is still
	''' returned, so callers always receive an object.
	''' </summary>
	Function GetLocaleClsFromXML(ByVal MyNode As XmlNode) As md_clsLocale

		Dim NewLocale As New md_clsLocale
		Dim NewAppecchio As New md_clsApparecchio
		Dim NewChange As md_clsChange
		Dim NewCode As md_clsCodiceAutorizzazione
		Dim MyNodeColApp As XmlNodeList
		Dim MyNodeColLs As XmlNodeList
		Dim CurAppNode As XmlNode
		Dim CurNode As XmlNode
		Dim NodeType As String
		NodeType = " Start"
		Try
			With NewLocale
				.IdDb = XMLGetValue(MyNode, "ID")
				.Key = "L" & .IdDb
				NodeType = "Inizio Locale [" & .Key & "]"
				.Nome = XMLGetValue(MyNode, "NOME")
				.VESE = XMLGetValue(MyNode, "VESE")
				.Denominazione = XMLGetValue(MyNode, "RAGSOC")
				.Indirizzo = XMLGetValue(MyNode, "IND")
				.CAP = XMLGetValue(MyNode, "CAP")
				.Localita = XMLGetValue(MyNode, "LOCALIITA")
				.Provincia = XMLGetValue(MyNode, "PROV")
				.PI = XMLGetValue(MyNode, "PI")
				.IndirizzoFiscale = XMLGetValue(MyNode, "INDL")
				.LocalitaFiscale = XMLGetValue(MyNode, "LOCALITAL")
				.IBAN = XMLGetValue(MyNode, "IBAN")
				.Zona = XMLGetValue(MyNode, "ZONA")
				.BarCode = XMLGetValue(MyNode, "BARCODE")
				.Telefono = XMLGetValue(MyNode, "TEL")
				.SMSNumber = XMLGetValue(MyNode, "CELL")
				.Email = XMLGetValue(MyNode, "EMAIL")
				.Chiusura = XMLGetValue(MyNode, "CHIUSURA")
				.DataIncassoPrecedente = XMLGetValue(MyNode, "DATAINCPREC")
				.DataIncasso = XMLGetValue(MyNode, "DATAINC")
				.bIncassaTuttoComma7 = CByte(XMLGetValueNum(MyNode, "INCTUTTO7"))
				.PercentualeSulNetto = CByte(XMLGetValueNum(MyNode, "PERNETTO"))
				.bPrelevaTutto = CByte(XMLGetValueNum(MyNode, "PRELEVATUTTO"))
				''%CALCOLO AGGIORNATO
				.PercentualeAltri = CSng(XMLGetValueNum(MyNode, "PERCALTRI"))
				.PercentualeC6 = CSng(XMLGetValueNum(MyNode, "PERCC6"))
				.PercentualeRete = CSng(XMLGetValueNum(MyNode, "PERCRETE"))
				.PercentualeHopper = CSng(XMLGetValueNum(MyNode, "PERCHOPPER"))
				.IdProfilo = CLng(XMLGetValueNum(MyNode, "IDPROFILO"))
				.IdAgente = CLng(XMLGetValueNum(MyNode, "IDAGENTE"))
				.IdSocieta = CLng(XMLGetValueNum(MyNode, "IDSOC"))
				.Note = XMLGetValue(MyNode, "NOTE")
				.Latitudine = CSng(XMLGetValueNum(MyNode, "LAT"))
				.Longitudine = CSng(XMLGetValueNum(MyNode, "LONG"))

				'DEVICE STUFF ****************************************
				NodeType = "Legge Stabilita locale [" & .Key & "]"
				' Each nested list is recreated even when empty, so SetXMLClsLocale can always
				' read its Count.
				MyNodeColLs = MyNode.SelectNodes("LDS/LS")
				.LeggeStabilita = New md_colLeggeStabilita
				If Not MyNodeColLs Is Nothing Then
					For Each CurNode In MyNodeColLs
						.LeggeStabilita.Add(GetLeggeStabilitaClsFromXML(CurNode))
					Next
				End If
				NodeType = "Sospesi locale [" & .Key & "]"
				MyNodeColLs = MyNode.SelectNodes("SOSP/SOSPI")
				.Sospesi = New md_colSospesi
				If Not MyNodeColLs Is Nothing Then
					For Each CurNode In MyNodeColLs
						.Sospesi.Add(GetSospesoClsFromXML(CurNode))
					Next
				End If
				'Gestione acconti
				NodeType = "Acconti Locale [" & .Key & "]"
				MyNodeColLs = MyNode.SelectNodes("ACC/ACCI")
				.Acconti = New md_colAcconti
				If Not MyNodeColLs Is Nothing Then
					For Each CurNode In MyNodeColLs
						.Acconti.Add(GetAccontoClsFromXML(CurNode))
					Next
				End If

				'Gestione Sconti
				NodeType = "Sconti Locale [" & .Key & "]"
				MyNodeColLs = MyNode.SelectNodes("SCO/SCOI")
				.Sconti = New md_colSconti
				If Not MyNodeColLs Is Nothing Then
					For Each CurNode In MyNodeColLs
						.Sconti.Add(GetScontoClsFromXML(CurNode))
					Next
				End If

				'Gestione Codici autorizzazione
				MyNodeColLs = MyNode.SelectNodes("COA/COAI")
				.CodiciAutorizzazione = New md_colCodiciAutorizzazione
				If Not MyNodeColLs Is Nothing Then
					For Each CurNode In MyNodeColLs
						NewCode = New md_clsCodiceAutorizzazione
						NewCode.Codice = XMLGetValue(CurNode, "CODE")
						NewCode.Tipo = XMLGetValue(CurNode, "TP")
						.CodiciAutorizzazione.Add(NewCode)
					Next
				End If
				'DEVICE STUFF ****************************************

				NodeType = "Dati Locale sul device [" & .Key & "]"
				.ImportoAssegni = XMLGetValueNum(MyNode, "IMPASS")
				'la typeof garantisce che se il numero bolletta e' messo in formato
				'numerico viene comunque mandato un valore altrimenti un mandato senza
				'bolletta causerebbe una differenza nei totali
				.BollettaIncasso = CStr(XMLGetValueNum(MyNode, "BOLLET"))
				' DATAINC is read a second time; SetXMLClsLocale also writes it twice, in the
				' header block and next to BOLLET.
				.DataIncasso = XMLGetValue(MyNode, "DATAINC")
				.ToSend = CByte(XMLGetValueNum(MyNode, "TOS"))

				MyNodeColApp = MyNode.SelectNodes("APP/A")
				.Apparecchi = New md_colApparecchi
				If Not MyNodeColApp Is Nothing Then
					For Each CurAppNode In MyNodeColApp
						NewAppecchio = New md_clsApparecchio
						NewAppecchio.IdDb = CStr(XMLGetValueNum(CurAppNode, "ID"))
						NodeType = "  Inizio Apparecchio [" & NewAppecchio.IdDb & "]"
						NewAppecchio.Nome = XMLGetValue(CurAppNode, "NOME")
						NewAppecchio.Codice = XMLGetValue(CurAppNode, "CODE")
						NewAppecchio.Identificativo = XMLGetValue(CurAppNode, "IDENT")
						NewAppecchio.NullaOsta = XMLGetValue(CurAppNode, "NO")
						NewAppecchio.Categoria = XMLGetValue(CurAppNode, "CAT")
						' Numeric codes are cast straight to the enums; a value with no named
						' member is kept as that number.
						NewAppecchio.Comma = CType(XMLGetValueNum(CurAppNode, "COMMA"), ndEnumCls.nolCommaEnum)
						NewAppecchio.Tipo = CType(XMLGetValueNum(CurAppNode, "TP"), ndEnumCls.nolTipoEnum)
						NodeType = "  Fine valori anagrafici Apparecchio [" & NewAppecchio.IdDb & "]"
						NewAppecchio.DataUltimoIncasso = XMLGetValue(CurAppNode, "DTUINC")
						NewAppecchio.DataInstallazione = XMLGetValue(CurAppNode, "DTINST")
						NewAppecchio.DataLetturaConcessionario = XMLGetValue(CurAppNode, "DTLETT")
						NodeType = "  Fine valori data Apparecchio [" & NewAppecchio.IdDb & "]"
						NewAppecchio.TipoIncasso = CInt(XMLGetValueNum(CurAppNode, "TPINC"))
						NewAppecchio.IdSocieta = CLng(XMLGetValueNum(CurAppNode, "IDSOC"))
						NewAppecchio.IdAssociato = CLng(XMLGetValueNum(CurAppNode, "IDASS"))
						NewAppecchio.IdConcessionario = CLng(XMLGetValueNum(CurAppNode, "IDCON"))
						NodeType = "  Fine FK Apparecchio [" & NewAppecchio.IdDb & "]"

						NewAppecchio.PercLocaleSuNetto = CType(XMLGetValueNum(CurAppNode, "PERCNETTO"), ndEnumCls.nolPercentualeSuNettoEnum)
						NewAppecchio.PercTassePreu = XMLGetValueNum(CurAppNode, "PREU")
						NewAppecchio.PercTasseAAMS = XMLGetValueNum(CurAppNode, "AAMS")
						NewAppecchio.PercDivisione = XMLGetValueNum(CurAppNode, "PERDIV")
						NewAppecchio.PercRete = XMLGetValueNum(CurAppNode, "PERRETE")
						NewAppecchio.ReteImportoFisso = XMLGetValueNum(CurAppNode, "RETEFISSO")
						NewAppecchio.ReteTipo = CType(XMLGetValueNum(CurAppNode, "RETETIPO"), ndEnumCls.nolTipoReteEnum)

						NodeType = "  Fine valori perc calcolo Apparecchio [" & NewAppecchio.IdDb & "]"
						NewAppecchio.HopperId = CStr(XMLGetValueNum(CurAppNode, "HID"))
						NewAppecchio.HopperSaldoSoc = XMLGetValueNum(CurAppNode, "HSS")
						NewAppecchio.HopperSaldoLoc = XMLGetValueNum(CurAppNode, "HSL")
						NewAppecchio.HopperSaldoRefillSoc = XMLGetValueNum(CurAppNode, "HRS")
						NewAppecchio.HopperSaldoRefillLoc = XMLGetValueNum(CurAppNode, "HRL")
						NodeType = "  Fine valori Hopper Apparecchio [" & NewAppecchio.IdDb & "]"

						'DEVICE Stuff ****************************************
						NewAppecchio.DataIncasso = XMLGetValue(CurAppNode, "DTINC")
						NewAppecchio.Progressivo = CLng(XMLGetValueNum(CurAppNode, "PROG"))

						NewAppecchio.ReteImporto = XMLGetValueNum(CurAppNode, "RETEIMP")

						NewAppecchio.HopperChiuso = CByte(XMLGetValueNum(CurAppNode, "HCLO"))
						NewAppecchio.HopperContato = CByte(XMLGetValueNum(CurAppNode, "HCONT"))
						NewAppecchio.RientroHopper = XMLGetValueNum(CurAppNode, "HRIE")
						NewAppecchio.DisplayCassetto = XMLGetValueNum(CurAppNode, "DISCAS")
						NewAppecchio.DisplaySaldoHopper = XMLGetValueNum(CurAppNode, "DISHOP")
						NewAppecchio.RefillSocieta = XMLGetValueNum(CurAppNode, "REFS")
						NewAppecchio.RefillLocale = XMLGetValueNum(CurAppNode, "REFL")
						NewAppecchio.RefillRimborsati = XMLGetValueNum(CurAppNode, "REFPA")
						NewAppecchio.Scarto = XMLGetValueNum(CurAppNode, "SCARTO")
						NewAppecchio.TipoScarto = XMLGetValue(CurAppNode, "IDSCARTO")
						NewAppecchio.Bonus = XMLGetValueNum(CurAppNode, "BONUS")
						NewAppecchio.NoConteggio = CByte(XMLGetValueNum(CurAppNode, "NOCON"))
						NewAppecchio.LetturaAutomatica = CByte(XMLGetValueNum(CurAppNode, "LETAUT"))
						NewAppecchio.IdIncassoSospeso = CLng(XMLGetValueNum(CurAppNode, "IDINSO"))
						NewAppecchio.NonIncassabile = CByte(XMLGetValueNum(CurAppNode, "NONINC"))
						MyNodeColLs = CurAppNode.SelectNodes("CNT/CNTI")
						NewAppecchio.Contatori = New md_colContatori
						NewAppecchio.ContatoriHopper = New md_colContatori
						NodeType = "  Fine valori Calcolo [" & NewAppecchio.IdDb & "]"
						If Not MyNodeColLs Is Nothing Then
							For Each CurNode In MyNodeColLs
								' Counters whose TP starts with "H" go to ContatoriHopper, all
								' others to Contatori. SetXMLClsApparecchi writes both lists into
								' one CNT element, so this split is what separates them again on
								' every load.
								If Mid(XMLGetValue(CurNode, "TP"), 1, 1) = "H" Then
									NewAppecchio.ContatoriHopper.Add(GetContatoreClsFromXML(CurNode))
								Else
									NewAppecchio.Contatori.Add(GetContatoreClsFromXML(CurNode))
								End If
								'Contatori
							Next
						End If
						NodeType = "  Fine valori contatori Apparecchio [" & NewAppecchio.IdDb & "]"

						'Gestione acconti
						MyNodeColLs = CurAppNode.SelectNodes("ACC/ACCI")
						NewAppecchio.Acconti = New md_colAcconti
						If Not MyNodeColLs Is Nothing Then
							For Each CurNode In MyNodeColLs
								NewAppecchio.Acconti.Add(GetAccontoClsFromXML(CurNode))
							Next
						End If
						'DEVICE STUFF ****************************************

						NodeType = "  Fine acconti Apparecchio [" & NewAppecchio.IdDb & "]"
						MyNodeColLs = CurAppNode.SelectNodes("RIC/R")
						NewAppecchio.Ricambi = New md_colRicambi
						If Not MyNodeColLs Is Nothing Then
							For Each CurNode In MyNodeColLs
								NewAppecchio.Ricambi.Add(GetRicambioClsFromXML(CurNode))
							Next
						End If
						MyNodeColLs = CurAppNode.SelectNodes("CHA/CHAI")
						NewAppecchio.Change = New md_colChange
						If Not MyNodeColLs Is Nothing Then
							For Each CurNode In MyNodeColLs
								NewChange = New md_clsChange
								NewChange.Tipo = XMLGetValue(CurNode, "TP")
								NewChange.Taglio = XMLGetValue(CurNode, "TAG")
								' CDbl needs a number here; an empty IMP raises, and the outer
								' Catch logs it and returns the venue as far as it was read.
								NewChange.Importo = CDbl(XMLGetValue(CurNode, "IMP"))
								' Change items are added from their three values rather than as
								' the md_clsChange object built above.
								NewAppecchio.Change.Add(NewChange.Taglio,
								 NewChange.Importo, NewChange.Tipo)
							Next
						End If
						NodeType = "  Prima di aggiungere apparecchio a collezione: " & NewAppecchio.Nome
						.Apparecchi.Add(NewAppecchio)
					Next
				End If

				MyNodeColLs = MyNode.SelectNodes("RIC/R")
				.Ricambi = New md_colRicambi
				If Not MyNodeColLs Is Nothing Then
					For Each CurNode In MyNodeColLs
						.Ricambi.Add(GetRicambioClsFromXML(CurNode))
					Next
				End If

				' Called only after every collection of the venue is filled.
				.UpdateCaptionPrelievoLDS()

			End With

		Catch ex As Exception
			MyLocalSettings.Logger.WriteLog("Errore Read Locale: " & NewLocale.Nome & " punto [" & NodeType & "] " & Err.Description)
		End Try
		Return NewLocale

	End Function

	''' <summary>
	''' Reverse of SetXMLClsGuasto; counters are not split by type here, unlike venues and moves.
	''' </summary>
	Private Function GetGuastoClsFromXML(ByVal MyNode As XmlNode) As md_clsGuasto
		Dim NewGuasto As New md_clsGuasto
		Dim CurNode As XmlNode
		Dim MyNodeColLs As XmlNodeList
		With NewGuasto
			.IdGuasto = CLng(XMLGetValueNum(MyNode, "ID"))
			.IdLocale = CLng(XMLGetValueNum(MyNode, "IDL"))
			.DataOraApertura = XMLGetValue(MyNode, "DATAA")
			.DataOraChiusura = XMLGetValue(MyNode, "DATAC")
			.DataOraLavorazione = XMLGetValue(MyNode, "DATAL")
			.StatoGuasto = XMLGetValue(MyNode, "STATOG")
			.StatoMacchina = XMLGetValue(MyNode, "STATON")
			.Descrizione = XMLGetValue(MyNode, "DESCR")
			.ApparecchioId = CLng(XMLGetValueNum(MyNode, "APPID"))
			.ApparecchioCategoria = XMLGetValue(MyNode, "APPTP")
			.RiferimentoTK = XMLGetValue(MyNode, "RIF")
			.LivelloUrgenza = XMLGetValue(MyNode, "LIVU")
			.SegnalatoDa = CLng(XMLGetValueNum(MyNode, "PARGUASTO"))
			.IdTecnico = CLng(XMLGetValueNum(MyNode, "IDTEC"))
			.IdTipoIntervento = CLng(XMLGetValueNum(MyNode, "PARINT"))
			.Progressivo = CLng(XMLGetValueNum(MyNode, "PROG"))
			.NoteIntervento = XMLGetValue(MyNode, "NOTE")
			.ToSend = CByte(XMLGetValueNum(MyNode, "TOS"))
			'Contatori
			MyNodeColLs = MyNode.SelectNodes("CNT/CNTI")
			.Contatori = New md_colContatori
			If Not MyNodeColLs Is Nothing Then
				For Each CurNode In MyNodeColLs
					.Contatori.Add(GetContatoreClsFromXML(CurNode))
				Next
			End If
		End With
		Return NewGuasto
	End Function

	''' <summary>
	''' Reverse of SetXMLClsSpostamento, with the same "H" prefix split of counters used for
	''' machines.
	''' </summary>
	Private Function GetSpostamentoClsFromXML(ByVal MyNode As XmlNode) As md_clsSpostamento
		Dim NewSpostamento As New md_clsSpostamento
		Dim CurNode As XmlNode
		Dim MyNodeColLs As XmlNodeList
		With NewSpostamento
			.PianificazioneId = CLng(XMLGetValueNum(MyNode, "ID"))
			.ApparecchioId = CLng(XMLGetValueNum(MyNode, "APPID"))
			.ApparecchioTipo = XMLGetValue(MyNode, "APPTP")
			.Progressivo = CLng(XMLGetValueNum(MyNode, "PROG"))
			.ProvenienzaId = CLng(XMLGetValueNum(MyNode, "FROMID"))
			.ProvenienzaTipo = XMLGetValue(MyNode, "FROMTP")
			.DestinazioneId = CLng(XMLGetValueNum(MyNode, "TOID"))
			.DestinazioneTipo = XMLGetValue(MyNode, "TOTP")
			.DataPianificazione = XMLGetValue(MyNode, "DATAP")
			.DataOraMovimento = XMLGetValue(MyNode, "DATAM")
			.Effettuato = CByte(XMLGetValueNum(MyNode, "DONE"))
			.Note = XMLGetValue(MyNode, "NOTE")
			.Saldo = XMLGetValueNum(MyNode, "SALDO")
			.ToSend = CByte(XMLGetValueNum(MyNode, "TOS"))
			.ApparecchioNome = XMLGetValue(MyNode, "APPONME")
			.TipoIncasso = CInt(XMLGetValueNum(MyNode, "TPINC"))
			.IdConcessionario = CLng(XMLGetValueNum(MyNode, "IDCON"))

			.PercLocaleSuNetto = CType(XMLGetValueNum(MyNode, "PERCNETTO"), ndEnumCls.nolPercentualeSuNettoEnum)
			.PercTassePreu = XMLGetValueNum(MyNode, "PREU")
			.PercTasseAAMS = XMLGetValueNum(MyNode, "AAMS")
			.PercDivisione = XMLGetValueNum(MyNode, "PERDIV")
			.PercRete = XMLGetValueNum(MyNode, "PERRETE")
			.ReteImportoFisso = XMLGetValueNum(MyNode, "RETEFISSO")
			.ReteTipo = CType(XMLGetValueNum(MyNode, "RETETIPO"), ndEnumCls.nolTipoReteEnum)

			.HopperId = CLng(XMLGetValueNum(MyNode, "HID"))
			.Durata = CLng(XMLGetValueNum(MyNode, "DURATA"))



			MyNodeColLs = MyNode.SelectNodes("CNT/CNTI")
			.Contatori = New md_colContatori
			.ContatoriHopper = New md_colContatori
			If Not MyNodeColLs Is Nothing Then
				For Each CurNode In MyNodeColLs
					If Mid(XMLGetValue(CurNode, "TP"), 1, 1) = "H" Then
						.ContatoriHopper.Add(GetContatoreClsFromXML(CurNode))
					Else
						.Contatori.Add(GetContatoreClsFromXML(CurNode))
					End If
				Next
			End If
		End With
		Return NewSpostamento
	End Function


	''' <summary>
	''' Several fields go through CLng or CInt on the raw text, so an empty or non-numeric value
	''' raises and ends the load in LoadFileWork's Catch. APPTP passes through XMLGetValueNum and
	''' CStr, so it comes back as the text of a number.
	''' </summary>
	Private Function GetAttivitaClsFromXML(ByVal MyNode As XmlNode) As md_clsAttivita
		Dim NewAttivita As New md_clsAttivita
		With NewAttivita
			.ApparecchioId = CLng(XMLGetValue(MyNode, "APPID"))
			.ApparecchioTipo = CStr(XMLGetValueNum(MyNode, "APPTP"))
			.DataOra = XMLGetValue(MyNode, "DATA")
			.Descrizione = XMLGetValue(MyNode, "TEXT")
			.Tipo = XMLGetValue(MyNode, "TP")
			.IdCausale = CLng(XMLGetValue(MyNode, "IDPAR"))
			.Idlocale = CLng(XMLGetValue(MyNode, "IDLOC"))
			.Progressivo = CLng(XMLGetValue(MyNode, "PROG"))
			.TempoImpiegato = CInt(XMLGetValue(MyNode, "TIMES"))
			.ToSend = CByte(XMLGetValueNum(MyNode, "TOS"))
		End With
		Return NewAttivita
	End Function


	''' <summary>
	''' Old and new readings and the price are read as numbers; the type code stays text because
	''' readers use its first letter.
	''' </summary>
	Private Function GetContatoreClsFromXML(ByVal MyNode As XmlNode) As md_clsContatore
		Dim NewContatore As New md_clsContatore
		NewContatore.Tipo = XMLGetValue(MyNode, "TP")
		NewContatore.cnOld = XMLGetValueNum(MyNode, "OLD")
		NewContatore.cnNew = XMLGetValueNum(MyNode, "NEW")
		NewContatore.Prezzo = XMLGetValueNum(MyNode, "PZ")
		Return NewContatore
	End Function

	Private Function GetScontoClsFromXML(ByVal MyNode As XmlNode) As md_clsSconto
		Dim Newsconto As New md_clsSconto
		Newsconto.IdConcessionario = CLng(XMLGetValue(MyNode, "IDCON"))
		Newsconto.Tipo = XMLGetValue(MyNode, "TP")
		Newsconto.Importo = XMLGetValueNum(MyNode, "IMP")
		Newsconto.IdSocieta = CLng(XMLGetValue(MyNode, "IDSOC"))
		Newsconto.Progressivo = CLng(XMLGetValue(MyNode, "PROG"))
		Newsconto.IdCausale = CLng(XMLGetValue(MyNode, "IDCAU"))
		' CreateKey runs after all fields are set so the key it builds sees the loaded values;
		' acconti and sospesi below follow the same order.
		Newsconto.CreateKey()
		Return Newsconto
	End Function

	Private Function GetAccontoClsFromXML(ByVal MyNode As XmlNode) As md_clsAcconto
		Dim Newconto As New md_clsAcconto
		Newconto.ID = CLng(XMLGetValueNum(MyNode, "ID"))
		Newconto.Tipo = XMLGetValue(MyNode, "TP")
		Newconto.Importo = XMLGetValueNum(MyNode, "IMP")
		Newconto.Data = XMLGetValue(MyNode, "DATA")
		Newconto.IdSocieta = CLng(XMLGetValueNum(MyNode, "IDSOC"))
		Newconto.Progressivo = CLng(XMLGetValueNum(MyNode, "PROG"))
		Newconto.CreateKey()
		Return Newconto
	End Function

	Private Function GetSospesoClsFromXML(ByVal MyNode As XmlNode) As md_clsSospeso
		Dim NewSospeso As New md_clsSospeso
		NewSospeso.Tipo = XMLGetValue(MyNode, "TP")
		NewSospeso.Importo = XMLGetValueNum(MyNode, "IMP")
		NewSospeso.Macro = CLng(XMLGetValueNum(MyNode, "MACRO"))
		NewSospeso.Categoria = CLng(XMLGetValueNum(MyNode, "IDPAR"))
		NewSospeso.NoPrint = CByte(XMLGetValueNum(MyNode, "NOPRINT"))
		NewSospeso.IdSocieta = CLng(XMLGetValueNum(MyNode, "IDSOC"))
		NewSospeso.Progressivo = CLng(XMLGetValueNum(MyNode, "PROG"))
		NewSospeso.CreateKey()
		Return NewSospeso
	End Function

	''' <summary>
	''' ID and FK go through CLng on raw text, so both must be present and numeric.
	''' </summary>
	Private Function GetLeggeStabilitaClsFromXML(ByVal MyNode As XmlNode) As md_clsLeggeStabilita
		Dim NewLS As New md_clsLeggeStabilita
		NewLS.ID = CLng(XMLGetValue(MyNode, "ID"))
		NewLS.FKStabilita = CLng(XMLGetValue(MyNode, "FK"))
		NewLS.Debito = XMLGetValueNum(MyNode, "DEB")
		NewLS.Versato = XMLGetValueNum(MyNode, "VER")
		NewLS.LimitaAccumulo = CByte(XMLGetValueNum(MyNode, "STOP"))
		NewLS.TipoRecupero = CInt(XMLGetValueNum(MyNode, "TPRC"))
		NewLS.TipoCalcolo = CInt(XMLGetValueNum(MyNode, "TPCL"))
		NewLS.ValoreCalcolo = XMLGetValueNum(MyNode, "VACL")
		NewLS.ConcessionarioCode = XMLGetValue(MyNode, "CONC")
		Return NewLS
	End Function

	Private Function GetMovimentoClsFromXML(ByVal MyNode As XmlNode) As md_clsMovimento
		Dim NewMovimento As New md_clsMovimento
		With NewMovimento
			.Data = XMLGetValue(MyNode, "DATA")
			.Descrizione = XMLGetValue(MyNode, "TEXT")
			.IdCausale = CLng(XMLGetValueNum(MyNode, "IDPAR"))
			.IdLocale = CLng(XMLGetValueNum(MyNode, "IDLOC"))
			.Importo = XMLGetValueNum(MyNode, "IMP")
			.Progressivo = CLng(XMLGetValueNum(MyNode, "PROG"))
			.Riferimento = XMLGetValue(MyNode, "RIF")
			.Tipo = XMLGetValue(MyNode, "TP")
			.ToSend = CByte(XMLGetValueNum(MyNode, "TOS"))
		End With
		Return NewMovimento
	End Function

	Private Function GetRicambioMoveClsFromXML(ByVal MyNode As XmlNode) As md_clsRicambioMovimento
		Dim NewRickMove As New md_clsRicambioMovimento
		NewRickMove.CodiceDestinazione = XMLGetValue(MyNode, "CODED")
		NewRickMove.CodiceProvenienza = XMLGetValue(MyNode, "CODEP")
		NewRickMove.CodiceRicambio = XMLGetValue(MyNode, "CODER")
		NewRickMove.Quantita = CSng(XMLGetValueNum(MyNode, "Q"))
		NewRickMove.TipoMovimento = XMLGetValue(MyNode, "TPMV")
		NewRickMove.IdGuasto = CLng(XMLGetValueNum(MyNode, "IDGUASTO"))
		NewRickMove.ToSend = CByte(XMLGetValueNum(MyNode, "TOS"))
		Return NewRickMove

	End Function

	Private Function GetRicambioClsFromXML(ByVal MyNode As XmlNode) As md_clsRicambio
		Dim NewRickambio As New md_clsRicambio
		NewRickambio.Tipo = XMLGetValue(MyNode, "TP")
		NewRickambio.Codice = XMLGetValue(MyNode, "CODE")
		NewRickambio.CodiceOriginale = XMLGetValue(MyNode, "CODF")
		NewRickambio.Descrizione = XMLGetValue(MyNode, "NOME")
		Return NewRickambio
	End Function


	Private Function GetTodoClsFromXML(ByVal MyNode As XmlNode) As md_clsToDo
		Dim NewTodo As New md_clsToDo
		With NewTodo
			.ID = CLng(XMLGetValue(MyNode, "ID"))
			.DataOra = XMLGetValue(MyNode, "DATA")
			.Descrizione = XMLGetValue(MyNode, "TEXT")
			.Esito = XMLGetValue(MyNode, "ESITO")
			.Idlocale = CLng(XMLGetValue(MyNode, "IDLOC"))
			' DONE is converted with CByte on the raw text, so values outside 0 to 255 or empty
			' text raise.
			.Fatto = CByte(XMLGetValue(MyNode, "DONE"))
			.Note = XMLGetValue(MyNode, "NOTE")
			.ToSend = CByte(XMLGetValueNum(MyNode, "TOS"))
		End With
		Return NewTodo
	End Function

	Private Function GetQrCodeClsFromXML(ByVal MyNode As XmlNode) As md_clsQrCode
		Dim NewObj As New md_clsQrCode
		With NewObj
			.Identificativo = XMLGetValue(MyNode, "CODE")
			.Data = XMLGetValue(MyNode, "DATA")
			.Tipo = XMLGetValue(MyNode, "TP")
			.Info = XMLGetValue(MyNode, "INFO")
			.ToSend = CByte(XMLGetValueNum(MyNode, "TOS"))
		End With
		Return NewObj
	End Function

	Private Function GetLettureClsFromXML(ByVal MyNode As XmlNode) As md_clsLettura
		Dim NewObj As New md_clsLettura
		With NewObj
			.DataLettura = XMLGetValue(MyNode, "DATA")
			.StringaLetta = XMLGetValue(MyNode, "ST")
			.ToSend = CByte(XMLGetValueNum(MyNode, "TOS"))
		End With
		Return NewObj
	End Function

	Private Function GetSaccoClsFromXML(ByVal MyNode As XmlNode) As md_clsSacco
		Dim NewObj As New md_clsSacco
		With NewObj
			.DataOra = XMLGetValue(MyNode, "DATA")
			.IdLocale = CLng(XMLGetValueNum(MyNode, "IDLOC"))
			.IdApparecchio = CLng(XMLGetValueNum(MyNode, "IDAPP"))
			.TipoApparecchio = XMLGetValue(MyNode, "CATAPP")
			.TipoValore = XMLGetValue(MyNode, "TPV")
			.Progressivo = CLng(XMLGetValue(MyNode, "PROG"))
			.NomeLocale = XMLGetValue(MyNode, "NOMEL")
			.Etichetta = XMLGetValue(MyNode, "ETI")
			.Quantità = CInt(XMLGetValueNum(MyNode, "QTA"))
			.ImportoUnitario = XMLGetValueNum(MyNode, "IMP")
		End With
		Return NewObj
	End Function

	''' <summary>
	''' Writes one venue as an L element in the order GetLocaleClsFromXML expects. Optional lists
	''' are written only when they have items, but APP is always written, even empty.
	''' </summary>
	Private Sub SetXMLClsLocale(ByRef curLocale As md_clsLocale, ByRef Writer As System.Xml.XmlWriter)

		'Punto partenaza xml
		Writer.WriteStartElement("L")

		Dim LsL As Integer
		Dim LsApp As Integer

		With curLocale
			Writer.WriteElementString("ID", .IdDb)
			Writer.WriteElementString("NOME", .Nome)
			Writer.WriteElementString("IND", .Indirizzo)
			Writer.WriteElementString("VESE", .VESE)
			Writer.WriteElementString("RAGSOC", .Denominazione)
			Writer.WriteElementString("CAP", .CAP)
			Writer.WriteElementString("LOCALIITA", .Localita)
			Writer.WriteElementString("PROV", .Provincia)
			Writer.WriteElementString("PI", .PI)
			Writer.WriteElementString("INDL", .IndirizzoFiscale)
			Writer.WriteElementString("LOCALITAL", .LocalitaFiscale)
			Writer.WriteElementString("IBAN", .IBAN)
			Writer.WriteElementString("ZONA", .Zona)
			Writer.WriteElementString("BARCODE", .BarCode)
			Writer.WriteElementString("TEL", .Telefono)
			Writer.WriteElementString("CELL", .SMSNumber)
			Writer.WriteElementString("EMAIL", .Email)
			Writer.WriteElementString("CHIUSURA", .Chiusura)
			Writer.WriteElementString("DATAINCPREC", .DataIncassoPrecedente)
			Writer.WriteElementString("DATAINC", .DataIncasso)
			Writer.WriteElementString("INCTUTTO7", CStr(.bIncassaTuttoComma7))
			Writer.WriteElementString("PERNETTO", CStr(.PercentualeSulNetto))
			Writer.WriteElementString("PRELEVATUTTO", CStr(.bPrelevaTutto))
			Writer.WriteElementString("PERCALTRI", CStr(.PercentualeAltri))
			Writer.WriteElementString("PERCC6", CStr(.PercentualeC6))
			Writer.WriteElementString("PERCRETE", CStr(.PercentualeRete))
			Writer.WriteElementString("PERCHOPPER", CStr(.PercentualeHopper))
			Writer.WriteElementString("IDPROFILO", CStr(.IdProfilo))
			Writer.WriteElementString("IDAGENTE", CStr(.IdAgente))
			Writer.WriteElementString("IDSOC", CStr(.IdSocieta))
			Writer.WriteElementString("NOTE", .Note)
			Writer.WriteElementString("LAT", CStr(.Latitudine))
			Writer.WriteElementString("LONG", CStr(.Longitudine))

			If .LeggeStabilita.Count > 0 Then
				Writer.WriteStartElement("LDS")
				For LsL = 1 To .LeggeStabilita.Count
					SetXMLClsLeggeStabilita(.LeggeStabilita(LsL), Writer)
				Next
				Writer.WriteEndElement()
			End If

			If .Sospesi.Count > 0 Then
				Writer.WriteStartElement("SOSP")
				For LsL = 1 To .Sospesi.Count
					SetXMLClsSospeso(.Sospesi(LsL), Writer)
				Next
				Writer.WriteEndElement()
			End If
			If .Acconti.Count > 0 Then
				Writer.WriteStartElement("ACC")
				For LsL = 1 To .Acconti.Count
					SetXMLClsAcconto(.Acconti(LsL), Writer)
				Next
				Writer.WriteEndElement()
			End If
			If .Sconti.Count > 0 Then
				Writer.WriteStartElement("SCO")
				For LsL = 1 To .Sconti.Count
					SetXMLClsSconto(.Sconti(LsL), Writer)
				Next
				Writer.WriteEndElement()
			End If


			If .CodiciAutorizzazione.Count > 0 Then
				Writer.WriteStartElement("COA")
				For LsL = 1 To .CodiciAutorizzazione.Count
					' Authorisation codes are fetched by the string keys "1", "2" and so on, not
					' by position.
					SetXMLClsCodiceAutorizzazione(.CodiciAutorizzazione.Item(CStr(LsL)), Writer)
				Next
				Writer.WriteEndElement()
			End If

			Writer.WriteElementString("IMPASS", CStr(.ImportoAssegni))
			Writer.WriteElementString("BOLLET", .BollettaIncasso)
			Writer.WriteElementString("DATAINC", .DataIncasso)
			Writer.WriteElementString("TOS", CStr(.ToSend))

			Writer.WriteStartElement("APP")
			For LsApp = 1 To .Apparecchi.Count
				SetXMLClsApparecchi(.Apparecchi(LsApp), Writer)
			Next
			Writer.WriteEndElement()
			If .Ricambi.Count > 0 Then
				Writer.WriteStartElement("RIC")
				For LsApp = 1 To .Ricambi.Count
					SetXMLClsRicambi(.Ricambi(LsApp), Writer)
				Next
				Writer.WriteEndElement()
			End If

		End With

		Writer.WriteEndElement()
	End Sub

	''' <summary>
	''' Counterpart of the CHA/CHAI read in GetLocaleClsFromXML.
	''' </summary>
	Private Sub SetXMLClsChange(ByRef curChange As md_clsChange, ByRef Writer As System.Xml.XmlWriter)
		Writer.WriteStartElement("CHAI")
		Writer.WriteElementString("TP", curChange.Tipo)
		Writer.WriteElementString("TAG", curChange.Taglio)
		Writer.WriteElementString("IMP", CStr(curChange.Importo))
		Writer.WriteEndElement()
	End Sub

	''' <summary>
	''' CNT is written only when the fault has counters; the reader then creates an empty
	''' collection.
	''' </summary>
	Private Sub SetXMLClsGuasto(ByRef CurGuasto As md_clsGuasto, ByRef Writer As System.Xml.XmlWriter)
		Writer.WriteStartElement("GUI")
		Writer.WriteElementString("ID", CStr(CurGuasto.IdGuasto))
		Writer.WriteElementString("IDL", CStr(CurGuasto.IdLocale))
		Writer.WriteElementString("DATAA", CurGuasto.DataOraApertura)
		Writer.WriteElementString("DATAC", CurGuasto.DataOraChiusura)
		Writer.WriteElementString("DATAL", CurGuasto.DataOraLavorazione)
		Writer.WriteElementString("STATOG", CurGuasto.StatoGuasto)
		Writer.WriteElementString("STATON", CurGuasto.StatoMacchina)
		Writer.WriteElementString("DESCR", CurGuasto.Descrizione)
		Writer.WriteElementString("APPID", CStr(CurGuasto.ApparecchioId))
		Writer.WriteElementString("APPTP", CurGuasto.ApparecchioCategoria)
		Writer.WriteElementString("RIF", CurGuasto.RiferimentoTK)
		Writer.WriteElementString("LIVU", CurGuasto.LivelloUrgenza)
		Writer.WriteElementString("PARGUASTO", CStr(CurGuasto.SegnalatoDa))
		Writer.WriteElementString("IDTEC", CStr(CurGuasto.IdTecnico))
		Writer.WriteElementString("PARINT", CStr(CurGuasto.IdTipoIntervento))
		Writer.WriteElementString("PROG", CStr(CurGuasto.Progressivo))
		Writer.WriteElementString("NOTE", CurGuasto.NoteIntervento)
		Writer.WriteElementString("TOS", CStr(CurGuasto.ToSend))

		'Contatori
		If CurGuasto.Contatori.Count > 0 Then
			Writer.WriteStartElement("CNT")
			Dim CurInteger As Integer
			For CurInteger = 1 To CurGuasto.Contatori.Count
				SetXMLClsContatore(CurGuasto.Contatori(CurInteger), Writer)
			Next
			Writer.WriteEndElement()
		End If


		Writer.WriteEndElement()
	End Sub

	Private Sub SetXMLClsAttivita(ByRef CurAttivita As md_clsAttivita, ByRef Writer As System.Xml.XmlWriter)
		Writer.WriteStartElement("ATI")
		Writer.WriteElementString("APPID", CStr(CurAttivita.ApparecchioId))
		Writer.WriteElementString("APPTP", CurAttivita.ApparecchioTipo)
		Writer.WriteElementString("DATA", CurAttivita.DataOra)
		Writer.WriteElementString("TEXT", CurAttivita.Descrizione)
		Writer.WriteElementString("TP", CurAttivita.Tipo)
		Writer.WriteElementString("IDLOC", CStr(CurAttivita.Idlocale))
		Writer.WriteElementString("IDPAR", CStr(CurAttivita.IdCausale))
		Writer.WriteElementString("PROG", CStr(CurAttivita.Progressivo))
		Writer.WriteElementString("TIMES", CStr(CurAttivita.TempoImpiegato))
		Writer.WriteElementString("TOS", CStr(CurAttivita.ToSend))
		Writer.WriteEndElement()

	End Sub
	Private Sub SetXMLClsToDo(ByRef curTodo As md_clsToDo, ByRef Writer As System.Xml.XmlWriter)
		Writer.WriteStartElement("TDI")
		Writer.WriteElementString("ID", CStr(curTodo.ID))
		Writer.WriteElementString("DATA", curTodo.DataOra)
		Writer.WriteElementString("TEXT", curTodo.Descrizione)
		Writer.WriteElementString("ESITO", curTodo.Esito)
		Writer.WriteElementString("IDLOC", CStr(curTodo.Idlocale))
		Writer.WriteElementString("DONE", CStr(curTodo.Fatto))
		Writer.WriteElementString("NOTE", curTodo.Note)
		Writer.WriteElementString("TOS", CStr(curTodo.ToSend))
		Writer.WriteEndElement()
	End Sub

	Private Sub SetXMLClsQrCode(ByRef curObj As md_clsQrCode, ByRef Writer As System.Xml.XmlWriter)
		Writer.WriteStartElement("QRI")
		Writer.WriteElementString("CODE", curObj.Identificativo)
		Writer.WriteElementString("DATA", curObj.Data)
		Writer.WriteElementString("TP", curObj.Tipo)
		Writer.WriteElementString("INFO", curObj.Info)
		Writer.WriteElementString("TOS", CStr(curObj.ToSend))
		Writer.WriteEndElement()
	End Sub

	Private Sub SetXMLClsLetture(ByRef curObj As md_clsLettura, ByRef Writer As System.Xml.XmlWriter)
		Writer.WriteStartElement("LSI")
		Writer.WriteElementString("DATA", curObj.DataLettura)
		Writer.WriteElementString("ST", curObj.StringaLetta)
		Writer.WriteElementString("TOS", CStr(curObj.ToSend))
		Writer.WriteEndElement()
	End Sub
	Private Sub SetXMLClsSacco(ByRef curObj As md_clsSacco, ByRef Writer As System.Xml.XmlWriter)
		Writer.WriteStartElement("SACI")
		Writer.WriteElementString("DATA", curObj.DataOra)
		Writer.WriteElementString("IDLOC", CStr(curObj.IdLocale))
		Writer.WriteElementString("IDAPP", CStr(curObj.IdApparecchio))
		Writer.WriteElementString("CATAPP", curObj.TipoApparecchio)
		Writer.WriteElementString("TPV", curObj.TipoValore)
		Writer.WriteElementString("PROG", CStr(curObj.Progressivo))
		Writer.WriteElementString("NOMEL", curObj.NomeLocale)
		Writer.WriteElementString("ETI", curObj.Etichetta)
		Writer.WriteElementString("QTA", CStr(curObj.Quantità))
		Writer.WriteElementString("IMP", CStr(curObj.ImportoUnitario))
		Writer.WriteEndElement()
	End Sub
	''' <summary>
	''' Profile modes and values for RS are written under the RF_MODO and RF_VALORE tags.
	''' </summary>
	Private Sub SetXMLClsProfili(ByRef curProfilo As md_clsProfiloLocale, ByRef Writer As System.Xml.XmlWriter)
		Writer.WriteStartElement("PRI")

		Writer.WriteElementString("ID", CStr(curProfilo.IdProfilo))
		Writer.WriteElementString("TEXT", curProfilo.Descrizione)
		Writer.WriteElementString("BO_LIMITE", curProfilo.BO_Limite)
		Writer.WriteElementString("BO_APPARECCHI", curProfilo.BO_Apparecchi)
		Writer.WriteElementString("BO_APPARECCHI", curProfilo.BO_Apparecchi)
		Writer.WriteElementString("BO_MODOPAGAMENTO", curProfilo.BO_Modo)
		Writer.WriteElementString("RH_MODO", curProfilo.RH_Modo)
		Writer.WriteElementString("RH_VALORE", CStr(curProfilo.RH_Valore))
		Writer.WriteElementString("RF_MODO", curProfilo.RS_Modo)
		Writer.WriteElementString("RF_VALORE", CStr(curProfilo.RS_Valore))
		Writer.WriteEndElement()
	End Sub

	Private Sub SetXMLClsMovimento(ByRef curMovimento As md_clsMovimento, ByRef Writer As System.Xml.XmlWriter)
		Writer.WriteStartElement("MVI")
		Writer.WriteElementString("DATA", curMovimento.Data)
		Writer.WriteElementString("TEXT", curMovimento.Descrizione)
		Writer.WriteElementString("IDPAR", CStr(curMovimento.IdCausale))
		Writer.WriteElementString("IDLOC", CStr(curMovimento.IdLocale))
		Writer.WriteElementString("IMP", CStr(curMovimento.Importo))
		Writer.WriteElementString("PROG", CStr(curMovimento.Progressivo))
		Writer.WriteElementString("RIF", curMovimento.Riferimento)
		Writer.WriteElementString("TP", curMovimento.Tipo)
		Writer.WriteElementString("TOS", CStr(curMovimento.ToSend))
		Writer.WriteEndElement()
	End Sub

	Private Sub SetXMLClsRicambioMove(ByRef curMovimento As md_clsRicambioMovimento, ByRef Writer As System.Xml.XmlWriter)
		Writer.WriteStartElement("MAI")
		Writer.WriteElementString("CODED", curMovimento.CodiceDestinazione)
		Writer.WriteElementString("CODEP", curMovimento.CodiceProvenienza)
		Writer.WriteElementString("CODER", curMovimento.CodiceRicambio)
		Writer.WriteElementString("Q", CStr(curMovimento.Quantita))
		Writer.WriteElementString("TPMV", curMovimento.TipoMovimento)
		Writer.WriteElementString("IDGUASTO", CStr(curMovimento.IdGuasto))
		Writer.WriteElementString("TOS", CStr(curMovimento.ToSend))
		Writer.WriteEndElement()
	End Sub

	''' <summary>
	''' Enum values are written as integers through CInt, matching how the reader casts them back.
	''' Regular and hopper counters share one CNT element and the reader separates them by the "H"
	''' prefix.
	''' </summary>
	Private Sub SetXMLClsSpostamento(ByRef curSpostamento As md_clsSpostamento, ByRef Writer As System.Xml.XmlWriter)
		Writer.WriteStartElement("SPI")
		Writer.WriteElementString("ID", CStr(curSpostamento.PianificazioneId))
		Writer.WriteElementString("APPID", CStr(curSpostamento.ApparecchioId))
		Writer.WriteElementString("APPTP", curSpostamento.ApparecchioTipo)
		Writer.WriteElementString("PROG", CStr(curSpostamento.Progressivo))
		Writer.WriteElementString("FROMID", CStr(curSpostamento.ProvenienzaId))
		Writer.WriteElementString("FROMTP", curSpostamento.ProvenienzaTipo)
		Writer.WriteElementString("TOID", CStr(curSpostamento.DestinazioneId))
		Writer.WriteElementString("TOTP", curSpostamento.DestinazioneTipo)
		Writer.WriteElementString("DATAP", curSpostamento.DataPianificazione)
		Writer.WriteElementString("DATAM", curSpostamento.DataOraMovimento)
		Writer.WriteElementString("DONE", CStr(curSpostamento.Effettuato))
		Writer.WriteElementString("NOTE", curSpostamento.Note)
		Writer.WriteElementString("SALDO", CStr(curSpostamento.Saldo))
		Writer.WriteElementString("TOS", CStr(curSpostamento.ToSend))
		Writer.WriteElementString("APPONME", curSpostamento.ApparecchioNome)
		Writer.WriteElementString("TPINC", CStr(curSpostamento.TipoIncasso))
		Writer.WriteElementString("IDCON", CStr(curSpostamento.IdConcessionario))

		Writer.WriteElementString("PERCNETTO", CStr(CInt(curSpostamento.PercLocaleSuNetto)))
		Writer.WriteElementString("PREU", CStr(curSpostamento.PercTassePreu))
		Writer.WriteElementString("AAMS", CStr(curSpostamento.PercTasseAAMS))
		Writer.WriteElementString("PERDIV", CStr(curSpostamento.PercDivisione))
		Writer.WriteElementString("PERRETE", CStr(curSpostamento.PercRete))
		Writer.WriteElementString("RETEFISSO", CStr(curSpostamento.ReteImportoFisso))
		Writer.WriteElementString("RETETIPO", CStr(CInt(curSpostamento.ReteTipo)))
		Writer.WriteElementString("HID", CStr(curSpostamento.HopperId))
		Writer.WriteElementString("DURATA", CStr(curSpostamento.Durata))


		If curSpostamento.Contatori.Count > 0 Or
		curSpostamento.ContatoriHopper.Count > 0 Then
			Writer.WriteStartElement("CNT")
			Dim CurInteger As Integer
			For CurInteger = 1 To curSpostamento.Contatori.Count
				SetXMLClsContatore(curSpostamento.Contatori(CurInteger), Writer)
			Next
			'hopper
			For CurInteger = 1 To curSpostamento.ContatoriHopper.Count
				SetXMLClsContatore(curSpostamento.ContatoriHopper(CurInteger), Writer)
			Next
			'hopper
			Writer.WriteEndElement()
		End If
		Writer.WriteEndElement()
	End Sub

	Private Sub SetXMLClsLeggeStabilita(ByRef curLegge As md_clsLeggeStabilita, ByRef Writer As System.Xml.XmlWriter)
		Writer.WriteStartElement("LS")
		Writer.WriteElementString("ID", CStr(curLegge.ID))
		Writer.WriteElementString("FK", CStr(curLegge.FKStabilita))
		Writer.WriteElementString("DEB", CStr(curLegge.Debito))
		Writer.WriteElementString("VER", CStr(curLegge.Versato))
		Writer.WriteElementString("STOP", CStr(curLegge.LimitaAccumulo))
		Writer.WriteElementString("TPRC", CStr(curLegge.TipoRecupero))
		Writer.WriteElementString("TPCL", CStr(curLegge.TipoCalcolo))
		Writer.WriteElementString("VACL", CStr(curLegge.ValoreCalcolo))
		Writer.WriteElementString("CONC", curLegge.ConcessionarioCode)
		Writer.WriteEndElement()
	End Sub

	Private Sub SetXMLClsSospeso(ByRef curSospeso As md_clsSospeso, ByRef Writer As System.Xml.XmlWriter)
		Writer.WriteStartElement("SOSPI")
		Writer.WriteElementString("TP", curSospeso.Tipo)
		Writer.WriteElementString("IMP", CStr(curSospeso.Importo))
		Writer.WriteElementString("MACRO", CStr(curSospeso.Macro))
		Writer.WriteElementString("IDPAR", CStr(curSospeso.Categoria))
		Writer.WriteElementString("NOPRINT", CStr(curSospeso.NoPrint))
		Writer.WriteElementString("IDSOC", CStr(curSospeso.IdSocieta))
		Writer.WriteElementString("PROG", CStr(curSospeso.Progressivo))
		Writer.WriteEndElement()
	End Sub

	Private Sub SetXMLClsAcconto(ByRef curAcconto As md_clsAcconto, ByRef Writer As System.Xml.XmlWriter)
		Writer.WriteStartElement("ACCI")
		Writer.WriteElementString("ID", CStr(curAcconto.ID))
		Writer.WriteElementString("TP", curAcconto.Tipo)
		Writer.WriteElementString("IMP", CStr(curAcconto.Importo))
		Writer.WriteElementString("DATA", curAcconto.Data)
		Writer.WriteElementString("IDSOC", CStr(curAcconto.IdSocieta))
		Writer.WriteElementString("PROG", CStr(curAcconto.Progressivo))
		Writer.WriteEndElement()
	End Sub
	Private Sub SetXMLClsContatore(ByRef curContatore As md_clsContatore, ByRef Writer As System.Xml.XmlWriter)
		Writer.WriteStartElement("CNTI")
		Writer.WriteElementString("TP", curContatore.Tipo)
		Writer.WriteElementString("OLD", CStr(curContatore.cnOld))
		Writer.WriteElementString("NEW", CStr(curContatore.cnNew))
		Writer.WriteElementString("PZ", CStr(curContatore.Prezzo))
		Writer.WriteEndElement()

	End Sub

	Private Sub SetXMLClsRicambi(ByRef curRicambio As md_clsRicambio, ByRef Writer As System.Xml.XmlWriter)
		Writer.WriteStartElement("R")
		Writer.WriteElementString("TP", curRicambio.Tipo)
		Writer.WriteElementString("CODE", curRicambio.Codice)
		Writer.WriteElementString("CODF", curRicambio.CodiceOriginale)
		Writer.WriteElementString("NOME", curRicambio.Descrizione)
		Writer.WriteEndElement()

	End Sub

	Private Sub SetXMLClsCodiceAutorizzazione(ByRef curCodice As md_clsCodiceAutorizzazione, ByRef Writer As System.Xml.XmlWriter)
		Writer.WriteStartElement("COAI")
		Writer.WriteElementString("TP", curCodice.Tipo)
		Writer.WriteElementString("CODE", curCodice.Codice)
		Writer.WriteEndElement()
	End Sub

	Private Sub SetXMLClsSconto(ByRef curSconto As md_clsSconto, ByRef Writer As System.Xml.XmlWriter)
		Writer.WriteStartElement("SCOI")
		Writer.WriteElementString("PROG", CStr(curSconto.Progressivo))
		Writer.WriteElementString("TP", curSconto.Tipo)
		Writer.WriteElementString("IMP", CStr(curSconto.Importo))
		Writer.WriteElementString("IDCON", CStr(curSconto.IdConcessionario))
		Writer.WriteElementString("IDSOC", CStr(curSconto.IdSocieta))
		Writer.WriteElementString("IDCAU", CStr(curSconto.IdCausale))
		Writer.WriteEndElement()
	End Sub

	''' <summary>
	''' Writes one machine as an A element. Unlike the optional lists, CNT is always written, with
	''' regular counters first and hopper counters after.
	''' </summary>
	Private Sub SetXMLClsApparecchi(ByRef CurApparecchio As md_clsApparecchio, ByVal Writer As System.Xml.XmlWriter)
		'Punto partenaza xml
		Writer.WriteStartElement("A")

		Writer.WriteElementString("ID", CurApparecchio.IdDb)
		Writer.WriteElementString("NOME", CurApparecchio.Nome)
		Writer.WriteElementString("CODE", CurApparecchio.Codice)
		Writer.WriteElementString("CAT", CurApparecchio.Categoria)
		Writer.WriteElementString("IDENT", CurApparecchio.Identificativo)
		Writer.WriteElementString("NO", CurApparecchio.NullaOsta)
		Writer.WriteElementString("COMMA", CStr(CurApparecchio.Comma))
		Writer.WriteElementString("TP", CStr(CurApparecchio.Tipo))
		Writer.WriteElementString("DTUINC", CurApparecchio.DataUltimoIncasso)
		Writer.WriteElementString("DTINST", CurApparecchio.DataInstallazione)
		Writer.WriteElementString("DTLETT", CurApparecchio.DataLetturaConcessionario)
		Writer.WriteElementString("TPINC", CStr(CurApparecchio.TipoIncasso))
		Writer.WriteElementString("IDSOC", CStr(CurApparecchio.IdSocieta))
		Writer.WriteElementString("IDASS", CStr(CurApparecchio.IdAssociato))
		Writer.WriteElementString("IDCON", CStr(CurApparecchio.IdConcessionario))


		Writer.WriteElementString("PERCNETTO", CStr(CInt(CurApparecchio.PercLocaleSuNetto)))
		Writer.WriteElementString("PREU", CStr(CurApparecchio.PercTassePreu))
		Writer.WriteElementString("AAMS", CStr(CurApparecchio.PercTasseAAMS))
		Writer.WriteElementString("PERDIV", CStr(CurApparecchio.PercDivisione))
		Writer.WriteElementString("PERRETE", CStr(CurApparecchio.PercRete))
		Writer.WriteElementString("RETEFISSO", CStr(CurApparecchio.ReteImportoFisso))
		Writer.WriteElementString("RETETIPO", CStr(CInt(CurApparecchio.ReteTipo)))

		Writer.WriteElementString("HID", CurApparecchio.HopperId)
		Writer.WriteElementString("HSS", CStr(CurApparecchio.HopperSaldoSoc))
		Writer.WriteElementString("HSL", CStr(CurApparecchio.HopperSaldoLoc))
		Writer.WriteElementString("HRS", CStr(CurApparecchio.HopperSaldoRefillSoc))
		Writer.WriteElementString("HRL", CStr(CurApparecchio.HopperSaldoRefillLoc))

		'DEVICE Stuff ****************************************

		Writer.WriteElementString("DTINC", CurApparecchio.DataIncasso)
		Writer.WriteElementString("PROG", CStr(CurApparecchio.Progressivo))

		Writer.WriteElementString("RETEIMP", CStr(CurApparecchio.ReteImporto))

		Writer.WriteElementString("HCLO", CStr(CurApparecchio.HopperChiuso))
		Writer.WriteElementString("HCONT", CStr(CurApparecchio.HopperContato))
		Writer.WriteElementString("HRIE", CStr(CurApparecchio.RientroHopper))
		Writer.WriteElementString("DISCAS", CStr(CurApparecchio.DisplayCassetto))
		Writer.WriteElementString("DISHOP", CStr(CurApparecchio.DisplaySaldoHopper))
		Writer.WriteElementString("REFS", CStr(CurApparecchio.RefillSocieta))
		Writer.WriteElementString("REFL", CStr(CurApparecchio.RefillLocale))
		Writer.WriteElementString("REFPA", CStr(CurApparecchio.RefillRimborsati))
		Writer.WriteElementString("SCARTO", CStr(CurApparecchio.Scarto))
		Writer.WriteElementString("IDSCARTO", CurApparecchio.TipoScarto)
		Writer.WriteElementString("BONUS", CStr(CurApparecchio.Bonus))
		Writer.WriteElementString("NOCON", CStr(CurApparecchio.NoConteggio))
		Writer.WriteElementString("LETAUT", CStr(CurApparecchio.LetturaAutomatica))
		Writer.WriteElementString("IDINSO", CStr(CurApparecchio.IdIncassoSospeso))
		Writer.WriteElementString("NONINC", CStr(CurApparecchio.NonIncassabile))

		'DEVICE STUFF ****************************************
		Dim LsAc As Integer
		'Acconti
		If CurApparecchio.Acconti.Count > 0 Then
			Writer.WriteStartElement("ACC")
			For LsAc = 1 To CurApparecchio.Acconti.Count
				SetXMLClsAcconto(CurApparecchio.Acconti(LsAc), Writer)
			Next
			Writer.WriteEndElement()
		End If
		Writer.WriteStartElement("CNT")
		Dim CurInteger As Integer
		For CurInteger = 1 To CurApparecchio.Contatori.Count
			SetXMLClsContatore(CurApparecchio.Contatori(CurInteger), Writer)
		Next
		'hopper
		For CurInteger = 1 To CurApparecchio.ContatoriHopper.Count
			SetXMLClsContatore(CurApparecchio.ContatoriHopper(CurInteger), Writer)
		Next
		'hopper
		Writer.WriteEndElement()
		'change
		If CurApparecchio.Change.Count > 0 Then

			Writer.WriteStartElement("CHA")
			For CurInteger = 1 To CurApparecchio.Change.Count
				SetXMLClsChange(CurApparecchio.Change(CurInteger), Writer)
			Next
			Writer.WriteEndElement()
		End If


		If CurApparecchio.Ricambi.Count > 0 Then
			Writer.WriteStartElement("RIC")
			For CurInteger = 1 To CurApparecchio.Ricambi.Count
				SetXMLClsRicambi(CurApparecchio.Ricambi(CurInteger), Writer)
			Next
			Writer.WriteEndElement()
		End If

		Writer.WriteEndElement()
	End Sub

	Function WsSendWorkData() As String


		Dim CurLoc As Integer
		Dim TotLoc As Integer
		Dim CurGua As Integer
		Dim TotGua As Integer
		Dim CurSpos As Integer
		Dim TotSpos As Integer
		Dim w_Setting As New Xml.XmlWriterSettings
		Dim stringWriter As New Text.StringBuilder()
		w_Setting.Indent = True
		w_Setting.IndentChars = (" ")
		MyLocalSettings.Logger.WriteLog("WsSendWorkData Start")

		'Parte principale con tutto stringwriter.append
		Using w_Writer As XmlWriter = XmlWriter.Create(stringWriter, w_Setting)
			w_Writer.WriteStartDocument()
			w_Writer.WriteStartElement("WORK")
			w_Writer.WriteElementString("CURESATTORE", CStr(MyLocalSettings.CurEsattore))
			w_Writer.WriteElementString("CURMEZZO", CStr(MyLocalSettings.CurAutomezzo))
			w_Writer.WriteElementString("SESSIONCODE", MyLocalSettings.SessionCode)
			w_Writer.WriteElementString("CURMEZZOKMS", MyLocalSettings.KmStart)
			w_Writer.WriteElementString("CURMEZZOKME", MyLocalSettings.KmEnd)
			w_Writer.WriteElementString("DEVICESERIAL", MyLocalSettings.Seriale)
			w_Writer.WriteElementString("DEVICECFG", StringaConfigurazione)
			w_Writer.WriteElementString("DEVICEVERS", My.Resources.Versione)
			w_Writer.WriteElementString("FIRSTP", CStr(MyLocalSettings.FirstProgressivo))
			w_Writer.WriteElementString("LASTP", CStr(MyLocalSettings.LastProgressivo))
			If isExpired Then
				w_Writer.WriteElementString("WARMSG", "La licenza su questo dispositivo e' scaduta")
			End If

			'Salvo i giri svolti
			Dim LsGl As Integer
			w_Writer.WriteStartElement("GL")
			For LsGl = 1 To MyParameters.Giri.Count
				If MyParameters.Giri(LsGl).Loaded Then
					w_Writer.WriteStartElement("GLI")
					w_Writer.WriteStartElement("ID")
					w_Writer.WriteString(MyParameters.Giri(LsGl).ID)
					w_Writer.WriteEndElement()
					w_Writer.WriteEndElement()
				End If
			Next
			w_Writer.WriteEndElement()

			'Salvo i locali
			w_Writer.WriteStartElement("LOCALI")
			For CurLoc = 1 To MyJobLocali.Count
				TotLoc += 1
				SetXMLClsLocale(MyJobLocali(CurLoc), w_Writer)
			Next
			w_Writer.WriteEndElement()

			'Salvo i Guasti
			If MyJobGuasti.Count > 0 Then
				w_Writer.WriteStartElement("GU")
				For CurGua = 1 To MyJobGuasti.Count
					If MyJobGuasti(CurGua).ToSend = 1 Then
						TotGua += 1
						SetXMLClsGuasto(MyJobGuasti(CurGua), w_Writer)
					End If
				Next
				w_Writer.WriteEndElement()
			End If

			'Salvo i ToDo
			If MyJobTodo.Count > 0 Then
				w_Writer.WriteStartElement("TD")
				For CurGua = 1 To MyJobTodo.Count
					If MyJobTodo(CurGua).ToSend = 1 Then
						SetXMLClsToDo(MyJobTodo(CurGua), w_Writer)
					End If
				Next
				w_Writer.WriteEndElement()
			End If
			If MyJobMove.Count > 0 Then
				w_Writer.WriteStartElement("SP")
				For CurSpos = 1 To MyJobMove.Count
					If MyJobMove(CurSpos).ToSend = 1 Then
						TotSpos += 1
						SetXMLClsSpostamento(MyJobMove(CurSpos), w_Writer)
					End If
				Next
				w_Writer.WriteEndElement()
			End If
			If MyJobAttivita.Count Then
				w_Writer.WriteStartElement("AT")
				For LsGl = 1 To MyJobAttivita.Count
					If MyJobAttivita(LsGl).ToSend = 1 Then
						SetXMLClsAttivita(MyJobAttivita(LsGl), w_Writer)
					End If
				Next
				w_Writer.WriteEndElement()
			End If
			If MyJobMovimenti.Count Then
				w_Writer.WriteStartElement("MV")
				For LsGl = 1 To MyJobMovimenti.Count
					If MyJobMovimenti(LsGl).ToSend = 1 Then
						SetXMLClsMovimento(MyJobMovimenti(LsGl), w_Writer)
					End If
				Next
				w_Writer.WriteEndElement()
			End If

			If MyJobRicambiMove.Count > 0 Then
				w_Writer.WriteStartElement("MA")
				For LsGl = 1 To MyJobRicambiMove.Count
					If MyJobRicambiMove(LsGl).ToSend = 1 Then
						SetXMLClsRicambioMove(MyJobRicambiMove(LsGl), w_Writer)
					End If
				Next
				w_Writer.WriteEndElement()
			End If

			If MyJobQrCode.Count > 0 Then
				w_Writer.WriteStartElement("QR")
				For LsGl = 1 To MyJobQrCode.Count
					If MyJobQrCode(LsGl).ToSend = 1 Then
						SetXMLClsQrCode(MyJobQrCode(LsGl), w_Writer)
					End If
				Next
				w_Writer.WriteEndElement()
			End If

			If MyJobLetture.Count > 0 Then
				w_Writer.WriteStartElement("LS")
				For LsGl = 1 To MyJobLetture.Count
					If MyJobLetture(LsGl).ToSend = 1 Then
						SetXMLClsLetture(MyJobLetture(LsGl), w_Writer)
					End If
				Next
				w_Writer.WriteEndElement()
			End If
			' Pending messages are written inside WORK by the message collection itself.
			If MyMessage.DaInviare > 0 Then MyMessage.SetXMLMsg(w_Writer, True)
			w_Writer.WriteEndElement()
			w_Writer.WriteEndDocument()

			RaiseEvent OnProcess("Salvataggio WORK su stringa", "Salvataggio dati lavoro completato")
		End Using
		MyLocalSettings.Logger.WriteLog("WsSendWorkData Complete Locali [" & TotLoc & "], Guasti [" & TotGua & "], Spostamenti [" & TotSpos & "'")

		Return stringWriter.ToString

	End Function


	''' <summary>
	''' Moves every ToSend equal to CurVal to NewVal in each job collection and in the messages.
	''' Called with (1, 2), items still at 1 become 2 and items at 0 stay as they are. Only the
	''' message file is saved here; the job flags reach disk on the next SaveFileWork.
	''' </summary>
	Public Sub SetWorkSent(ByVal CurVal As Byte, ByVal NewVal As Byte)
		Dim CurItem As Integer

		For CurItem = 1 To MyJobLocali.Count
			If MyJobLocali(CurItem).ToSend = CurVal Then
				MyJobLocali(CurItem).ToSend = NewVal
			End If
		Next

		If MyJobGuasti.Count > 0 Then
			For CurItem = 1 To MyJobGuasti.Count
				If MyJobGuasti(CurItem).ToSend = CurVal Then
					MyJobGuasti(CurItem).ToSend = NewVal
				End If
			Next
		End If

		If MyJobTodo.Count > 0 Then
			For CurItem = 1 To MyJobTodo.Count
				If MyJobTodo(CurItem).ToSend = CurVal Then
					MyJobTodo(CurItem).ToSend = NewVal
				End If
			Next
		End If

		If MyJobMove.Count > 0 Then
			For CurItem = 1 To MyJobMove.Count
				If MyJobMove(CurItem).ToSend = CurVal Then
					MyJobMove(CurItem).ToSend = NewVal
				End If
			Next
		End If

		If MyJobAttivita.Count Then
			For CurItem = 1 To MyJobAttivita.Count
				If MyJobAttivita(CurItem).ToSend = CurVal Then
					MyJobAttivita(CurItem).ToSend = NewVal
				End If
			Next
		End If

		If MyJobMovimenti.Count Then
			For CurItem = 1 To MyJobMovimenti.Count
				If MyJobMovimenti(CurItem).ToSend = CurVal Then
					MyJobMovimenti(CurItem).ToSend = NewVal
				End If
			Next
		End If

		If MyJobRicambiMove.Count > 0 Then
			For CurItem = 1 To MyJobRicambiMove.Count
				If MyJobRicambiMove(CurItem).ToSend = CurVal Then
					MyJobRicambiMove(CurItem).ToSend = NewVal
				End If
			Next
		End If

		If MyJobQrCode.Count > 0 Then
			For CurItem = 1 To MyJobQrCode.Count
				If MyJobQrCode(CurItem).ToSend = CurVal Then
					MyJobQrCode(CurItem).ToSend = NewVal
				End If
			Next
		End If

		If MyJobLetture.Count > 0 Then
			For CurItem = 1 To MyJobLetture.Count
				If MyJobLetture(CurItem).ToSend = CurVal Then
					MyJobLetture(CurItem).ToSend = NewVal
				End If
			Next
		End If

		For CurItem = 1 To MyMessage.Count
			If MyMessage(CurItem).ToSend = CurVal Then MyMessage(CurItem).ToSend = NewVal
		Next
		MyMessage.saveMsgFile()
	End Sub

	''' <summary>
	''' Empties every job collection, clears usage on all list entries, resets the first progressive
	''' number and work dates in the ini file, and clears the warehouse flag so it is read again
	''' when needed. It ends by writing an empty work file; SaveFileWork first keeps the previous
	''' one in stuff\recovery.
	''' </summary>
	Public Sub ResetData()
		XMLFileLocali = Nothing
		MyJobLocali = New md_colLocali
		MyJobGuasti = New md_colGuasti
		MyJobAttivita = New md_colAttivita
		MyJobTodo = New md_colToDo
		MyJobMove = New md_colSpostamenti
		MyJobQrCode = New md_colQrCodes
		MyJobLetture = New md_colLetture
		MyJobMovimenti = New md_colMovimenti
		MyJobRicambiMove = New md_colRicambioMovimenti
		MyJobSacchi = New md_colSacchi
		Dim CurLocal As Integer
		For CurLocal = 1 To MyLocaliLst.Count
			MyLocaliLst(CurLocal).Spostamenti = 0
			MyLocaliLst(CurLocal).Guasti = 0
			MyLocaliLst(CurLocal).Todo = 0
			MyLocaliLst(CurLocal).Utilizzato = 0
			MyLocaliLst(CurLocal).TipoUtilizzo = ""
		Next
		MyLocalSettings.FirstProgressivo = 0
		MyLocalSettings.WorkStartDate = ""
		MyLocalSettings.WorkEndDate = ""
		MyLocalSettings.saveFileIni()
		MyParameters.magazFileLoaded = False
		SaveFileWork("Reset Data")
	End Sub

	''' <summary>
	''' Builds the end-of-work upload from the work file on disk, not from memory, so unsaved
	''' changes are left out; SaveFileWork has to run first. The messages still to send, which the
	''' message file keeps, are added from memory. workIsLoaded is cleared and not set
	''' again here.
	''' </summary>
	Public Function WsSendWorkComplete() As String
		Dim stringWriter As New StringBuilder
		' Cleared at once; a new LoadFileWork is needed before workIsLoaded is True again.
		workIsLoaded = False
		Dim MyXML As XmlDocument

		Try
			If Not FileExist(AppPath & fn_work) Then
				MyLocalSettings.Logger.WriteLog("WsSendWorkComplete file work not found")
				Return stringWriter.ToString
			End If
			MyXML = New XmlDocument
			MyXML.Load(AppPath & fn_work)

			'Parte principale
			stringWriter.Append(MyXML.SelectSingleNode("WORK").InnerXml)
			If MyMessage.DaInviare > 0 Then
				' Fragment conformance lets the writer emit bare elements into the middle of the
				' string without a declaration or single root.
				Using MsgWriter As XmlWriter = XmlWriter.Create(stringWriter, New XmlWriterSettings With {.ConformanceLevel = ConformanceLevel.Fragment})
					MyMessage.SetXMLMsg(MsgWriter, True)
				End Using
			End If


			Try
				MyLocalSettings.Logger.WriteLog("WsSendWorkComplete invio [" & MyXML.SelectNodes("WORK/LOCALI/L").Count & "] locali")
			Catch ex As Exception
				MyLocalSettings.Logger.WriteLog("WsSendWorkComplete nessun locale trovato da inviare")
			End Try

			Dim strDirCodaSpoolFile As String


			Dim DirPath As New DirectoryInfo(GenFileManager.AppPath & "\stuff\spool")
			'Devo gestire se il file è lockato o no
			'ma per non farmela scappare se va per mira mia poi lo rifaccio
			Dim ACLDoc As New XmlDocument
			' Each spool file is parsed and its text appended with this exact utf-8 declaration
			' removed; a declaration written any other way stays in the text.
			stringWriter.Append("<SPOOLS>" & Chr(13) & Chr(10))

			Try
				Dim ACLFile As FileInfo
				For Each ACLFile In DirPath.GetFiles("*.spool")
					strDirCodaSpoolFile = ACLFile.FullName
					ACLDoc.Load(strDirCodaSpoolFile)
					stringWriter.Append(Replace(ACLDoc.InnerXml, "<?xml version=""1.0"" encoding=""utf-8""?>", ""))
				Next
			Catch ioex As IOException
				'Eventuale directory mancante o tolto device
				MyLocalSettings.Logger.WriteLog("WsSendWorkComplete Errore sui file di stampa")
			End Try

			stringWriter.Append(Chr(13) & Chr(10) & "</SPOOLS>" & Chr(13) & Chr(10))

			'Parte sui log (SOLO IL LOG DEL GIORNO)
			stringWriter.Append("<LOGS>" & Chr(13) & Chr(10))
			Try
				'Apro il file di log del giorno
				Dim curLogFile As New System.IO.FileInfo(GenFileManager.AppPath & "\stuff\log\TR_" & MyLocalSettings.CurEsattore & ".xml")
				stringWriter.Append(curLogFile.OpenText.ReadToEnd)
			Catch ioex As IOException
				'Eventuale directory mancante o tolto device
				MyLocalSettings.Logger.WriteLog("WsSendWorkComplete Errore sui file LOG")
			End Try
			stringWriter.Append("</LOGS>" & Chr(13) & Chr(10))
			' Length is in characters divided by 1000 and rounded: 25400 characters log as 25.
			MyLocalSettings.Logger.WriteLog("WsSendWorkComplete inviato stringa da " & CStr(Math.Round(stringWriter.Length / 1000)) & " Kb")

			MyXML = Nothing
		Catch ex As Exception
			Dim MyError As New md_clsErrore("WsSendWorkComplete", "Errore scrittura file dati lavoro", True, Err)
			MyError = Nothing
		End Try

		' On an exception the wrapper is still returned around whatever was appended before the
		' error.
		Return "<WORK>" & stringWriter.ToString & "</WORK>"
	End Function

	''' <summary>
	''' BuildTotali runs first so the totals are current; each total becomes a D item, followed by
	''' counts of venues, faults, moves and activities and a device line with value 0.
	''' </summary>
	Function WsCreateDettaglio() As String
		'prima della send ricalcolo le cash voci ed aggiorno i Totali
		Dim CurItem As Integer
		Dim stringWriter As New StringBuilder
		MyJobLocali.BuildTotali(False)
		For CurItem = 1 To MyJobLocali.Totali.Count
			stringWriter.Append(GetItemDtl(MyJobLocali.Totali(CurItem).Etichetta, "", CDbl(MyJobLocali.Totali(CurItem).Importo)))
		Next
		stringWriter.Append(GetItemDtl("Locali lavorati", "locali con incasso", MyJobLocali.Count))
		stringWriter.Append(GetItemDtl("Guasti lavorati", "guasti lavorati sul device", MyJobGuasti.Count))
		stringWriter.Append(GetItemDtl("Spostamenti lavorati", "spostamenti effettuati", MyJobMove.Count))
		stringWriter.Append(GetItemDtl("Attivita lavorate", "Attivita effettuate", MyJobAttivita.Count))
		stringWriter.Append(GetItemDtl("Device", "JalraRia (W): " & My.Resources.Versione, CDbl(0)))


		Return "<DTL>" & stringWriter.ToString & "</DTL>"
	End Function

	Function GetItemDtl(ByVal Caption As String, ByVal Text As String, ByVal Value As Double) As String
		' Caption and text are escaped through XMLEncode; the number is turned into text with the
		' current culture, so 12.5 may appear as "12,5".
		Return "<D>" & XMLTag("C", Caption, True) & XMLTag("T", Text, True) & XMLTag("N", Value, False) & "</D>"
	End Function

	''' <summary>
	''' Each tag is prefixed by a tab and followed by CRLF: ("C", "Guasti", True) yields a tab,
	''' "&lt;C&gt;Guasti&lt;/C&gt;" and a line break.
	''' </summary>
	Private Function XMLTag(ByVal TagName As String, ByVal TagValue As String, ByVal IsString As Boolean) As String
		XMLTag = ("" & Chr(9) & "<" & TagName & ">")
		If IsString Then
			XMLTag = XMLTag & XMLEncode(TagValue)
		Else
			XMLTag = XMLTag & TagValue
		End If
		XMLTag = XMLTag & ("</" & TagName & ">" & Chr(13) & Chr(10))
	End Function

	''' <summary>
	''' Characters below 32, including tab, CR and LF, are dropped. Characters above 127 become
	''' numeric references to the Unicode code point from AscW: "è" (232) is written as "&amp;#232;"
	''' and "€" as "&amp;#8364;".
	''' </summary>
	Private Function XMLEncode(ByVal sString As String) As String
		Dim CC As Integer
		Dim CurChar As Integer
		XMLEncode = ""
		sString = Replace(sString, ">", "&gt;")
		sString = Replace(sString, "<", "&lt;")
		sString = Replace(sString, """", "&quot;")
		sString = Replace(sString, "&", "&amp;")
		' Builds the result one character at a time; printable ASCII from 32 up to 127 is copied
		' unchanged.
		For CC = 1 To Len(sString)
			CurChar = AscW(Mid(sString, CC, 1))
			If CurChar > 31 Then
				If CurChar > 127 Then
					XMLEncode = XMLEncode & "&#" & CStr(CurChar) & ";"
				Else
					XMLEncode = XMLEncode & Mid(sString, CC, 1)
				End If
			Else
			End If
		Next
	End Function

	''' <summary>
	''' Replaces the encrypted parameter file with server data: the old .lstc is deleted, the node's
	''' content is wrapped in a DATA root, saved plain, encrypted and the plain copy deleted.
	''' Returns True only when the encryption reports success; a Nothing node returns False with no
	''' files touched.
	''' </summary>
	Function WsGetData(ByVal MyData As XmlNode) As Boolean
		WsGetData = False
		If MyData Is Nothing Then
			Return False
		End If
		Dim UpdWs As String
		DeleteFile(AppPath & "\stuff\data\parameter.lstc")
		Try

			UpdWs = "<?xml version=""1.0"" ?><DATA>" & MyData.InnerXml & "</DATA>"
			Dim MyXML As XmlDocument = New XmlDocument
			MyXML.LoadXml(UpdWs)
			MyXML.Save(AppPath & fn_Parameter)

			Dim aoCript As New md_clsAloCrypt

			If aoCript.encrypt3DES(True, AppPath & fn_Parameter, AppPath & "\stuff\data\parameter.lstc") Then
				WsGetData = True
			Else
				WsGetData = False
			End If
			DeleteFile(AppPath & fn_Parameter)
			MyXML = Nothing
		Catch ex As Exception
			Dim MyError As New md_clsErrore("WsGetData", "Errore salvataggio file parametri", True, Err)
			MyError = Nothing

		End Try
	End Function

	''' <summary>
	''' Merges server faults and moves into the jobs. An item already present, found by IndexById,
	''' is updated only while its Progressivo is 0, and then only its descriptive fields. A new item
	''' is added and its venue marked in MyLocaliLst; the venue is loaded through AddLocaliJob when
	''' listed, or fetched with AddLocaleUpdate and recorded in LocaliMancanti when not. Only
	''' XmlException is caught.
	''' </summary>
	Function WsGetWork(ByVal MyWsNode As XmlNode) As Boolean
		Dim CurGuasto As md_clsGuasto
		Dim GuastoKey As Integer
		Dim CurSpostamento As md_clsSpostamento
		Dim SpostamentoKey As Integer
		Dim MyNode As XmlNode
		Dim MyNodeColg As XmlNodeList
		Dim LocKey As String
		Dim ErrorStep As String = ""
		workIsLoaded = False
		Try

			Dim OldGuasto As md_clsGuasto
			LocaliMancanti = ""
			MyNodeColg = MyWsNode.SelectNodes("GUASTI/GU/GUI")
			If Not MyNodeColg Is Nothing Then
				For Each MyNode In MyNodeColg
					CurGuasto = New md_clsGuasto
					CurGuasto = GetGuastoClsFromXML(MyNode)
					' IndexById returns a positive position for a known fault; zero or below means
					' a new one.
					GuastoKey = MyJobGuasti.IndexById(CurGuasto.IdGuasto)
					If GuastoKey > 0 Then
						'Guasto preesistente:
						If MyJobGuasti.Item(GuastoKey).Progressivo = 0 Then
							'se non lavorato aggiorno i dati del guasto in locale
							OldGuasto = MyJobGuasti.Item(GuastoKey)
							OldGuasto.Descrizione = CurGuasto.Descrizione
							OldGuasto.DataOraApertura = CurGuasto.DataOraApertura
							OldGuasto.LivelloUrgenza = CurGuasto.LivelloUrgenza
							OldGuasto.StatoGuasto = CurGuasto.StatoGuasto
							OldGuasto.StatoMacchina = CurGuasto.StatoMacchina
							OldGuasto = Nothing
						End If
					Else

						Dim NewG As md_clsGuasto
						NewG = MyJobGuasti.Add(CurGuasto)
						LocKey = "L" & CStr(NewG.IdLocale)
						If MyLocaliLst.KeyExist(LocKey) Then
							MyLocaliLst(LocKey).Utilizzato = 1
							MyLocaliLst(LocKey).Guasti = MyLocaliLst(LocKey).Guasti + 1
							MyLocaliLst(LocKey).TipoUtilizzo = MyLocaliLst(LocKey).TipoUtilizzo & "GUA\"
							AddLocaliJob(MyLocaliLst(LocKey).Index, MyLocaliLst(LocKey).IdDb, "Get Work")
						Else
							AddLocaleUpdate(NewG.IdLocale)
							' Each missing venue adds "," plus its id, so two misses give
							' ",12,40".
							LocaliMancanti = LocaliMancanti & "," & CurGuasto.IdLocale

						End If
						NewG = Nothing
					End If
				Next
			End If

			MyNodeColg = MyWsNode.SelectNodes("MOVE/SP/SPI")

			If Not MyNodeColg Is Nothing Then
				For Each MyNode In MyNodeColg
					CurSpostamento = New md_clsSpostamento
					CurSpostamento = GetSpostamentoClsFromXML(MyNode)
					SpostamentoKey = MyJobMove.IndexById(CurSpostamento.PianificazioneId)
					If SpostamentoKey > 0 Then
						'Spostamento preesistente:
						If MyJobMove.Item(SpostamentoKey).Progressivo = 0 Then
							'se non lavorato aggiorno i dati dello spostamento in locale
							With MyJobMove.Item(SpostamentoKey)
								.ApparecchioId = CurSpostamento.ApparecchioId
								.ApparecchioTipo = CurSpostamento.ApparecchioTipo
								.DataPianificazione = CurSpostamento.DataPianificazione
							End With

						End If
					Else
						Dim NewSpostamento As md_clsSpostamento
						NewSpostamento = MyJobMove.Add(GetSpostamentoClsFromXML(MyNode))
						' Both endpoints are checked in turn, so one move can fetch or mark two
						' venues.
						If NewSpostamento.DestinazioneId > 0 And NewSpostamento.DestinazioneTipo = "1" Then
							LocKey = "L" & CStr(NewSpostamento.DestinazioneId)
							If MyLocaliLst.KeyExist(LocKey) Then
								MyLocaliLst(LocKey).Utilizzato = 1
								MyLocaliLst(LocKey).Spostamenti = MyLocaliLst(LocKey).Spostamenti + 1
								MyLocaliLst(LocKey).TipoUtilizzo = MyLocaliLst(LocKey).TipoUtilizzo & "SPO\"
								AddLocaliJob(MyLocaliLst(LocKey).Index, MyLocaliLst(LocKey).IdDb, "Get Work")
							Else
								AddLocaleUpdate(NewSpostamento.DestinazioneId)
								LocaliMancanti = LocaliMancanti & "," & CurSpostamento.DestinazioneId
							End If
						End If
						If NewSpostamento.ProvenienzaId > 0 And NewSpostamento.ProvenienzaTipo = "1" Then
							LocKey = "L" & CStr(NewSpostamento.ProvenienzaId)
							If MyLocaliLst.KeyExist(LocKey) Then
								MyLocaliLst(LocKey).Utilizzato = 1
								MyLocaliLst(LocKey).Spostamenti = MyLocaliLst(LocKey).Spostamenti + 1
								MyLocaliLst(LocKey).TipoUtilizzo = MyLocaliLst(LocKey).TipoUtilizzo & "SPO\"
								AddLocaliJob(MyLocaliLst(LocKey).Index, MyLocaliLst(LocKey).IdDb, "Get Work")
							Else
								AddLocaleUpdate(NewSpostamento.ProvenienzaId)
								LocaliMancanti = LocaliMancanti & "," & CurSpostamento.ProvenienzaId
							End If
						End If
						NewSpostamento = Nothing
					End If
				Next
			End If
			MyLocalSettings.Logger.WriteLog("Locali Mancanti :" & LocaliMancanti)
		Catch ex As Xml.XmlException
			Dim MyError As New md_clsErrore("WsGetWork", "Errore aggiornamento file lavoro", True, Err)
			MyError = Nothing
		End Try


	End Function

	''' <summary>
	''' Saves the received node as stuff\in\new.aso wrapped in an ASO root, then runs ScanFile to
	''' import it. The result is True once the file is saved, before ScanFile runs; a Nothing node
	''' returns False.
	''' </summary>
	Public Function WsGetASO(ByRef MyASO As XmlNode) As Boolean
		WsGetASO = False
		If MyASO Is Nothing Then
			Exit Function
		End If


		Try
			Dim UpdWs As String
			UpdWs = "<?xml version=""1.0"" ?><ASO>" & MyASO.InnerXml & "</ASO>"
			Dim MyXML As XmlDocument = New XmlDocument
			MyXML.LoadXml(UpdWs)
			MyXML.Save(AppPath & "\stuff\in\new.aso")
			WsGetASO = True
			MyXML = Nothing
			ScanFile()
		Catch ex As Exception
			Dim MyError As New md_clsErrore("WsGetASO", "Errore aggiornamento Dati ricevuti. Il file potrebbe essere corrotto o troppo grande.", True, Err)
			MyError = Nothing
		End Try
	End Function
#End Region


	''' <summary>
	''' AppPath is set before fn_work; MyLocalSettings must already exist because the work file name
	''' uses its serial.
	''' </summary>
	Sub New()


		AppPath = locAppPath()

		fn_work = "\stuff\" & MyLocalSettings.Seriale & "_work.lst"
	End Sub

	''' <summary>
	''' Folder of the first module of the executing assembly.
	''' </summary>
	Private Function locAppPath() As String

		' Return the path where the executing assembly resides.
		Return System.IO.Path.GetDirectoryName( _
		  System.Reflection.Assembly.GetExecutingAssembly().GetModules()(0).FullyQualifiedName)
	End Function

	''' <summary>
	''' FileInfo.Delete does nothing when the file is missing; other failures, such as a file in
	''' use, are reported through md_clsErrore and the method returns.
	''' </summary>
	Public Sub DeleteFile(ByVal sFile As String)
		Try
			Dim info As System.IO.FileInfo = New System.IO.FileInfo(sFile)
			info.Delete()
		Catch ex As Exception
			Dim MyError As New md_clsErrore("Delete File", "Cancellazione non riuscita:" & sFile, False, Err)

		End Try
	End Sub

	''' <summary>
	''' Deletes files with the given extension in that folder only, not subfolders. The first
	''' failure ends the loop, and the count logged is the number reached so far.
	''' </summary>
	Public Sub DeleteFilesInPath(ByVal Path As String, ByVal FileType As String)
		Dim DirPath As New DirectoryInfo(Path)
		'Devo gestire se il file è lockato o no
		'ma per non farmela scappare se va per mira mia poi lo rifaccio
		Dim InFile As FileInfo
		MyLocalSettings.Logger.WriteLog("Delete file: " & FileType)
		Dim CountFile As Integer
		Try
			For Each InFile In DirPath.GetFiles("*." & FileType)
				CountFile += 1
				InFile.Delete()
			Next
		Catch ex As Exception
			MyLocalSettings.Logger.WriteLog("Delete complete: Errore:" & Err.Description)
		End Try
		MyLocalSettings.Logger.WriteLog("Delete complete: " & CountFile & " itens")
	End Sub

	''' <summary>
	''' When a staged copy with the .ex_ extension is present in AppPath, the matching .exe is
	''' replaced by a copy of it and the staged file is removed; only the first match is used.
	''' </summary>
	Public Sub UpdateLiveUpdate()

		Dim DirPath As New DirectoryInfo(AppPath)
		'Devo gestire se il file è lockato o no
		'ma per non farmela scappare se va per mira mia poi lo rifaccio
		Dim InFile As FileInfo
		Try
			For Each InFile In DirPath.GetFiles("PalmLiveUpdate.ex_")
				'Aggiorno il file
				DeleteFile(AppPath & "\PalmLiveUpdate.exe")
				InFile.CopyTo(AppPath & "\PalmLiveUpdate.exe")
				InFile.Delete()
				Exit For
			Next
		Catch ex As Exception
			MyLocalSettings.Logger.WriteLog("UpdateLiveUpdate: Errore:" & Err.Description)
		End Try
	End Sub


	''' <summary>
	''' Deletes files of the given extension whose last write is more than Giorni days before now by
	''' DateDiff. With the default 4, a file written 5 days ago goes and one written 4 days ago
	''' stays.
	''' </summary>
	Public Sub DeleteFilesOld(ByVal Path As String, ByVal FileType As String, Optional ByVal Giorni As Integer = 4)
		Dim DirPath As New DirectoryInfo(Path)
		'Devo gestire se il file è lockato o no
		'ma per non farmela scappare se va per mira mia poi lo rifaccio
		Dim InFile As FileInfo
		MyLocalSettings.Logger.WriteLog("Delete file: " & FileType)
		Dim CountFile As Integer
		Try
			For Each InFile In DirPath.GetFiles("*." & FileType)
				If DateDiff(DateInterval.Day, InFile.LastWriteTime, Date.Now) > Giorni Then
					CountFile += 1
					InFile.Delete()
				End If
			Next
		Catch ex As Exception
			MyLocalSettings.Logger.WriteLog("Delete complete: Errore:" & Err.Description)
		End Try
	End Sub


	''' <summary>
	''' Wraps File.Exists; any exception gives False.
	''' </summary>
	Private Function FileExist(ByVal sFile As String) As Boolean
		Try
			FileExist = System.IO.File.Exists(sFile)
		Catch ex As Exception
			FileExist = False
		End Try
	End Function

	''' <summary>
	''' Full path of the settings ini file under AppPath.
	''' </summary>
	Public ReadOnly Property PathIniFile() As String
		Get
			Return AppPath & fn_AloIni
		End Get
	End Property


	Public ReadOnly Property PathInterventiFile() As String
		Get
			Return AppPath & fn_Interventi
		End Get
	End Property

	Public ReadOnly Property PathMsgFile() As String
		Get
			Return AppPath & fn_Msg
		End Get
	End Property


	''' <summary>
	''' Encrypts the plain file into the encrypted name and deletes the plain file whether or not
	''' encryption succeeded; the result is False when encryption fails.
	''' </summary>
	Private Function FileCripta(ByVal FileNameClear As String, ByVal FileNameCriptato As String) As Boolean
		Dim aoCript As md_clsAloCrypt
		FileCripta = True
		aoCript = New md_clsAloCrypt
		If Not aoCript.encrypt3DES(True, FileNameClear, FileNameCriptato) Then
			MyLocalSettings.Logger.WriteLog("Errore durante il criptaggio di:" & FileNameClear)
			FileCripta = False
		End If
		DeleteFile(FileNameClear)
	End Function

	''' <summary>
	''' Must be called after the serial changes; otherwise SaveFileWork and LoadFileWork keep using
	''' the previous file name.
	''' </summary>
	Public Sub RefreshWorkName()
		fn_work = "\stuff\" & MyLocalSettings.Seriale & "_work.lst"
	End Sub

	''' <summary>
	''' Copies the work file to the new serial's name and deletes the old one. CopyTo without
	''' overwrite fails when the target exists; the error is reported and the old file stays.
	''' fn_work is not changed here, so RefreshWorkName is needed afterwards.
	''' </summary>
	Public Sub RenameFileWork(ByVal OldSeriale As String, ByVal NewSeriale As String)
		Try
			Dim info As System.IO.FileInfo
			Dim OldName As String
			Dim NewName As String
			OldName = AppPath & "\stuff\" & OldSeriale & "_work.lst"
			NewName = AppPath & "\stuff\" & NewSeriale & "_work.lst"
			info = New System.IO.FileInfo(OldName)
			info.CopyTo(NewName)
			info.Delete()
		Catch ex As Exception
			Dim MyError As New md_clsErrore("Rename File", "Rinomina del file non riuscita:" & OldSeriale, False, Err)

		End Try
	End Sub
End Class
