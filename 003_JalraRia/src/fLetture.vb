''' <summary>
''' Fetches a venue's network counter readings from a web service by polling, and shows each
''' device's status in a list. AttivaForm stores the venue and optional device code, prepares the
''' list and opens the form modally. The AVVIA LETTURA menu starts the timer. Each tick turns the
''' timer off, makes one service call and passes the reply to checXML. checXML parses the reply into
''' shared fields, refills the list, and then does one of three things: it stops on an error, saves
''' the readings once the workflow reports COMPLETED, or turns the timer back on to poll again.
''' </summary>
Public Class fLetture
    Dim MyListaApparecchi As New ListaIncassiApparecchiUtility
    Dim curLocale As md_clsLocale
    Dim CodeIDSelected As String
    Dim MyXmlOutput As String
    Dim WS_Errore As String = ""
    Dim WS_Status As String = ""
    Dim WS_StatusWorkFlow As String
    Dim XmlApparecchi As Xml.XmlNodeList

    'Entry Point Nella State Machine del Programma
    Public Sub AttivaForm(ByRef oCurlocale As md_clsLocale, Optional ByVal CodeId As String = "")
        'Carichiamo proprietà per il punto vendita selezionato
        'Faccio vedere la lista di Apparecchi con le letture aggiuntive
        curLocale = oCurlocale
        CodeIDSelected = CodeId
        LblLocale.Text = curLocale.Nome
        LISTA_Set()
        UpdateProgress("Cliccare il menù AVVIA LETTURA per acquisire i contatori di rete")
        ' ShowDialog blocks here, so AttivaForm returns to its caller only after the form is
        ' closed.
        ShowDialog()
    End Sub

    Private Sub LISTA_Set()
        MyListaApparecchi.curImageList = ImgApparecchi
        MyListaApparecchi.curLista = aListMenuA
        MyListaApparecchi.TemaMain = JalraRia.Tema.MainMenuItem
        MyListaApparecchi.Init(True)
    End Sub
    Private Sub LISTA_Fill()
        ' Rows are cleared on every reply, so the list always shows just the latest response, and
        ' nothing at all when no RQI nodes came back.
        aListMenuA.DataRows.Clear()
        aListMenuA.BeginUpdate()
        If XmlApparecchi IsNot Nothing Then
            For Each MyCharNode As Xml.XmlNode In XmlApparecchi
                ' Each row gets the overall reply status in WS_Status together with its own STATUS
                ' node.
                MyListaApparecchi.AddApparecchioContatore(XMLGetValue(MyCharNode, "CODEID"), WS_Status, XMLGetValue(MyCharNode, "STATUS"))
            Next
        End If
        aListMenuA.EndUpdate()
    End Sub

    Private Sub updateApparecchi()
        Dim MyCNOUT As String
        Dim MyCNIN As String
        Dim MyCodeId As String
        Dim nx As Integer

        Dim MyCharNode As Xml.XmlNode
        Dim MyLettura As md_clsLettura

        ' This is reached only from checXML after XmlApparecchi has been set, so the loop never
        ' sees Nothing.
        For Each MyCharNode In XmlApparecchi
            MyCodeId = XMLGetValue(MyCharNode, "CODEID")
            MyCNIN = XMLGetValue(MyCharNode, "CNIN")
            MyCNOUT = XMLGetValue(MyCharNode, "CNOUT")

            ' Exist returns 0 when the code is not yet present. Otherwise an existing reading is
            ' overwritten in place, so a repeated poll does not add duplicates.
            nx = MyJobLetture.Exist(MyCodeId)
            If nx = 0 Then
                MyLettura = New md_clsLettura
            Else
                MyLettura = MyJobLetture.Item(nx)
            End If
            MyLettura.CreateString(MyCodeId, MyCNIN, MyCNOUT, _
                                   "Lettura da rete: " & XMLGetValue(MyCharNode, "PROG_RICHIESTA"))
            MyLettura.Tipo = "Rete"
            MyLettura.ToSend = 1
            'Aggiorno solo se non esiste
            If nx = 0 Then MyJobLetture.Add(MyLettura)
        Next
        ' The work file is saved once, after every reading has been updated.
        GenFileManager.SaveFileWork("Salvataggio Letture da rete")
    End Sub


    Private Sub MenuBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        ' The timer is stopped before closing, so no tick can fire once the form is gone.
        tmrPolling.Enabled = False
        Me.Close()
    End Sub
    Private Sub checXML()
        ' An empty reply ends polling: the tick already disabled the timer, and only the menu can
        ' start it again.
        If MyXmlOutput = "" Then
            UpdateProgress("Nessuna Risposta")
            Exit Sub
        End If

        Dim MyXml As New Xml.XmlDocument
        ' With no resolver, external DTDs and entities in the reply are not fetched.
        MyXml.XmlResolver = Nothing
        MyXml.LoadXml(MyXmlOutput)
        WS_Errore = XMLGetValue(MyXml, "CONTATORI/ERRFLUSSO")
        WS_Status = XMLGetValue(MyXml, "CONTATORI/STATUS")
        WS_StatusWorkFlow = XMLGetValue(MyXml, "CONTATORI/WFS")

        'Riempo Elenco Apparecchi
        XmlApparecchi = MyXml.SelectNodes("CONTATORI/RQ/RQI")
        UpdateProgress(WS_Status)
        LISTA_Fill()

        If WS_Errore <> "" Then UpdateProgress(WS_Errore, True)

        'Va in errore
        If WS_StatusWorkFlow = "ERROR" Or WS_Errore <> "" Then
            ' The timer stays off, so an error or ERROR state ends polling until the user restarts
            ' it.
            Exit Sub
        End If

        If WS_StatusWorkFlow = "COMPLETED" Then
            UpdateProgress("Operazione terminata, contatori acquisiti")
            updateApparecchi()
        Else
            'Riattiva Evento 
            tmrPolling.Enabled = True
        End If

    End Sub
    Private Sub UpdateProgress(ByVal Msg As String, Optional ByVal bErrore As Boolean = False)
        LblProgress.Text = Msg
        If bErrore Then
            LblProgress.ForeColor = Color.Red
        Else
            LblProgress.ForeColor = Color.Black
        End If
        LblProgress.Refresh()
        ' DoEvents repaints the form while the service call runs synchronously on the UI thread.
        Application.DoEvents()
    End Sub
    Private Sub MnuLeggi_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuLeggi.Click
        'Inizio Lettura
        UpdateProgress("Inizio connessione con il sistema centrale ....")
        tmrPolling.Enabled = True
    End Sub
   
    Private Sub tmrPolling_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrPolling.Tick
        ' The timer is disabled first because DoEvents inside UpdateProgress could otherwise
        ' deliver another tick during the call.
        tmrPolling.Enabled = False
        UpdateProgress("Mi collego al Money Gate per aggiornamenti ....")

        MyXmlOutput = silWS_GetContatori(curLocale.IdDb, curLocale.VESE, CodeIDSelected)
        checXML()


    End Sub
End Class
