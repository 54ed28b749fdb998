' Loads the program's parameter data and warehouse data from XML files into shared keyed
' collections held in public fields. A file whose name ends in c is decrypted into the XML
' document first. loadFileParameter rebuilds every parameter collection except Apparecchi from the
' PARAM sections. loadFileMagazzino rebuilds Apparecchi, with the nested counters of each device,
' from MAGAZ/AM/AMI. Each loader clears its own loaded flag on entry and sets it only after the
' whole file has been read, so callers should check paramFileLoaded and magazFileLoaded before
' using the collections.
Imports System.IO

Public Class md_clsParameters

    ''' <summary>
    ''' The rest of the program reads these collections directly. A reload assigns a new instance
    ''' rather than clearing the old one, so any reference held elsewhere keeps pointing at the
    ''' previous data.
    ''' </summary>
    Public Gateways As md_colGateway
    Public Automezzi As md_colAutomezzi
    Public Utenti As md_colUtenti
    Public Causali As md_colCausali
    Public Agenti As md_colAgenti
    Public Associati As md_colAssociati
    Public Concessionari As md_colConcessionari
    Public Societa As md_colSocieta
    Public Profili As md_colProfiliLocale
    Public Giri As md_colGiri
    Public Apparecchi As md_colApparecchi


    ''' <summary>
    ''' Each flag becomes True only at the end of a complete load. It stays False after a missing
    ''' file, a failed decryption or any exception.
    ''' </summary>
    Public paramFileLoaded As Boolean
    Public magazFileLoaded As Boolean

    ''' <summary>
    ''' Replaces all eleven collections, including Apparecchi, with empty ones and marks both files
    ''' as not loaded.
    ''' </summary>
    Public Sub ResetParametri()

        Gateways = New md_colGateway
        Automezzi = New md_colAutomezzi
        Utenti = New md_colUtenti
        Causali = New md_colCausali
        Agenti = New md_colAgenti
        Associati = New md_colAssociati
        Concessionari = New md_colConcessionari
        Societa = New md_colSocieta
        Profili = New md_colProfiliLocale
        Giri = New md_colGiri
        Apparecchi = New md_colApparecchi

        paramFileLoaded = False
        magazFileLoaded = False

    End Sub

    ''' <summary>
    ''' Rebuilds the ten parameter collections from sFileName one section at a time. Each
    ''' PARAM/xx/xxI node becomes one object added to its collection, and most collections derive
    ''' the lookup key from the object's id.
    ''' </summary>
    Public Sub loadFileParameter(ByVal sFileName As String)
        Dim objNode, obj As Xml.XmlNode
        Dim PNodes As Xml.XmlNodeList
        Dim xmlDoc As Xml.XmlDocument
        Dim MyGateway As md_clsGateway
        Dim MyAutom As md_clsAutomezzo
        Dim MyUtente As md_clsUtente
        Dim MyCaus As md_clsCausale
        Dim MySocieta As md_clsSocieta
        ' myl names the section currently being read, so the error raised in the Catch reports
        ' where reading stopped.
        Dim myl As String = "Start"
        Dim MyAgente As md_clsAgente
        Dim MyAssociato As md_clsAssociato
        Dim MyConcessionario As md_clsConcessionario
        Dim MyGiro As md_clsGiro
        Dim MyProfilo As md_clsProfiloLocale

        ' The collections are replaced before the file is checked, so a missing or undecryptable
        ' file leaves them empty rather than holding earlier data. Apparecchi is not touched here.
        Gateways = New md_colGateway
        Automezzi = New md_colAutomezzi
        Utenti = New md_colUtenti
        Societa = New md_colSocieta
        Agenti = New md_colAgenti
        Causali = New md_colCausali
        Concessionari = New md_colConcessionari
        Associati = New md_colAssociati
        Profili = New md_colProfiliLocale
        Giri = New md_colGiri

        MyLocalSettings.Logger.WriteLog("LoadFileParameter Start")

        paramFileLoaded = False

        Try
            ' For a missing file the method returns with empty collections and paramFileLoaded
            ' False, and no error is raised.
            If System.IO.File.Exists(sFileName) = False Then Exit Sub

            myl = "Lettura file"
            xmlDoc = New Xml.XmlDocument

            If Right(sFileName, 1) = "c" Then
                Dim MyCrypt As md_clsAloCrypt
                MyCrypt = New md_clsAloCrypt
                ' A failed decryption returns the same way as a missing file.
                If MyCrypt.decrypt3DESToXmlDoc(True, sFileName, xmlDoc) = False Then
                    Exit Sub
                End If
            Else
                xmlDoc.Load(sFileName)
            End If


            ' Seleziona i gateway (GW)
            myl = "Gateway"
            ' SelectNodes returns an empty list when a section is absent, so a missing section
            ' just leaves its collection empty.
            PNodes = xmlDoc.SelectNodes("PARAM/GW/GWI")
            If Not PNodes Is Nothing Then
                For Each objNode In PNodes
                    MyGateway = New md_clsGateway
                    MyGateway.Key = XMLGetValue(objNode, "KEY")
                    MyGateway.Etichetta = XMLGetValue(objNode, "ETI")
                    MyGateway.URL = XMLGetValue(objNode, "URL")
                    MyGateway.SiteKey = XMLGetValue(objNode, "SKEY")
                    ' Gateway keys come straight from the file's KEY value. A repeated key makes
                    ' Collection.Add throw, which ends the whole load in the Catch below, with the
                    ' collections filled only up to that point.
                    Gateways.Add(MyGateway)
                Next objNode
            End If

            ' Seleziona gli automezzi (AU)
            myl = "Automezzi"
            PNodes = xmlDoc.SelectNodes("PARAM/AU/AUI")
            If Not PNodes Is Nothing Then
                For Each objNode In PNodes
                    MyAutom = New md_clsAutomezzo
                    MyAutom.Id = XMLGetValueNum(objNode, "ID")
                    MyAutom.Modello = XMLGetValue(objNode, "MOD")
                    MyAutom.Targa = XMLGetValue(objNode, "TG")
                    Automezzi.Add(MyAutom)
                Next objNode
            End If

            ' Seleziona gli utenti (US)
            myl = "Utenti"
            PNodes = xmlDoc.SelectNodes("PARAM/US/USI")
            If Not PNodes Is Nothing Then
                For Each objNode In PNodes
                    MyUtente = New md_clsUtente
                    MyUtente.ID = XMLGetValueNum(objNode, "ID")
                    MyUtente.Nome = XMLGetValue(objNode, "NOME")
                    MyUtente.PIN = XMLGetValue(objNode, "PIN")
                    MyUtente.FondoCassa = XMLGetValueNum(objNode, "CASSA")
                    MyUtente.RemoteId = XMLGetValue(objNode, "REMID")
                    MyUtente.RemotePwd = XMLGetValue(objNode, "REMPWD")
                    MyUtente.Tipo = XMLGetValue(objNode, "TIPO")
                    MyUtente.Licenza = XMLGetValue(objNode, "LIC")
                    MyUtente.Code = XMLGetValue(objNode, "CODE")
                    Utenti.Add(MyUtente)
                Next objNode
            End If

            ' Seleziona le causali (CA)
            myl = "Causali"
            PNodes = xmlDoc.SelectNodes("PARAM/CA/CAI")
            If Not PNodes Is Nothing Then
                For Each objNode In PNodes
                    MyCaus = New md_clsCausale
                    MyCaus.IdCausale = XMLGetValueNum(objNode, "ID")
                    MyCaus.Descrizione = XMLGetValue(objNode, "TEXT")
                    MyCaus.Tipo = XMLGetValue(objNode, "TIPO")
                    ' Causali are keyed by Tipo plus id, so the same id may appear once under each
                    ' Tipo.
                    Causali.Add(MyCaus)
                Next objNode
            End If
            ' SO - Societa
            myl = "Societa"
            PNodes = xmlDoc.SelectNodes("PARAM/SO/SOI")
            If Not PNodes Is Nothing Then
                For Each objNode In PNodes
                    MySocieta = New md_clsSocieta
                    MySocieta.IdSocieta = XMLGetValueNum(objNode, "ID")
                    MySocieta.NomeSocieta = XMLGetValue(objNode, "NOME")
                    MySocieta.Indirizzo = XMLGetValue(objNode, "IND")
                    MySocieta.Localita = XMLGetValue(objNode, "LOC")
                    MySocieta.PI = XMLGetValue(objNode, "PI")
                    Societa.Add(MySocieta)
                Next objNode
            End If
            ' AG - Agenti
            myl = "Agenti"
            PNodes = xmlDoc.SelectNodes("PARAM/AG/AGI")
            If Not PNodes Is Nothing Then
                For Each objNode In PNodes
                    MyAgente = New md_clsAgente
                    MyAgente.IdAgente = XMLGetValueNum(objNode, "ID")
                    MyAgente.NomeAgente = XMLGetValue(objNode, "NOME")
                    MyAgente.Telefono = XMLGetValue(objNode, "TEL")
                    Agenti.Add(MyAgente)
                Next objNode
            End If

            ' AS - Associati
            myl = "Associati"
            PNodes = xmlDoc.SelectNodes("PARAM/AS/ASI")
            If Not PNodes Is Nothing Then
                For Each objNode In PNodes
                    MyAssociato = New md_clsAssociato
                    MyAssociato.IdAssociato = XMLGetValueNum(objNode, "ID")
                    MyAssociato.NomeAssociato = XMLGetValue(objNode, "NOME")
                    MyAssociato.Telefono = XMLGetValue(objNode, "TEL")
                    Associati.Add(MyAssociato)
                Next objNode
            End If

            ' CR - Concessionari
            myl = "Concessionari"
            PNodes = xmlDoc.SelectNodes("PARAM/CR/CRI")
            If Not PNodes Is Nothing Then
                For Each objNode In PNodes
                    MyConcessionario = New md_clsConcessionario
                    MyConcessionario.IdConcessionario = XMLGetValueNum(objNode, "ID")
                    MyConcessionario.NomeConcessionario = XMLGetValue(objNode, "NOME")
                    MyConcessionario.Macro = XMLGetValue(objNode, "MACRO")
                    MyConcessionario.Indirizzo = XMLGetValue(objNode, "IND")
                    MyConcessionario.PI = XMLGetValue(objNode, "PI")
                    MyConcessionario.CIG = XMLGetValue(objNode, "CIG")
                    Concessionari.Add(MyConcessionario)
                Next objNode
            End If

            ' GR - Giri
            myl = "Giri"
            PNodes = xmlDoc.SelectNodes("PARAM/GR/GRI")
            If Not PNodes Is Nothing Then
                For Each objNode In PNodes
                    MyGiro = New md_clsGiro
                    ' Giro ID is read with XMLGetValue rather than XMLGetValueNum, as the other
                    ' sections' ids are. md_colGiri then prefixes it with G to form the key.
                    MyGiro.ID = XMLGetValue(objNode, "ID")
                    MyGiro.Giorno = XMLGetValue(objNode, "GIORNO")
                    MyGiro.Descrizione = XMLGetValue(objNode, "TEXT")
                    MyGiro.EsattoreId = XMLGetValueNum(objNode, "ESATTORE")
                    MyGiro.IdLocali = XMLGetValue(objNode, "IDSLOC")
                    Giri.Add(MyGiro)
                Next objNode
            End If

            ' PR - Profili

            myl = "Profili"
            PNodes = xmlDoc.SelectNodes("PARAM/PR/PRI")
            If Not PNodes Is Nothing Then
                For Each objNode In PNodes
                    MyProfilo = New md_clsProfiloLocale
                    ' Each assignment replaces the default set by the md_clsProfiloLocale
                    ' constructor. The tag names differ from the field names here: BO_Modo comes
                    ' from BO_MODOPAGAMENTO, and RS_Modo and RS_Valore come from RF_MODO and
                    ' RF_VALORE.
                    With MyProfilo
                        .IdProfilo = XMLGetValueNum(objNode, "ID")
                        .Descrizione = XMLGetValue(objNode, "TEXT")
                        .BO_Limite = XMLGetValue(objNode, "BO_LIMITE")
                        .BO_Apparecchi = XMLGetValue(objNode, "BO_APPARECCHI")
                        .BO_Modo = XMLGetValue(objNode, "BO_MODOPAGAMENTO")
                        .RH_Modo = XMLGetValue(objNode, "RH_MODO")
                        .RH_Valore = XMLGetValueNum(objNode, "RH_VALORE")
                        .RS_Modo = XMLGetValue(objNode, "RF_MODO")
                        .RS_Valore = XMLGetValueNum(objNode, "RF_VALORE")
                    End With
                    Profili.Add(MyProfilo)
                Next objNode
            End If


            MyLocalSettings.Logger.WriteLog("LoadFileParameter Complete")

            ' Reached only if every section was read without an exception.
            paramFileLoaded = True

        Catch ex As Exception
            ' Malformed XML or a duplicate key lands here, and the sections already read stay in
            ' their collections.
            paramFileLoaded = False
            Dim x As New md_clsErrore("LoadParameter", "Errore sul file data [" & myl & "]", True, Err)
            x = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds Apparecchi from the MAGAZ/AM/AMI nodes of sFileName, decrypting the file first when
    ''' its name ends in c. Each device's counters are attached from its own nested CNT/CNTI nodes.
    ''' </summary>
    Public Sub loadFileMagazzino(ByVal sFileName As String)
        Dim objNode, obj As Xml.XmlNode
        Dim MNodes As Xml.XmlNodeList
        Dim xmlDoc As Xml.XmlDocument

        Dim MyAppare As md_clsApparecchio

        MyLocalSettings.Logger.WriteLog("LoadFileMagazzino Start")

        magazFileLoaded = False

        Try
            ' Unlike loadFileParameter, an early exit here leaves the previous Apparecchi
            ' collection in place, because it is replaced only after the file has been read.
            If System.IO.File.Exists(sFileName) = False Then Exit Sub

            xmlDoc = New Xml.XmlDocument

            If Right(sFileName, 1) = "c" Then
                Dim MyCrypt As md_clsAloCrypt
                MyCrypt = New md_clsAloCrypt
                If MyCrypt.decrypt3DESToXmlDoc(True, sFileName, xmlDoc) = False Then
                    Exit Sub
                End If
            Else
                xmlDoc.Load(sFileName)
            End If

            MyLocalSettings.Logger.WriteLog("LoadFileMagazzino File Loaded")

            ' Seleziona gli apparecchi (AM)
            MNodes = xmlDoc.SelectNodes("MAGAZ/AM/AMI")
            ' From here on, an exception leaves a partly filled collection and magazFileLoaded
            ' False.
            Apparecchi = New md_colApparecchi
            If Not MNodes Is Nothing Then
                For Each objNode In MNodes
                    MyAppare = New md_clsApparecchio
                    MyAppare.IdDb = XMLGetValue(objNode, "ID")
                    MyAppare.Nome = XMLGetValue(objNode, "NOME")
                    MyAppare.Codice = XMLGetValue(objNode, "CODE")

                    MyAppare.Identificativo = XMLGetValue(objNode, "IDENT")
                    MyAppare.NullaOsta = XMLGetValue(objNode, "NO")
                    MyAppare.Categoria = XMLGetValue(objNode, "CAT")
                    MyAppare.Comma = XMLGetValueNum(objNode, "COMMA")
                    MyAppare.Tipo = XMLGetValueNum(objNode, "TP")
                    MyAppare.TipoIncasso = XMLGetValueNum(objNode, "TPINC")
                    MyAppare.IdSocieta = XMLGetValueNum(objNode, "IDSOC")
                    MyAppare.IdAssociato = XMLGetValueNum(objNode, "IDASS")
                    MyAppare.IdConcessionario = XMLGetValueNum(objNode, "IDCON")
                    MyAppare.PercLocaleSuNetto = XMLGetValueNum(objNode, "PERCNETTO")

                    MyAppare.PercTassePreu = XMLGetValueNum(objNode, "PREU")
                    MyAppare.PercTasseAAMS = XMLGetValueNum(objNode, "AAMS")
                    MyAppare.PercDivisione = XMLGetValueNum(objNode, "PERDIV")
                    MyAppare.PercRete = XMLGetValueNum(objNode, "PERRETE")
                    MyAppare.ReteImportoFisso = XMLGetValueNum(objNode, "RETEFISSO")
                    MyAppare.ReteTipo = XMLGetValueNum(objNode, "RETETIPO")
                    '
                    ' Seleziona contatori (CNT)
                    Dim ConNodes As Xml.XmlNodeList
                    Dim objContatore As Xml.XmlNode
                    ' The path is relative to the current AMI node, so only this device's counters
                    ' are selected.
                    ConNodes = objNode.SelectNodes("CNT/CNTI")

                    ' Every device gets a fresh counter collection, which stays empty when the
                    ' device has no CNT section.
                    MyAppare.Contatori = New md_colContatori
                    If Not ConNodes Is Nothing Then
                        For Each objContatore In ConNodes
                            MyAppare.Contatori.Add(GetContatoreClsFromXML(objContatore))
                        Next
                    End If
                    '
                    Apparecchi.Add(MyAppare)
                Next objNode
            End If
            MyLocalSettings.Logger.WriteLog("LoadFileMagazzino Apparecchi magazzino (" & Apparecchi.Count & ")")

            magazFileLoaded = True

        Catch ex As Exception
            Dim x As New md_clsErrore("LoadMagazzino", "Errore sul file data", True, Err)
            x = Nothing
        End Try

        ' Written after success and after a caught exception. The early exits for a missing file
        ' or a failed decryption skip it.
        MyLocalSettings.Logger.WriteLog("LoadFileMagazzino Complete")

    End Sub

    ' Carica un contatore da file (XML)
    Private Function GetContatoreClsFromXML(ByVal MyNode As Xml.XmlNode) As md_clsContatore
        ' Maps one CNTI node to a counter: TP goes to Tipo, OLD to cnOld, NEW to cnNew and PZ to
        ' Prezzo.
        Dim MyCont As md_clsContatore
        MyCont = New md_clsContatore
        MyCont.Tipo = XMLGetValue(MyNode, "TP")
        MyCont.cnOld = XMLGetValueNum(MyNode, "OLD")
        MyCont.cnNew = XMLGetValueNum(MyNode, "NEW")
        MyCont.Prezzo = XMLGetValueNum(MyNode, "PZ")
        Return MyCont
    End Function


End Class
