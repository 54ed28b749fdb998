''' <summary>
''' Models device messages and keeps them in a collection keyed "M" plus a running number.
''' CheckMsgFile clears the collection and loadMsgFile refills it from the MSGI nodes of the message
''' file. saveMsgFile writes every message back through SetXMLMsg, which can also write only the
''' pending ones. A message with ToSend equal to 1 counts as still to send, for both SetXMLMsg and
''' DaInviare.
''' </summary>
Public Class md_clsMessaggio
    Public Key As String
    Public IdMessaggio, Progressivo As Long
    Public DataOra, Mittente As String
    Public Direzione As String = "IN"
    Public Tipo As String = "Messaggio"""
    Public Messaggio As String
    Public Funzione As String
    Public IdLocale As Long
    Public Letto As Boolean
    Public ToSend As Byte
    ''' <summary>
    ''' loadMsgFile overwrites this timestamp with the DATA value from the file.
    ''' </summary>
    Public Sub New()
        DataOra = Format(Date.Now(), "yyyyMMddHHmm")
    End Sub

    ''' <summary>
    ''' Returns "1" for any direction other than "OUT", including an empty one, and "0" for "OUT";
    ''' the integer is stored as its text.
    ''' </summary>
    Function getIcona() As String
        'VOCE _NORMALE = 0
        'VOCE _USCITA = 1

        Dim s As String = 0
        If Direzione <> "OUT" Then
            s = 1
        End If

        Return s
    End Function
    Function Destinatario() As String
        Dim s As String = "Sede"
        If Direzione = "OUT" Then
            s = "Tu"
        End If
        Return s
    End Function

