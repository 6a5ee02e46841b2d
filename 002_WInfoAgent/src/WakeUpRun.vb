''' <summary>
''' Books a program to be started by the phone at a local time, and cancels the booking, through
''' coredll's CeRunAppAtTime.
''' </summary>
Public Class WakeUpRun

    <StructLayout(LayoutKind.Sequential)> _
    Private Structure SYSTEMTIME
        Public wYear As Short
        Public wMonth As Short
        Public wDayOfWeek As Short
        Public wDay As Short
        Public wHour As Short
        Public wMinute As Short
        Public wSecond As Short
        Public wMilliseconds As Short
    End Structure

    <DllImport("coredll.dll", EntryPoint:="CeRunAppAtTime", CharSet:=CharSet.Unicode)> _
    Private Shared Function CeRunAppAtTime(ByVal pwszAppName As String, ByRef lpTime As SYSTEMTIME) As Boolean
    End Function

    ' No time removes the program's booking.
    <DllImport("coredll.dll", EntryPoint:="CeRunAppAtTime", CharSet:=CharSet.Unicode)> _
    Private Shared Function CeRunAppAtTime(ByVal pwszAppName As String, ByVal lpTime As IntPtr) As Boolean
    End Function

    ''' <summary>
    ''' Books AppPath for the next time Hour:Minute comes: today while it is still ahead, else Days
    ''' days later. Each call counts from now, so slots of the same day do not push each other.
    ''' </summary>
    Public Sub ScheduleApp(ByVal AppPath As String, ByVal Days As Integer, ByVal Hour As Integer, ByVal Minute As Integer)
        Dim RunAt As Date = Date.Today.AddHours(Hour).AddMinutes(Minute)
        If RunAt <= Date.Now Then
            RunAt = RunAt.AddDays(Days)
        End If

        Dim st As New SYSTEMTIME
        st.wYear = RunAt.Year
        st.wMonth = RunAt.Month
        st.wDayOfWeek = RunAt.DayOfWeek
        st.wDay = RunAt.Day
        st.wHour = RunAt.Hour
        st.wMinute = RunAt.Minute
        CeRunAppAtTime(AppPath, st)
    End Sub

    Public Sub CancelSchedule(ByVal AppPath As String)
        CeRunAppAtTime(AppPath, IntPtr.Zero)
    End Sub

End Class
