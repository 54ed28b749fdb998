' Keeps in-memory lists of fault reports, activities and to-do items, plus a list of maintenance
' records kept in step with an XML file. The keyed lists wrap a 1-based VB Collection and hand out
' keys from a per-list counter that only grows, with one letter prefix per type. Maintenance
' records are loaded either from an XML string, taking every record, or from the file on disk,
' taking only those matching IdApparecchio and Categoria. Both load paths clear the list first and
' share one node parser. InterventiUpdate then appends the records flagged isFromWS to what the
' file already holds and rewrites the file.
Imports System.Xml

Public Class md_colGuasti
    ''' <summary>
    ''' Backing VB Collection: positions start at 1 and keys must be unique, which the counter below
    ''' ensures within one list.
    ''' </summary>
    Private mcol As New Collection
    ''' <summary>
    ''' The key counter is never decremented, so after Remove a key such as G3 is not handed out
    ''' again.
    ''' </summary>
    Private NextIndex As Integer

    Public Function Add(ByVal IdGuasto As Long, ByVal idLocale As Long, ByVal Progressivo As Long) As md_clsGuasto
        Dim newObj As New md_clsGuasto
        newObj.IdGuasto = IdGuasto
        newObj.IdLocale = idLocale
        newObj.Progressivo = Progressivo
        NextIndex = NextIndex + 1
        ' The first call gives "G1"; any Key already on the object is overwritten.
        newObj.Key = "G" & NextIndex
        mcol.Add(newObj, newObj.Key)
        Return newObj
    End Function

    ''' <summary>
    ''' The incoming object's Key is overwritten, so passing an object that is already in this list
    ''' stores it a second time under a new key.
    ''' </summary>
    Public Function Add(ByVal newObj As md_clsGuasto) As md_clsGuasto
        NextIndex = NextIndex + 1
        newObj.Key = "G" & NextIndex
        mcol.Add(newObj, newObj.Key)
        Return newObj
    End Function

    Public Sub Remove(ByVal Key As String)
        mcol.Remove(Key)
    End Sub

    ''' <summary>
    ''' Probes by reading the item: the Collection throws for an unknown key, and any exception
    ''' becomes False.
    ''' </summary>
    Public Function KeyExist(ByVal Key As String) As Boolean
        Try
            Dim newObj As md_clsGuasto = mcol.Item(Key)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Linear scan that returns the 1-based position of the first report with that IdGuasto, or 0
    ''' when nothing matches or the scan fails. A return of 0 never clashes with a real position,
    ''' because positions start at 1.
    ''' </summary>
    Public Function IndexById(ByVal Id As Long) As Integer
        Try
            Dim ii As Integer
            For ii = 1 To Count()
                If Me.Item(ii).IdGuasto = Id Then
                    Return ii
                End If
            Next
            Return 0
        Catch ex As Exception
            Return 0
        End Try
    End Function


    ''' <summary>
    ''' There are two default indexers: a String argument looks up by generated key and an Integer
    ''' looks up by 1-based position. Both throw when nothing is found.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Key As String) As md_clsGuasto
        Get
            Return mcol.Item(Key)
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal Index As Integer) As md_clsGuasto
        Get
            Return mcol.Item(Index)
        End Get
    End Property

    Public Function Count()
        Return mcol.Count
    End Function

End Class

