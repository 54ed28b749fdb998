''' <summary>
''' Holds one meter reading as a '~'-separated record in StringaLetta, together with its source in
''' Tipo and a yyyyMMddHHmm timestamp. Each read-only property returns one field of the record, by
''' zero-based position, through DecodificaStringa. CreateString builds a manual record in the same
''' layout, so the same properties work on it.
''' </summary>
Public Class md_clsLettura
    Public Key As String
    Public DataLettura As String
    Public StringaLetta As String
    Public Tipo As String = "Seriale"

    'Condivisione
    Public ToSend As Byte
    Public Const ASK_All As String = "113~0008"

    Public ReadOnly Property GetIcona() As String
        Get
            Dim tmp As String = ""
            ' Maps the source to icon number text: Seriale gives 1, Rete 2, Manuale 3, and
            ' anything else an empty string.
            Select Case Tipo
                Case "Seriale"
                    tmp = 1
                Case "Rete"
                    tmp = 2
                Case "Manuale"
                    tmp = 3
            End Select
            Return tmp
        End Get
    End Property

    Public ReadOnly Property Data() As String
        Get
            Return DecodificaStringa(2)
        End Get
    End Property

    Public ReadOnly Property Identificativo() As String
        Get
            Return DecodificaStringa(3)
        End Get
    End Property

    Public ReadOnly Property CNTOTIN() As String
        Get
            Return DecodificaStringa(5)
        End Get
    End Property

    Public ReadOnly Property CNTOTOUT() As String
        Get
            Return DecodificaStringa(6)
        End Get
    End Property

    Public ReadOnly Property Messaggio() As String
        Get
            Return DecodificaStringa(12)
        End Get

    End Property

    Public Sub CreateString(ByVal Code As String, ByVal ContatoreIN As md_clsContatore, ByVal ContatoreOUT As md_clsContatore, ByVal Msg As String)
        ' Field layout by position: 2 is the date as dd.MM.yy with zero padding, 3 is Code, 5 and
        ' 6 are the IN and OUT counts (here cnNew divided by Prezzo), and 13 is Msg. The other
        ' fields are fixed filler. Day 5 of month 3 is written 05.03.
        StringaLetta = "000~0000~" & Right("0" & Date.Today.Day, 2) & "." & Right("0" & Month(Date.Today), 2) & "." & Right(Year(Date.Today), 2) & "~" & Code & "~00~" & ContatoreIN.cnNew / ContatoreIN.Prezzo & "~" & ContatoreOUT.cnNew / ContatoreOUT.Prezzo & "~~0000~0~0~0~NULL~" & Msg
        Tipo = "Manuale"
        DataLettura = Format(Date.Now, "yyyyMMddHHmm")
    End Sub
    ''' <summary>
    ''' Same layout, with the counts taken as the given text.
    ''' </summary>
    Public Sub CreateString(ByVal Code As String, ByVal ContatoreIN As String, ByVal ContatoreOUT As String, ByVal Msg As String)
        StringaLetta = "000~0000~" & Right("0" & Date.Today.Day, 2) & "." & Right("0" & Month(Date.Today), 2) & "." & Right(Year(Date.Today), 2) & "~" & Code & "~00~" & ContatoreIN & "~" & ContatoreOUT & "~~0000~0~0~0~NULL~" & Msg
        Tipo = "Manuale"
        DataLettura = Format(Date.Now, "yyyyMMddHHmm")
    End Sub

    ''' <summary>
    ''' Returns the field at the zero-based Indice. It gives an empty string when the record is
    ''' empty or has too few fields, since the out-of-range exception is swallowed.
    ''' </summary>
    Private Function DecodificaStringa(ByVal Indice As Integer) As String
        Dim tmp As String = ""
        If StringaLetta <> "" Then
            Try
                tmp = Split(StringaLetta, "~")(Indice)
            Catch ex As Exception

            End Try
        End If
        Return tmp
    End Function

    Public Sub New()
        StringaLetta = ""
        DataLettura = Format(Date.Now, "yyyyMMddHHmm")
    End Sub
End Class
