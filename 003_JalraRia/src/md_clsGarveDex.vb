Imports System.IO
Imports System.Reflection
Imports System.Security.Cryptography
Imports System.Text

' key.dat: the device's own copy of the licence code, kept by md_clsLicenza in JalraRia and in PalmLiveUpdate
' (002 compiles this same file). The text is sealed with the user account's data-protection key (ProtectedData,
' CurrentUser scope; no key in the code), so only that account reads it back; "" when missing or unreadable.
Public Class md_clsGarveDex

    Private Function getCryptedPathFileName(ByVal fileName As String) As String
        Return Path.Combine(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location), fileName)
    End Function

    Public Sub cryptStringToFile(ByVal text As String, ByVal fileName As String)
        File.WriteAllBytes(getCryptedPathFileName(fileName), ProtectedData.Protect(Encoding.UTF8.GetBytes(text), Nothing, DataProtectionScope.CurrentUser))
    End Sub

    Public Function decryptFileToString(ByVal fileName As String) As String
        Try
            Return Encoding.UTF8.GetString(ProtectedData.Unprotect(File.ReadAllBytes(getCryptedPathFileName(fileName)), Nothing, DataProtectionScope.CurrentUser))
        Catch
            Return ""
        End Try
    End Function

    Public Sub removeCryptedFile(ByVal fileName As String)
        File.Delete(getCryptedPathFileName(fileName))
    End Sub

End Class
