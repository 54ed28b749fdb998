''' <summary>
''' Sets the device clock through the SetLocalTime function of coredll.dll, which receives a
''' SYSTEMTIME structure whose eight Short fields follow the Win32 order. The DateTime overload
''' copies each component, milliseconds included, into that structure. The String overload reads
''' fixed positions, yyyy-MM-dd HH:mm:ss style, so any single separator character works, and its
''' milliseconds are always zero.
''' </summary>
Public Class md_DeviceDateTime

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

    Private Declare Function SetLocalTime Lib "coredll.dll" (ByRef time As SYSTEMTIME) As Boolean

    Public Sub SetDeviceTime(ByVal p_NewDate As DateTime)
        Dim st As SYSTEMTIME

        st.year = p_NewDate.Year
        st.month = p_NewDate.Month
        st.dayOfWeek = p_NewDate.DayOfWeek
        st.day = p_NewDate.Day
        st.hour = p_NewDate.Hour
        st.minute = p_NewDate.Minute
        st.second = p_NewDate.Second
        st.milliseconds = p_NewDate.Millisecond

        SetLocalTime(st)
    End Sub
    Public Sub SetDeviceTime(ByVal newDate As String)

        Dim st As DateTime = New DateTime(Val(Mid(newDate, 1, 4)), Val(Mid(newDate, 6, 2)), Val(Mid(newDate, 9, 2)), Val(Mid(newDate, 12, 2)), Val(Mid(newDate, 15, 2)), Val(Mid(newDate, 18, 2)))

        SetDeviceTime(st)
    End Sub
End Class
