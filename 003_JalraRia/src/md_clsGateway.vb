''' <summary>
''' Plain data holder: string Key, Etichetta, URL and SiteKey fields, no behaviour.
''' </summary>
Public Class md_clsGateway
    Public Key As String
    Public Etichetta As String
    Public URL As String
    Public SiteKey As String

End Class
