' P10 CheckPing (024): each listed host is pinged; one that does not answer or resolve is critical.
Public Class CheckPingTests
    Private Shared Function Hosts(ParamArray Names() As String) As String
        Hosts = "<NumOfHosts>" & Names.Length & "</NumOfHosts>"
        For i As Integer = 0 To Names.Length - 1
            Hosts &= "<Host_" & i & ">" & Names(i) & "</Host_" & i & ">"
        Next
    End Function

    <Fact>
    Public Sub LocalhostAnswers()
        Dim Plugin = Load("CheckPing", "024_HMPlugin")
        Configure(Plugin, Hosts("localhost"))
        Plugin.CheckNow()
        Assert.Equal(0, Plugin.LastStatus)
        Assert.Matches("^localhost: Approximate response time : \d+ msec$", Plugin.LastStatusDetails)
    End Sub

    <Fact>
    Public Sub NameThatDoesNotResolveIsCriticalAndALaterAnswerDoesNotClearIt()
        Dim Plugin = Load("CheckPing", "024_HMPlugin")
        Configure(Plugin, Hosts("no-such-host.invalid", "localhost"))
        Plugin.CheckNow()
        Assert.Equal(2, Plugin.LastStatus)
        Assert.StartsWith("no-such-host.invalid: No host found" & vbCrLf & "localhost: Approximate", Plugin.LastStatusDetails)
    End Sub
End Class
