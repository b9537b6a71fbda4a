Imports System.IO

' P5 CheckSchedTasks (010): this machine's cron jobs as scheduled tasks; a task whose last run
' failed within the check period is an error, excluded tasks are skipped.
Public Class CheckSchedTasksTests
    Implements IDisposable

    Private Const CronFile As String = "/etc/cron.d/pluginsii-test"
    Private Const StateFile As String = "/var/lib/pelvenia/scheduled-tasks"
    Private ReadOnly SavedState As String = If(File.Exists(StateFile), File.ReadAllText(StateFile), Nothing)

    ''' <summary>
    ''' Two cron jobs ("pluginsii-test #1" and "#2") that last ran Ago1 and Ago2 seconds ago with
    ''' the given exit codes.
    ''' </summary>
    Private Sub Tasks(ByVal Ago1 As Integer, ByVal Exit1 As Integer, ByVal Ago2 As Integer, ByVal Exit2 As Integer)
        File.WriteAllText(CronFile, "# test jobs" & vbLf & "SHELL=/bin/sh" & vbLf & "0 3 * * * root /bin/false" & vbLf & "0 4 * * * root /bin/true" & vbLf)
        Directory.CreateDirectory(Path.GetDirectoryName(StateFile))
        File.AppendAllText(StateFile, "pluginsii-test #1" & vbTab & Now.AddSeconds(-Ago1).ToString("o") & vbTab & Exit1 & vbLf &
                                      "pluginsii-test #2" & vbTab & Now.AddSeconds(-Ago2).ToString("o") & vbTab & Exit2 & vbLf)
    End Sub

    Private Shared Function Check(ByVal Excluded As String, ParamArray Settings() As String) As PluginMGMT.Check_Plugin
        Check = Load("CheckSchedTasks", "010_HMPlugin")
        Configure(Check, {"CheckSeconds=600", "NumOfExcludedTask=1", "Task_0=" & Excluded}.Concat(Settings).ToArray())
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        File.Delete(CronFile)
        If SavedState Is Nothing Then File.Delete(StateFile) Else File.WriteAllText(StateFile, SavedState)
    End Sub

    <Fact>
    Public Sub TaskThatFailedWithinThePeriodIsAnError()
        Tasks(60, 3, 60, 0)
        Dim Plugin = Check("none")
        Plugin.CheckNow()
        Assert.Equal(2, Plugin.LastStatus)
        Assert.StartsWith("Scheduled Task: pluginsii-test #1 failed at ", Plugin.LastStatusDetails)
        Assert.EndsWith(" with error code 3", Plugin.LastStatusDetails.TrimEnd())
    End Sub

    <Fact>
    Public Sub FailureBeforeThePeriodOrOfAnExcludedTaskIsOk()
        Tasks(3600, 1, 60, 4)
        Dim Plugin = Check("pluginsii-test #2")
        Plugin.CheckNow()
        Assert.Equal(0, Plugin.LastStatus)
        Assert.Equal("OK", Plugin.LastStatusDetails)
    End Sub

    <Fact>
    Public Sub StartedByTheServiceAFailedTaskReachesLoggingAndNotification()
        Tasks(-1, 5, 60, 0) ' the run lands a second after the service starts the check
        Dim Found = RunOnTimer(Check("none", "CheckSeconds=3", "LoggingEnabled=True", "NotifyEnabled=True"), "Scheduled Task: pluginsii-test #1 failed")
        Assert.Contains("Actually logging: ", Found(0))
        Assert.Contains(" - CheckSchedTasks: CRITICAL", Found(1))
    End Sub
End Class
