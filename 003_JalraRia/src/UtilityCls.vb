Imports System.Text
Imports Renvaren.IO.Zip

Public Class UtilityCls
    ''' <summary>
    ''' Windows CE P/Invoke declaration; GetSimulator passes a StringBuilder as pvParam so the
    ''' native call can write a text result into it.
    ''' </summary>
    Public Declare Function SystemParametersInfo Lib "Coredll.dll" (ByVal uiAction As UInt32, _
                          ByVal uiParam As UInt32, ByVal pvParam As System.Text.StringBuilder, _
                          ByVal fWinIni As UInt32) As Boolean
    ''' <summary>
    ''' Action codes passed as uiAction; GetSimulator passes only the OEM-info code.
    ''' </summary>
    Private Shared SPI_GETPLATFORMTYPE As UInt32 = 257
    Private Shared SPI_GETOEMINFO As UInt32 = 258

    ''' <summary>
    ''' Returns True only when the OEM text written into the builder equals the fixed emulator
    ''' identifier exactly; the Boolean result of the native call is ignored, so a failed call
    ''' leaves the builder empty and the method returns False.
    ''' </summary>
    Public Function GetSimulator() As Boolean
        ' The capacity of 200 matches the uiParam value passed below.
        Dim oemInfo As New System.Text.StringBuilder(200)
        SystemParametersInfo(SPI_GETOEMINFO, 200, oemInfo, 0)
        Dim text As String

        text = oemInfo.ToString
        If text = "Microsoft DeviceEmulator" Then
            Return True
        Else
            Return False
        End If
    End Function


End Class

Public Class DiskSpace
    ''' <summary>
    ''' Field order matches the three ByRef out parameters of GetDiskFreeSpaceEx, each an Int64 (3 ×
    ''' 8 = 24 bytes).
    ''' </summary>
    Public Structure DiskFreeSpace
        Public FreeBytesAvailable As Int64
        Public TotalBytes As Int64
        Public TotalFreeBytes As Int64 '- 24 bytes
    End Structure

    Public Declare Function GetDiskFreeSpaceEx Lib "coredll.dll" ( _
                ByVal directoryName As String, ByRef freeBytesAvailable As Int64, _
                ByRef totalBytes As Int64, ByRef totalFreeBytes As Int64) As Integer

    ''' <summary>
    ''' Passes the three fields of a new DiskFreeSpace ByRef so the native call fills them in place;
    ''' a zero return raises Win32Exception with the last error code, so the caller gets either a
    ''' filled result or an exception.
    ''' </summary>
    Public Shared Function GetDiskFreeSpace(ByRef directoryName As String) As DiskFreeSpace
        Dim result As New DiskFreeSpace

        If GetDiskFreeSpaceEx(directoryName, result.FreeBytesAvailable, _
                    result.TotalBytes, result.TotalFreeBytes) = 0 Then
            Throw New ComponentModel.Win32Exception(Runtime.InteropServices.Marshal.GetLastWin32Error, _
                                     "Error retrieving free disk space")
        End If

        Return result
    End Function
End Class
