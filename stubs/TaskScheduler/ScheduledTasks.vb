' Stands in for the Windows Task Scheduler, which this machine lacks. Its tasks are this machine's
' cron jobs: each job line of /etc/crontab, /etc/cron.d/* and /var/spool/cron/crontabs/* (named
' after its file, with " #n" when the file holds several jobs) and each script of
' /etc/cron.{hourly,daily,weekly,monthly} (named "cron.daily/<script>").
' Cron keeps no run history, so the last run of a task is read from StateFile: one line per run,
' "<task name><TAB><ISO time><TAB><exit code>", appended by whatever runs the job, e.g. a cron line
' ending in: ; printf 'name\t%s\t%s\n' "$(date -Is)" $? >> /var/lib/pelvenia/scheduled-tasks.
' The last line of a task wins; a task with no line has never run.

''' <summary>
''' The scheduler: names of the tasks and each task's last run.
''' </summary>
Public Class ScheduledTasks
    Public Shared StateFile As String = "/var/lib/pelvenia/scheduled-tasks"
    Public Shared EtcFolder As String = "/etc"
    Public Shared SpoolFolder As String = "/var/spool/cron/crontabs"

    Public Function GetTaskNames() As String()
        Dim Names As New List(Of String)
        AddCrontab(Names, Path.Combine(EtcFolder, "crontab"))
        For Each Folder As String In New String() {Path.Combine(EtcFolder, "cron.d"), SpoolFolder}
            If Directory.Exists(Folder) Then
                Dim Files() As String = Directory.GetFiles(Folder)
                Array.Sort(Files)
                For Each CronFile As String In Files
                    AddCrontab(Names, CronFile)
                Next
            End If
        Next
        For Each Period As String In New String() {"hourly", "daily", "weekly", "monthly"}
            Dim Folder As String = Path.Combine(EtcFolder, "cron." & Period)
            If Directory.Exists(Folder) Then
                Dim Files() As String = Directory.GetFiles(Folder)
                Array.Sort(Files)
                For Each Script As String In Files
                    If Not Path.GetFileName(Script).StartsWith(".") Then Names.Add("cron." & Period & "/" & Path.GetFileName(Script))
                Next
            End If
        Next
        Return Names.ToArray()
    End Function

    ''' <summary>
    ''' Adds the jobs of one crontab file: a job is any line that is not blank, a comment or a
    ''' VAR=value setting.
    ''' </summary>
    Private Sub AddCrontab(ByVal Names As List(Of String), ByVal CronFile As String)
        If Not File.Exists(CronFile) Then Exit Sub
        Dim Jobs As Integer = 0
        For Each Line As String In File.ReadAllLines(CronFile)
            Dim Text As String = Line.Trim()
            If Text = "" OrElse Text.StartsWith("#") Then Continue For
            Dim FirstWord As String = Text.Split(New Char() {" "c, Chr(9)})(0)
            If FirstWord.Contains("=") Then Continue For
            Jobs += 1
        Next
        Dim Name As String = Path.GetFileName(CronFile)
        If Jobs = 1 Then Names.Add(Name)
        For Job As Integer = 1 To If(Jobs > 1, Jobs, 0)
            Names.Add(Name & " #" & Job)
        Next
    End Sub

    ''' <summary>
    ''' The task with this name, or Nothing when the machine has none.
    ''' </summary>
    Public Function OpenTask(ByVal Name As String) As Task
        If Array.IndexOf(GetTaskNames(), Name) < 0 Then Return Nothing
        Dim Found As New Task(Name)
        If File.Exists(StateFile) Then
            For Each Line As String In File.ReadAllLines(StateFile)
                Dim Fields() As String = Line.Split(Chr(9))
                If Fields.Length = 3 AndAlso Fields(0) = Name Then
                    Found.MostRecentRunTime = DateTime.Parse(Fields(1), Globalization.CultureInfo.InvariantCulture)
                    Found.ExitCode = CInt(Fields(2))
                End If
            Next
        End If
        Return Found
    End Function
End Class

''' <summary>
''' One task and its last run: MostRecentRunTime is Date.MinValue when it never ran.
''' </summary>
Public Class Task
    Public ReadOnly Name As String
    Public MostRecentRunTime As DateTime = DateTime.MinValue
    Public ExitCode As Integer

    Friend Sub New(ByVal Name As String)
        Me.Name = Name
    End Sub
End Class
