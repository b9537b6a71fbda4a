' P12 CheckDisk (027): each fixed disk over its threshold (percentage used or free MB) is critical.
Public Class CheckDiskTests
    <Fact>
    Public Sub DiskOverItsPercentageIsCritical()
        Dim Plugin = Load("CheckDisk", "027_HMPlugin")
        Configure(Plugin, "CheckType=Percentage", "CheckThreshold=100")
        Plugin.CheckNow()
        Assert.Equal(2, Plugin.LastStatus)
        Assert.StartsWith("DriveType: " & vbTab & "Local hard disk." & vbCrLf & "Drive /", Plugin.LastStatusDetails)
    End Sub

    <Fact>
    Public Sub FreeMegabytesAboveTheThresholdIsOk()
        Dim Plugin = Load("CheckDisk", "027_HMPlugin")
        Configure(Plugin, "CheckType=MB", "CheckThreshold=0")
        Plugin.CheckNow()
        Assert.Equal(0, Plugin.LastStatus)
        Assert.Equal("OK", Plugin.LastStatusDetails)
    End Sub

    <Fact>
    Public Sub StartedByTheServiceItsResultReachesLoggingAndNotification()
        Dim Plugin = Load("CheckDisk", "027_HMPlugin")
        Configure(Plugin, "CheckSeconds=1", "LoggingEnabled=True", "NotifyEnabled=True", "CheckType=Percentage", "CheckThreshold=100")
        Dim Found = RunOnTimer(Plugin, "Local hard disk.")
        Assert.Contains("Actually logging: ", Found(0))
        Assert.Contains(" - CheckDisk: CRITICAL", Found(1))
    End Sub
End Class
