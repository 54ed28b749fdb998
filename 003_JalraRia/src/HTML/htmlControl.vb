Imports System.ComponentModel

Namespace HTML
''' <summary>
''' Base of the HTML parts: an element id, and PropertyChanged whenever a property is set.
''' </summary>
Public Class htmlControl
    Implements INotifyPropertyChanged
    ''' <summary>
    ''' Raised by the ID setter on every assignment, even when the new value equals the old one.
    ''' </summary>
    Public Event PropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged
    Private _ID As String = ""

    Public Property ID() As String
        Get
            Return _ID
        End Get
        Set(ByVal value As String)
            _ID = value
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("ID"))
        End Set
    End Property
End Class

Public Class htmlCell
    Public Text As String = ""

    Public Function HTML() As String
        Return "<td>" & Text & "</td>"
    End Function

    ''' <summary>
    ''' Puts the separator before the text, so ";" and "A" give ";A", and joining several cells this
    ''' way starts with the separator.
    ''' </summary>
    Public Overloads Function ToString(ByVal Separatore As String) As String
        Return Separatore & Text
    End Function
End Class

Public Class htmlColumn
    Public Text As String = ""
    Public Visible As Boolean = True

    Public Function HTML(ByVal NumeroColonne As Integer) As String
        If Not Visible Then Return ""
        ' The width uses integer division, so 3 columns give 33% each; NumeroColonne must be above
        ' 0, or \ throws.
        Return "<th style='width:" & (100 \ NumeroColonne) & "%'>" & Text & "</th>"
    End Function

    Public Overloads Function ToString(ByVal Separatore As String) As String
        Return Separatore & Text
    End Function
End Class

''' <summary>
''' A row's cells; missing cells up to the column count are written empty.
''' </summary>
Public Class htmlRow : Inherits List(Of htmlCell)
    Public Visible As Boolean = True

    Public Function HTML(ByVal NumeroColonne As Integer) As String
        If Not Visible Then Return ""
        Dim sOut As String = "<tr>"
        For Each _cella As htmlCell In Me
            sOut = sOut & _cella.HTML()
        Next
        ' Pads to the column count: 2 cells with 5 columns add 3 empty cells. With as many cells
        ' as columns or more, this loop does nothing and no cell is dropped.
        For i As Integer = Count To NumeroColonne - 1
            sOut = sOut & "<td></td>"
        Next
        Return sOut & "</tr>"
    End Function
End Class

Public Class md_colHTMLColumns : Inherits List(Of htmlColumn)
    Public Function NumberOfVisible() As Integer
        ' Only columns with Visible True are counted, matching the columns whose HTML is not "".
        Return FindAll(Function(c) c.Visible).Count
    End Function
End Class

Public Class md_colHTMLRows : Inherits List(Of htmlRow)
End Class
End Namespace
