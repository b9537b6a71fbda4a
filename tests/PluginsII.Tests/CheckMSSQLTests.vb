Imports PelveNia.Common

' P2 CheckMSSQL (004): a SqlClient login to the SQL Server stand-in on 127.0.0.1 (tools/peers.sh);
' 0 when it succeeds, 2 when it fails. The Free edition refuses the check, so each test sets the
' edition itself, as the licence would.
Public Class CheckMSSQLTests
    Implements IDisposable

    Public Sub New()
        Assert.False(clsFeatureLockUnlock.CheckFeature("CheckMSSQL"))
        clsFeatureLockUnlock.HMVersion = clsLiceance.Version.Lite
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        clsFeatureLockUnlock.HMVersion = clsLiceance.Version.Free
    End Sub

    Private Shared Function Check(ByVal Password As String, Optional ByVal CheckSeconds As Integer = 60, Optional ByVal Report As Boolean = False) As PluginMGMT.Check_Plugin
        Check = Load("CheckMSSQL", "004_HMPlugin")
        Assert.True(clsFeatureLockUnlock.CheckFeature(Check.Name))
        Configure(Check, "<DatabaseServer>127.0.0.1</DatabaseServer><UseWindowsAuthentication>False</UseWindowsAuthentication>" &
                  "<ConnectionTimeout>5</ConnectionTimeout><UserName>sa</UserName><Password>" & Password & "</Password>", CheckSeconds, Report)
    End Function

    <Fact>
    Public Sub LoginToTheServerSucceeds()
        Dim Plugin = Check("PelveNia-sa1")
        Plugin.CheckNow()
        Assert.Equal(0, Plugin.LastStatus)
        Assert.Equal("Connection Sucessful To SQLServer: 127.0.0.1", Plugin.LastStatusDetails)
    End Sub

    <Fact>
    Public Sub RefusedLoginIsCritical()
        Dim Plugin = Check("wrong")
        Plugin.CheckNow()
        Assert.Equal(2, Plugin.LastStatus)
        Assert.Equal("Failed to Connect SQL Server: 127.0.0.1", Plugin.LastStatusDetails)
    End Sub

    <Fact>
    Public Sub TimerRunReachesTheHostsNotificationAndLogging()
        Dim Received = RunOnTimer(Check("wrong", 1, True), "LogRunCheckDateTime CheckMSSQL 2")
        Assert.Contains("ProcessNotificationEngine CheckMSSQL 2 Failed to Connect SQL Server: 127.0.0.1", Received)
        Assert.Contains("Log2DB CheckMSSQL 2 Failed to Connect SQL Server: 127.0.0.1 | DBServerName=127.0.0.1 ConnectionTime=5", Received)
    End Sub
End Class
