Imports PelveNia.Common

' P2 CheckMSSQL (004): a SqlClient login to the SQL Server stand-in on 127.0.0.1 (tools/peers.sh);
' 0 when it succeeds, 2 when it fails. The Free edition refuses the check, so each test sets the
' edition itself, as the licence would.
Public Class CheckMSSQLTests
    Inherits LiteEdition

    Public Sub New()
        MyBase.New("CheckMSSQL")
    End Sub

    Private Shared Function Check(ByVal Password As String, ParamArray Settings() As String) As PluginMGMT.Check_Plugin
        Check = Load("CheckMSSQL", "004_HMPlugin")
        Assert.True(clsFeatureLockUnlock.CheckFeature(Check.Name))
        Configure(Check, {"DatabaseServer=127.0.0.1", "UseWindowsAuthentication=False", "ConnectionTimeout=15", "UserName=sa", "Password=" & Password}.Concat(Settings).ToArray())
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
    Public Sub StartedByTheServiceItsResultReachesLoggingAndNotification()
        Dim Found = RunOnTimer(Check("wrong", "CheckSeconds=1", "LoggingEnabled=True", "NotifyEnabled=True"), "Failed to Connect SQL Server: 127.0.0.1")
        Assert.Contains("Actually logging: ", Found(0))
        Assert.Contains(" - CheckMSSQL: CRITICAL", Found(1))
    End Sub
End Class
