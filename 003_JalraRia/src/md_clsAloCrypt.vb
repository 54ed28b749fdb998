Imports System.IO
Imports System.Security.Cryptography

''' <summary>
''' Triple DES for the program's .lstc data files. An encrypted file is the 8-byte IV followed by
''' the encrypted bytes of the clear file, under the program's own key, so only this program reads
''' them back.
''' </summary>
Public Class md_clsAloCrypt

    Private Const FraseChiave As String = "JalraRia\stuff\data"

    Private Function CreaTripleDES() As TripleDESCryptoServiceProvider
        Dim tdes As New TripleDESCryptoServiceProvider
        Using md5Hasher As MD5 = MD5.Create()
            tdes.Key = md5Hasher.ComputeHash(System.Text.Encoding.UTF8.GetBytes(FraseChiave))
        End Using
        Return tdes
    End Function

    ''' <summary>
    ''' ChiaveProgramma is True at every caller: the program's own key is the only one.
    ''' </summary>
    Public Function encrypt3DES(ByVal ChiaveProgramma As Boolean, ByVal FileChiaro As String, ByVal FileCriptato As String) As Boolean
        Try
            Dim Dati As Byte() = File.ReadAllBytes(FileChiaro)
            Using tdes As TripleDESCryptoServiceProvider = CreaTripleDES(), fOut As New FileStream(FileCriptato, FileMode.Create)
                fOut.Write(tdes.IV, 0, tdes.IV.Length)
                Using cs As New CryptoStream(fOut, tdes.CreateEncryptor(), CryptoStreamMode.Write)
                    cs.Write(Dati, 0, Dati.Length)
                End Using
            End Using
            Return True
        Catch ex As Exception
            MyLocalSettings.Logger.WriteLog("encrypt3DES " & FileChiaro & ": " & ex.Message)
            Return False
        End Try
    End Function

    Public Function decrypt3DESToXmlDoc(ByVal ChiaveProgramma As Boolean, ByVal FileCriptato As String, ByRef xmlDoc As XmlDocument) As Boolean
        Try
            Using tdes As TripleDESCryptoServiceProvider = CreaTripleDES(), fIn As New FileStream(FileCriptato, FileMode.Open, FileAccess.Read)
                Dim IV(7) As Byte
                If fIn.Read(IV, 0, 8) <> 8 Then Return False
                tdes.IV = IV
                Using cs As New CryptoStream(fIn, tdes.CreateDecryptor(), CryptoStreamMode.Read)
                    xmlDoc.Load(cs)
                End Using
            End Using
            Return True
        Catch ex As Exception
            MyLocalSettings.Logger.WriteLog("decrypt3DESToXmlDoc " & FileCriptato & ": " & ex.Message)
            Return False
        End Try
    End Function

End Class
