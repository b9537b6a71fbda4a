Namespace CheckSchedTasks

    ''' <summary>
    ''' Lists the machine's scheduled tasks and rates the last run of each one.
    ''' </summary>
    Public Class CScheduledTask
        Private Scheduler As New TaskScheduler.ScheduledTasks

        Public Sub GetSchedTasks(ByRef Tasks() As String)
            Tasks = Scheduler.GetTaskNames()
        End Sub

        ''' <summary>
        ''' 2 when the task's last run, within the last CheckSeconds, ended with a non-zero result
        ''' (which goes to ErrorCode and Details); 1 when the task is gone; otherwise 0 with empty
        ''' Details, so a run where every task is fine reports "OK".
        ''' </summary>
        Public Function CheckSchedTasks(ByVal TaskName As String, ByVal CheckSeconds As Integer, ByRef Details As String) As Integer
            Dim Task As TaskScheduler.Task = Scheduler.OpenTask(TaskName)
            Details = ""
            ErrorCode = 0
            If Task Is Nothing Then
                Details = "Scheduled Task: " & TaskName & " not found"
                Return 1
            End If
            If Task.ExitCode <> 0 And Task.MostRecentRunTime >= Now.AddSeconds(-CheckSeconds) Then
                ErrorCode = Task.ExitCode
                Details = "Scheduled Task: " & TaskName & " failed at " & Task.MostRecentRunTime.ToString(myDTFI) & " with error code " & Task.ExitCode
                Return 2
            End If
            Return 0
        End Function

    End Class

End Namespace
