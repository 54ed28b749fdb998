''' <summary>
''' Form with a WebBrowser that fills the whole client area.
''' </summary>
Public Class fWeb

    Public Sub New()
        MyBase.New()

        'Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        'Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent()

    End Sub

    Public Sub void()
        Dim s As String
        s = Me.WebBrowser1.Text


    End Sub

End Class
