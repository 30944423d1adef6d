Namespace Schedule

    ''' <summary>What becomes of a scheduled task that is still running when it should stop.</summary>
    Public Enum ScheduleTaskStopType
        DoNotStop
    End Enum

    ''' <summary>
    ''' Answers about a task of the Task Scheduler, asked through its wrapper
    ''' VSSSCHEDULEMGR.JobScheduler, where task names are job files ("Nightly.job").
    ''' </summary>
    Public NotInheritable Class ScheduleTaskSettings

        Private Sub New()
        End Sub

        ''' <summary>True when the scheduler holds the task; the name is compared ignoring case unless matchCase.</summary>
        Public Shared Function IsTaskExists(ByVal taskName As String, ByVal matchCase As Boolean) As Boolean
            Dim names As Object = Nothing
            For Each name As String In Scheduler().GetTasks(names)
                If String.Compare(name, JobName(taskName), Not matchCase) = 0 Then Return True
            Next
            Return False
        End Function

        ''' <summary>True while the task's program runs.</summary>
        Public Shared Function IsTaskRunning(ByVal taskName As String) As Boolean
            Return Scheduler().Job(JobName(taskName)).Status = "SCHED_S_TASK_RUNNING"
        End Function

        Private Shared Function Scheduler() As Object
            Dim jobScheduler As Object = CreateObject("VSSSCHEDULEMGR.JobScheduler")
            jobScheduler.ScheduleHandle = "VSSSCHEDULEMGRLIB_1286"
            Return jobScheduler
        End Function

        Private Shared Function JobName(ByVal taskName As String) As String
            If taskName.EndsWith(".job", StringComparison.OrdinalIgnoreCase) Then Return taskName
            Return taskName & ".job"
        End Function

    End Class

End Namespace
