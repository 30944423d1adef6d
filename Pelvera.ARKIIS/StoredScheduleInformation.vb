''' <summary>
''' Holds only public mutable fields (three integers, one string, two Booleans starting False),
''' which callers set and read directly.
''' </summary>
Public Class StoredScheduleInformation


    Public NoofMinorHour As Integer

    Public HourorMin As String

    Public NumofHours As Integer

    Public NumofMinutes As Integer

    Public chkStartorStop As Boolean = False

    Public isGetAdvancedSchedule As Boolean = False

End Class
