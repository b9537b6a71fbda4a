' Stand-in for System.ServiceProcess.ServiceController, which throws under Mono. It drives the real
' service under mono-service: Start runs `mono-service -l:<lock> <ServiceName>.exe` (the exe beside this
' program, or the path in the environment variable <SERVICENAME>_EXE), Status comes from the pid in the
' lock file (<SERVICENAME>_LOCK, else mono-service's default /tmp/<exe file name>.lock), Stop sends SIGTERM to it.
Imports System.IO

Public Enum ServiceControllerStatus
    Stopped = 1
    StartPending = 2
    StopPending = 3
    Running = 4
    ContinuePending = 5
    PausePending = 6
    Paused = 7
End Enum

Public Class ServiceController
    Implements IDisposable

    Private Const PendingSeconds As Integer = 30
    Private mStatus As ServiceControllerStatus?
    Private mStartedAt, mStoppedAt As Date

    Public ReadOnly Property ServiceName As String

    Public Sub New(ByVal name As String)
        ServiceName = name
    End Sub

    Private ReadOnly Property ExePath As String
        Get
            Dim setting As String = Environment.GetEnvironmentVariable(ServiceName.ToUpperInvariant() & "_EXE")
            Return If(String.IsNullOrEmpty(setting), Path.Combine(AppDomain.CurrentDomain.BaseDirectory, ServiceName & ".exe"), setting)
        End Get
    End Property

    Private ReadOnly Property LockFile As String
        Get
            Dim setting As String = Environment.GetEnvironmentVariable(ServiceName.ToUpperInvariant() & "_LOCK")
            Return If(String.IsNullOrEmpty(setting), Path.Combine(Path.GetTempPath(), Path.GetFileName(ExePath) & ".lock"), setting)
        End Get
    End Property

    ''' <summary>The pid of the running mono-service process, or 0.</summary>
    Private Function RunningPid() As Integer
        Dim pid As Integer
        Try
            If Not Integer.TryParse(File.ReadAllText(LockFile).Trim(), pid) Then Return 0
            If File.ReadAllText("/proc/" & pid & "/cmdline").Contains("mono-service") Then Return pid
        Catch ex As IOException
        Catch ex As UnauthorizedAccessException
        End Try
        Return 0
    End Function

    Public ReadOnly Property Status As ServiceControllerStatus
        Get
            If mStatus Is Nothing Then
                Dim pending As Func(Of Date, Boolean) = Function(t) (Now - t).TotalSeconds < PendingSeconds
                If RunningPid() <> 0 Then
                    mStatus = If(mStoppedAt > mStartedAt AndAlso pending(mStoppedAt), ServiceControllerStatus.StopPending, ServiceControllerStatus.Running)
                Else
                    mStatus = If(mStartedAt > mStoppedAt AndAlso pending(mStartedAt), ServiceControllerStatus.StartPending, ServiceControllerStatus.Stopped)
                End If
            End If
            Return mStatus.Value
        End Get
    End Property

    Public Sub Refresh()
        mStatus = Nothing
    End Sub

    Public Sub Start()
        If Not File.Exists(ExePath) Then Throw New InvalidOperationException("Service " & ServiceName & " was not found on computer '.'.")
        If RunningPid() <> 0 Then Throw New InvalidOperationException("An instance of the service is already running.")
        Dim psi As New Diagnostics.ProcessStartInfo("mono-service", "-l:""" & LockFile & """ -d:""" & Path.GetDirectoryName(ExePath) & """ """ & ExePath & """") With {.UseShellExecute = False}
        Diagnostics.Process.Start(psi).WaitForExit()
        mStartedAt = Now
        Refresh()
    End Sub

    <Runtime.InteropServices.DllImport("libc", EntryPoint:="kill")>
    Private Shared Function Kill(ByVal pid As Integer, ByVal signal As Integer) As Integer
    End Function

    Public Sub [Stop]()
        Dim pid As Integer = RunningPid()
        If pid = 0 Then Throw New InvalidOperationException("Cannot stop " & ServiceName & " service on computer '.'.")
        Kill(pid, 15)
        mStoppedAt = Now
        Refresh()
    End Sub

    Public Sub WaitForStatus(ByVal desiredStatus As ServiceControllerStatus, ByVal timeout As TimeSpan)
        Dim deadline As Date = Now + timeout
        Refresh()
        Do Until Status = desiredStatus
            If Now > deadline Then Throw New TimeoutException("Time out has expired and the operation has not been completed.")
            Threading.Thread.Sleep(250)
            Refresh()
        Loop
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub
End Class
