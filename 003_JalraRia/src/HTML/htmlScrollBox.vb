' Builds only the opening tag of a full-width scrolling div carrying the control's ID. The height
' rule is added only when ClientHeight is set, and the div is left open.
Namespace HTML
Public Class htmlScrollBox : Inherits htmlControl
    Public ClientHeight As String
    Public Function HTML() As String

        'Preparo la tabella
        Dim CLHEI As String = ""
        If ClientHeight <> "" Then CLHEI = "height:" & ClientHeight & ";"

        'Scrive l'html
        Return "<div style='width:100%; overflow:auto; vertical-align:top; " & CLHEI & "' id='" & ID & "'>"

    End Function

End Class
End Namespace
