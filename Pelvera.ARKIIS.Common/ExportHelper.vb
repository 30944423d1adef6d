Namespace ExportHelper

    ''' <summary>
    ''' The kinds of schedule of a task of the task scheduler (VSSSCHEDULEMGR), in its numbering.
    ''' </summary>
    Public Enum SCHEDTYPE
        DAILY = 0
        WEEKLY = 1
        MONTHLY_DATE = 2
        MONTHLY_DOW = 3
        ONCE = 4
        ONSTART = 5
        ONLOGON = 6
        ONIDLE = 7
    End Enum

End Namespace
