' P7 CheckNetwork (012): traffic of all interfaces but loopback over one second, in MB/s, against
' CheckThreshold; over it the check is critical and reports the rates.
Public Class CheckNetworkTests
    Private Shared Function Check(ByVal Threshold As Double) As PluginMGMT.Check_Plugin
        Check = Load("CheckNetwork", "012_HMPlugin")
        Configure(Check, "CheckType=Accurate", "CheckThreshold=" & Threshold)
        Check.CheckNow()
    End Function

    <Fact>
    Public Sub TrafficUnderTheThresholdIsOk()
        Dim Plugin = Check(5)
        Assert.Equal(0, Plugin.LastStatus)
        Assert.Equal("OK", Plugin.LastStatusDetails)
    End Sub

    <Fact>
    Public Sub TrafficOverTheThresholdIsCriticalWithTheRates()
        Dim Plugin = Check(-1)
        Assert.Equal(2, Plugin.LastStatus)
        Assert.Matches("^Received KB/Sec: .*\r\nSent KB/Sec: .*\r\nTotal KB/Sec: .*\r\nMB/Sec: 0\r\n$", Plugin.LastStatusDetails)
    End Sub
End Class
