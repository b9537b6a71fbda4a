' P4 CheckPageFaults (007): the change of the summed Win32_Process.PageFaults per second against the
' warning and critical thresholds, both reached at equality, critical first.
Public Class CheckPageFaultsTests
    Private Shared Function Check(ByVal Warning As Double, ByVal Critical As Double) As PluginMGMT.Check_Plugin
        Check = Load("CheckPageFaults", "007_HMPlugin")
        Configure(Check, "CheckWarningThreshold=" & Warning, "CheckErrorThreshold=" & Critical)
        Check.CheckNow()
        Check.CheckNow()
    End Function

    <Fact>
    Public Sub RateUnderTheDefaultThresholdsIsOk()
        Dim Plugin = Check(45000, 55000)
        Assert.Equal(0, Plugin.LastStatus)
        Assert.Matches("^Page Faults: -?\d+ is OK $", Plugin.LastStatusDetails)
    End Sub

    <Fact>
    Public Sub RateOverTheWarningThresholdWarns()
        Dim Plugin = Check(-1.0E+15, 1.0E+15)
        Assert.Equal(1, Plugin.LastStatus)
        Assert.Contains("Warning Threshold: -1E+15", Plugin.LastStatusDetails)
    End Sub

    <Fact>
    Public Sub RateOverBothThresholdsIsCritical()
        Dim Plugin = Check(-1.0E+15, -1.0E+15)
        Assert.Equal(2, Plugin.LastStatus)
        Assert.Contains("Critical Threshold: -1E+15", Plugin.LastStatusDetails)
    End Sub
End Class
