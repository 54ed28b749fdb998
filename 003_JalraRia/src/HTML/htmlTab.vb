' Renders a table control two ways: as HTML and as semicolon-separated text. Columns and rows are
' kept in their own collections. HTML asks each column and each row for its markup, passing the
' column count, and wraps the pieces in a table whose width is a percentage. ToString walks the
' same collections to build a header line and one line per visible row. Property changes raised by
' the base control are forwarded as ValueChanged.
Namespace HTML
Public Class htmlTab : Inherits htmlControl
    ''' <summary>
    ''' Percentage of the container's width, written into the table's style. It is 100 when the
    ''' parameterless constructor is used.
    ''' </summary>
    Public Width As Integer = 100
    Public Columns As New md_colHTMLColumns
    Public Rows As New md_colHTMLRows
    Public Visible As Boolean = True
    Public Event ValueChanged(ByVal sender As Object, ByVal e As EventArgs)

    Public Sub New(ByVal Width As Integer)
        Me.Width = Width
    End Sub

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Re-raises every property change as ValueChanged.
    ''' </summary>
    Private Sub htmlTab_PropertyChanged(ByVal sender As System.Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Handles Me.PropertyChanged
        RaiseEvent ValueChanged(Me, e)
    End Sub


    Public Function HTML() As String
        'Sale se non è visibile
        If Not Visible Then Return ""

        'Preparo la tabella
        Dim ColonneHtml As String = ""
        Dim RigheHtml As String = ""

        'Scrive le colonne
        For Each _col As htmlColumn In Columns
            ColonneHtml = ColonneHtml & _col.HTML(Columns.Count)
        Next

        'Scrive le righe
        Dim _row As htmlRow
        For Each _row In Rows
            RigheHtml = RigheHtml & _row.HTML(Columns.Count)
        Next
        Return "<table border='0' cellspacing='0' cellpadding='1' style='width:" & Width & "%; vertical-align:top' id='" & ID & "'>" & ColonneHtml & RigheHtml & "</table>"

    End Function

    Public ReadOnly Property ToString() As String
        Get
            Dim ColonneHtml As String = ""
            Dim RigheHtml As String = ""

            'Scrive la testata
            If Columns.NumberOfVisible > 0 Then
                Dim _col As htmlColumn
                For Each _col In Columns
                    ColonneHtml = ColonneHtml & _col.ToString(";")
                Next
                ' Right with Len - 1 drops the first character of the joined header text, and the
                ' line ends with CRLF.
                ColonneHtml = Right(ColonneHtml, Len(ColonneHtml) - 1) & vbCrLf
            End If

            'Scrive le righe
            Dim _row As htmlRow
            Dim _cella As htmlCell
            For Each _row In Rows
                If _row.Visible Then
                    Dim RigaHtml As String = ""
                    For Each _cella In _row
                        RigaHtml = RigaHtml & _cella.ToString(";")
                    Next
                    ' A visible row must yield at least one character of cell text here, since
                    ' Right is given Len - 1.
                    RigheHtml = RigheHtml & Right(RigaHtml, Len(RigaHtml) - 1) & vbCrLf
                End If
            Next
            Return ColonneHtml & RigheHtml
        End Get
    End Property

End Class
End Namespace
