' P10 CheckPing (024): each listed host is pinged; one that does not answer or resolve is critical.
Public Class CheckPingTests
    <Fact>
    Public Sub LocalhostAnswers()
        Dim Plugin = Load("CheckPing", "024_HMPlugin")
        Configure(Plugin, "NumOfHosts=1", "Host_0=localhost")
        Plugin.CheckNow()
        Assert.Equal(0, Plugin.LastStatus)
        Assert.Matches("^localhost: Approximate response time : \d+ msec$", Plugin.LastStatusDetails)
    End Sub

    <Fact>
    Public Sub NameThatDoesNotResolveIsCriticalAndALaterAnswerDoesNotClearIt()
        Dim Plugin = Load("CheckPing", "024_HMPlugin")
        Configure(Plugin, "NumOfHosts=2", "Host_0=no-such-host.invalid", "Host_1=localhost")
        Plugin.CheckNow()
        Assert.Equal(2, Plugin.LastStatus)
        Assert.StartsWith("no-such-host.invalid: No host found" & vbCrLf & "localhost: Approximate", Plugin.LastStatusDetails)
    End Sub
End Class