Public Class md_colInterventi
    ''' <summary>
    ''' Root element name: every XPath below starts from it, so the file must have a MANUT root.
    ''' </summary>
    Private Const XMLPath As String = "MANUT/"
    Public IdApparecchio As Long
    Public Categoria As String
    Public NomeApparecchio As String
    Private mcol As New Collection

    ''' <summary>
    ''' Shared parser. With bAll False, only nodes whose IDAPP equals IdApparecchio and whose CAT
    ''' equals Categoria are kept; bAll True keeps every node. Each kept node becomes a record
    ''' marked isFromWS and is added without a key. A Nothing list adds nothing.
    ''' </summary>
    Private Sub AddInterventiFromXML(ByVal MyNodeList As XmlNodeList, ByVal bAll As Boolean)
        If MyNodeList IsNot Nothing Then
            Dim xNode As XmlNode
            For Each xNode In MyNodeList
                If (XMLGetValueNum(xNode, "IDAPP") = Me.IdApparecchio And XMLGetValue(xNode, "CAT") = Me.Categoria) Or bAll Then
                    Dim newObj As New md_clsIntervento
                    newObj.IdGuasto = XMLGetValueNum(xNode, "ID")
                    newObj.NomeMacchina = XMLGetValue(xNode, "NOME")
                    newObj.IdApparecchio = XMLGetValueNum(xNode, "IDAPP")
                    newObj.Categoria = XMLGetValue(xNode, "CAT")
                    newObj.DataApertura = XMLGetValue(xNode, "DATAA")
                    newObj.DataChiusura = XMLGetValue(xNode, "DATAC")
                    newObj.DataIntervento = XMLGetValue(xNode, "DATAI")
                    newObj.Codice = XMLGetValue(xNode, "CODGUA")
                    newObj.Descrizione = XMLGetValue(xNode, "TEXT")
                    newObj.Intervento = XMLGetValue(xNode, "TEXTI")
                    ' This flag is what lets InterventiUpdate write the record back to the file
                    ' later.
                    newObj.isFromWS = True
                    Me.Add(newObj)
                End If
            Next
        End If
    End Sub

    Public Sub InterventiLoadXml(ByVal xmlString As String)
        ' Clearing first means a parse failure leaves the list either empty or holding only the
        ' nodes added before the error.
        mcol = New Collection
        MyLocalSettings.Logger.WriteLog("Interventi XML Start")
        Try
            Dim MyNodeList As XmlNodeList
            Dim xDoc As New XmlDocument
            ' With no resolver, the string cannot pull in external DTDs or entities while it
            ' loads.
            xDoc.XmlResolver = Nothing
            xDoc.LoadXml(xmlString)
            MyNodeList = xDoc.SelectNodes(XMLPath & "MAN/MANI")
            AddInterventiFromXML(MyNodeList, True)
            MyLocalSettings.Logger.WriteLog("Interventi XML elementi selezionati (" & Me.Count & ")")
        Catch ex As Exception
            ' The error is handed to md_clsErrore and the method carries on to the final log line.
            Dim er As New md_clsErrore("Interventi", "Errore sul file interventi.lst", True, Err)
            er = Nothing
        End Try
        MyLocalSettings.Logger.WriteLog("Interventi XML Complete")
    End Sub

    Public Sub InterventiSearch()
        mcol = New Collection
        MyLocalSettings.Logger.WriteLog("Interventi Start:" & Me.IdApparecchio & " " & Me.Categoria)
        Try
            ' Exit Sub leaves with the list already emptied and skips the Complete log line below.
            If Not IO.File.Exists(GenFileManager.PathInterventiFile) Then
                Exit Sub
            End If
            Dim MyNodeList As XmlNodeList
            Dim xDoc As New XmlDocument
            xDoc.Load(GenFileManager.PathInterventiFile)
            MyLocalSettings.Logger.WriteLog("Interventi File Loaded")
            MyNodeList = xDoc.SelectNodes(XMLPath & "MAN/MANI")
            AddInterventiFromXML(MyNodeList, False)
            MyLocalSettings.Logger.WriteLog("Interventi elementi selezionati (" & Me.Count & ")")
        Catch ex As Exception
            Dim er As New md_clsErrore("Interventi", "Errore sul file interventi.lst", True, Err)
            er = Nothing
        End Try
        MyLocalSettings.Logger.WriteLog("Interventi Complete")
    End Sub

    Public Sub InterventiUpdate()
        ' With nothing to add, the file is left untouched.
        If Count() = 0 Then
            Exit Sub
        End If
        Dim x As Integer
        Dim sbInt As New Text.StringBuilder
        Try
            If IO.File.Exists(GenFileManager.PathInterventiFile) Then
                Dim xDocOld As New XmlDocument

                xDocOld.Load(GenFileManager.PathInterventiFile)
                MyLocalSettings.Logger.WriteLog("Interventi File originale Loaded")
                ' Keeps the existing children of MAN as raw text, so records already in the file
                ' stay and the new ones are appended after them. If this read fails, the rebuild
                ' still goes ahead with whatever has been collected.
                sbInt.Append(xDocOld.SelectSingleNode(XMLPath & "MAN").InnerXml)
                xDocOld = Nothing
            End If
        Catch ex As Exception
            Dim er As New md_clsErrore("Interventi", "Errore salvataggio interventi.lst", True, Err)
            er = Nothing
        End Try

        ' Only records with isFromWS are written; records added through Add with the flag False
        ' are skipped.
        For x = 1 To Count()
            If Item(x).isFromWS Then
                sbInt.Append(Item(x).GetXMLString)
            End If
        Next

        Try
            ' Deletion comes first, so the file exists again only if the rebuilt text parses and
            ' saves.
            GenFileManager.DeleteFile(GenFileManager.PathInterventiFile)

            ' Wraps the collected MANI elements in MANUT/MAN, the same path the loaders query.
            Dim xString As String = "<?xml version=""1.0"" ?><MANUT><MAN>" & sbInt.ToString & "</MAN></MANUT>"

            Dim xDoc As New XmlDocument
            ' The text is parsed before saving, so a malformed fragment raises an error here and
            ' goes to the handler.
            xDoc.LoadXml(xString)
            xDoc.Save(GenFileManager.PathInterventiFile)
        Catch ex As Exception
            Dim er As New md_clsErrore("Interventi", "Errore in fase di salvataggio", True, Err)
            er = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Adds without a key, so these records can be reached only by position.
    ''' </summary>
    Public Function Add(ByVal newObj As md_clsIntervento) As md_clsIntervento
        mcol.Add(newObj)
        Return newObj
    End Function

    Default Public ReadOnly Property Item(ByVal Index As Integer) As md_clsIntervento
        Get
            Return mcol.Item(Index)
        End Get
    End Property

    Public Function Count()
        Return mcol.Count
    End Function

End Class

Public Class md_colAttivita
    Private mcol As New Collection
    Private NextIndex As Integer

    ''' <summary>
    ''' Uses the same keying scheme as the fault list with prefix A, so the first Add gives "A1".
    ''' </summary>
    Public Function Add(ByVal Progressivo As Long) As md_clsAttivita
        Dim newObj As New md_clsAttivita
        newObj.Progressivo = Progressivo
        NextIndex = NextIndex + 1
        newObj.Key = "A" & NextIndex
        mcol.Add(newObj, newObj.Key)
        Return newObj
    End Function

    Public Function Add(ByVal newObj As md_clsAttivita) As md_clsAttivita
        NextIndex = NextIndex + 1
        newObj.Key = "A" & NextIndex
        mcol.Add(newObj, newObj.Key)
        Return newObj
    End Function

    Public Sub Remove(ByVal Key As String)
        mcol.Remove(Key)
    End Sub

    Public Function KeyExist(ByVal Key As String) As Boolean
        Try
            Dim newObj As md_clsAttivita = mcol.Item(Key)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Default Public ReadOnly Property Item(ByVal Key As String) As md_clsAttivita
        Get
            Return mcol.Item(Key)
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal Index As Integer) As md_clsAttivita
        Get
            Return mcol.Item(Index)
        End Get
    End Property

    Public Function Count()
        Return mcol.Count
    End Function