End Class
''' <summary>
''' NextIndex is not reset by Clear, so keys keep growing across reloads and a new key never repeats
''' an earlier one in the same instance.
''' </summary>
Public Class md_colMessaggi
    Private mcol As New Collection
    Private NextIndex As Integer
    Public NewMessage As Integer

    ''' <summary>
    ''' The new message keeps the defaults set by its constructor: the current time and direction
    ''' "IN".
    ''' </summary>
    Public Function Add(ByVal IdMessaggio As Long, ByVal Progressivo As Long, ByVal Tipo As String) As md_clsMessaggio
        Dim objNewMember As md_clsMessaggio

        objNewMember = New md_clsMessaggio
        objNewMember.IdMessaggio = IdMessaggio
        objNewMember.Progressivo = Progressivo
        objNewMember.Tipo = Tipo
        NextIndex += 1
        objNewMember.Key = "M" & NextIndex
        mcol.Add(objNewMember, objNewMember.Key)
        Return objNewMember
    End Function
    Public Function Add(ByVal newObj As md_clsMessaggio) As md_clsMessaggio

        NextIndex += 1
        newObj.Key = "M" & NextIndex
        mcol.Add(newObj, newObj.Key)
        Return newObj
    End Function
    Public Sub Clear()
        mcol = New Collection
    End Sub
    Public Sub Remove(ByVal Key As String)
        mcol.Remove(Key)
    End Sub
    ''' <summary>
    ''' Any lookup failure counts as a missing key; the exception is swallowed.
    ''' </summary>
    Public Function KeyExist(ByVal Key As String) As Boolean
        Dim objNewMember As md_clsMessaggio

        Try
            objNewMember = mcol(Key)
            Return True
        Catch
            Return False
        End Try

    End Function
    ''' <summary>
    ''' The integer index follows the Collection rule and starts at 1.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Index As Integer) As md_clsMessaggio
        Get
            Return mcol(Index)
        End Get
    End Property
    Default Public ReadOnly Property Item(ByVal Key As String) As md_clsMessaggio
        Get
            Return mcol(Key)
        End Get
    End Property
    Public Function Count()
        Return mcol.Count
    End Function

    ''' <summary>
    ''' Loads the message file, stuff\msgin.lst: the package import writes the head office's
    ''' messages there and saveMsgFile keeps every message of the device there.
    ''' </summary>
    Public Sub CheckMsgFile()
        Clear()
        ' "OUT" is the direction given to messages that carry no DIR value.
        If IO.File.Exists(GenFileManager.PathMsgFile) Then loadMsgFile("OUT")
    End Sub

    ''' <summary>
    ''' Adds the MSG/MSGI items of the message file; sTipo is the direction of those that carry
    ''' none, as the head office's do.
    ''' </summary>
    Sub loadMsgFile(ByVal sTipo As String)
        Try
            Dim xDoc As New Xml.XmlDocument
            ' With no resolver, loading does not fetch external DTDs or entities.
            xDoc.XmlResolver = Nothing
            xDoc.Load(GenFileManager.PathMsgFile)
            For Each xNode As Xml.XmlNode In xDoc.SelectNodes("MSG/MSGI")
                Dim newObj As New md_clsMessaggio
                newObj.IdMessaggio = CLng(XMLGetValueNum(xNode, "ID"))
                newObj.Progressivo = CLng(XMLGetValueNum(xNode, "PROG"))
                newObj.DataOra = XMLGetValue(xNode, "DATA")
                newObj.Mittente = XMLGetValue(xNode, "MITT")
                newObj.Direzione = XMLGetValue(xNode, "DIR")
                If newObj.Direzione = "" Then newObj.Direzione = sTipo
                newObj.Tipo = XMLGetValue(xNode, "TP")
                newObj.Messaggio = XMLGetValue(xNode, "TEXT")
                ' A TOS value above 255 makes CByte overflow. The catch below then ends the load,
                ' and the messages added so far stay in the collection.
                newObj.ToSend = CByte(XMLGetValueNum(xNode, "TOS"))
                Add(newObj)
            Next
        Catch ex As Exception
            ' The failure is reported through md_clsErrore; the method returns normally.
            Dim er As New md_clsErrore("Messaggi", "Errore sul file messaggi", True, Err)
        End Try
    End Sub

    Sub saveMsgFile()
        Dim w_Setting As New Xml.XmlWriterSettings
        w_Setting.Indent = True
        Try
            ' Passes False, so every message, sent or received, is kept in the file, and the
            ' previous file is replaced.
            Using w_XmlWr As Xml.XmlWriter = Xml.XmlWriter.Create(GenFileManager.PathMsgFile, w_Setting)
                SetXMLMsg(w_XmlWr, False)
            End Using
        Catch ex As Exception
            Dim er As New md_clsErrore("Messaggi", "Errore salvataggio messaggi", True, Err)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the MSG section in the package's form: every message, or with SoloDaInviare only
    ''' those still to send.
    ''' </summary>
    Sub SetXMLMsg(ByVal w_XmlWr As Xml.XmlWriter, ByVal SoloDaInviare As Boolean)
        w_XmlWr.WriteStartElement("MSG")
        For Each CurMsg As md_clsMessaggio In mcol
            ' The test is for exactly 1, so other nonzero ToSend values are skipped when only
            ' pending messages are requested.
            If Not SoloDaInviare Or CurMsg.ToSend = 1 Then
                w_XmlWr.WriteStartElement("MSGI")
                w_XmlWr.WriteElementString("ID", CStr(CurMsg.IdMessaggio))
                w_XmlWr.WriteElementString("PROG", CStr(CurMsg.Progressivo))
                w_XmlWr.WriteElementString("DATA", CurMsg.DataOra)
                w_XmlWr.WriteElementString("MITT", CurMsg.Mittente)
                w_XmlWr.WriteElementString("DIR", CurMsg.Direzione)
                w_XmlWr.WriteElementString("TP", CurMsg.Tipo)
                w_XmlWr.WriteElementString("TEXT", CurMsg.Messaggio)
                w_XmlWr.WriteElementString("TOS", CStr(CurMsg.ToSend))
                w_XmlWr.WriteEndElement()
            End If
        Next
        w_XmlWr.WriteEndElement()
    End Sub

    ''' <summary>
    ''' The messages written on the device and not yet sent.
    ''' </summary>
    Public Function DaInviare() As Integer
        For Each CurMsg As md_clsMessaggio In mcol
            ' Adds to the function's implicit return value, which starts at 0, so an empty
            ' collection returns 0.
            If CurMsg.ToSend = 1 Then DaInviare += 1
        Next
    End Function

End Class
