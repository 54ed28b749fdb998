Imports System.Runtime.InteropServices
Imports System

Public Class md_DeviceDateTime

    ''' <summary>
    ''' Field order and Short width follow the native SYSTEMTIME layout that SetLocalTime receives
    ''' by reference, so reordering or retyping a field would give the system a garbled time.
    ''' </summary>
    Private Structure SYSTEMTIME
        Public year As Short
        Public month As Short
        Public dayOfWeek As Short
        Public day As Short
        Public hour As Short
        Public minute As Short
        Public second As Short
        Public milliseconds As Short
    End Structure
    ''' <summary>
    ''' Resolved from coredll.dll at call time; the Boolean it returns is ignored by SetDeviceTime,
    ''' so a rejected time passes silently.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="SetLocalTime")> _
    Private Shared Function SetLocalTime(ByRef time As SYSTEMTIME) As Boolean
    End Function

    Public Sub SetDeviceTime(ByVal p_NewDate As Date)
        Dim oST As New SYSTEMTIME

        With oST
            .year = CShort(p_NewDate.Year)
            .month = CShort(p_NewDate.Month)
            ' DayOfWeek counts Sunday as 0, the same numbering the native structure uses.
            .dayOfWeek = CShort(p_NewDate.DayOfWeek)
            .day = CShort(p_NewDate.Day)
            .hour = CShort(p_NewDate.Hour)
            .minute = CShort(p_NewDate.Minute)
            .second = CShort(p_NewDate.Second)
            .milliseconds = CShort(p_NewDate.Millisecond)
        End With

        SetLocalTime(oST)
    End Sub

    Public Sub SetDeviceTime(ByVal newDate As String)
        ' Reads fixed character positions: year 1–4, month 6–7, day 9–10, hour 12–13, minute
        ' 15–16, second 18–19, so a "yyyy-MM-dd HH:mm:ss" string ending in 14:07:09 gives hour 14,
        ' minute 7, second 9. Val yields 0 for missing or non-numeric text, which gives month or
        ' day 0 and makes the Date constructor throw. Milliseconds are always 0.
        Dim dt As New Date(CInt(Val(Mid(newDate, 1, 4))), CInt(Val(Mid(newDate, 6, 2))), CInt(Val(Mid(newDate, 9, 2))), CInt(Val(Mid(newDate, 12, 2))), CInt(Val(Mid(newDate, 15, 2))), CInt(Val(Mid(newDate, 18, 2))))
        SetDeviceTime(dt)

    End Sub
End Class