End Class

Public Class md_colToDo
    Private mcol As New Collection
    Private NextIndex As Integer

    ''' <summary>
    ''' Uses the same keying scheme with prefix T, so the first Add gives "T1".
    ''' </summary>
    Public Function Add(ByVal ID As Long) As md_clsToDo
        Dim newObj As New md_clsToDo
        newObj.ID = ID
        NextIndex = NextIndex + 1
        newObj.Key = "T" & NextIndex
        mcol.Add(newObj, newObj.Key)
        Return newObj
    End Function

    Public Function Add(ByVal newObj As md_clsToDo) As md_clsToDo
        NextIndex = NextIndex + 1
        newObj.Key = "T" & NextIndex
        mcol.Add(newObj, newObj.Key)
        Return newObj
    End Function

    Public Sub Remove(ByVal Key As String)
        mcol.Remove(Key)
    End Sub

    Public Function KeyExist(ByVal Key As String) As Boolean
        Try
            Dim newObj As md_clsToDo = mcol.Item(Key)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Default Public ReadOnly Property Item(ByVal Key As String) As md_clsToDo
        Get
            Return mcol.Item(Key)
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal Index As Integer) As md_clsToDo
        Get
            Return mcol.Item(Index)
        End Get
    End Property

    Public Function Count()
        Return mcol.Count
    End Function

End Class
