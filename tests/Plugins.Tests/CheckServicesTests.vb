Imports System.IO

' P9 CheckServices (023): selected services not running are critical; with AutoServiceStopNotify any
' stopped automatic service too. The service under test is an init script that reports "stopped",
' started at boot (an S link in /etc/rc2.d).
Public Class CheckServicesTests
    Implements IDisposable
    Private Const Stopped As String = "pelvenia-test-stopped"

    Public Sub New()
        File.WriteAllText("/etc/init.d/" & Stopped, "#!/bin/sh" & vbLf & "# Short-Description: stopped service of the PelveNia tests" & vbLf & "[ ""$1"" = status ] && exit 3" & vbLf & "exit 0" & vbLf)
        Process.Start("chmod", "755 /etc/init.d/" & Stopped).WaitForExit()
        Directory.CreateDirectory("/etc/rc2.d")
        Process.Start("ln", "-sf ../init.d/" & Stopped & " /etc/rc2.d/S01" & Stopped).WaitForExit()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        File.Delete("/etc/rc2.d/S01" & Stopped)
        File.Delete("/etc/init.d/" & Stopped)
    End Sub

    <Fact>
    Public Sub SelectedServiceNotRunningIsCritical()
        Dim Plugin = Load("CheckServices", "023_HMPlugin")
        Configure(Plugin, "AutoServiceStopNotify=False", "NumOfService=0", "ServiceArray_0_0=1", "ServiceArray_1_0=" & Stopped)
        Plugin.CheckNow()
        Assert.Equal(2, Plugin.LastStatus)
        Assert.Equal(Stopped & ": Stopped" & vbCrLf, Plugin.LastStatusDetails)
    End Sub

    <Fact>
    Public Sub WithNoneSelectedAutoServiceStopNotifyFindsStoppedAutomaticService()
        Dim Plugin = Load("CheckServices", "023_HMPlugin")
        Configure(Plugin, "AutoServiceStopNotify=True", "NumOfService=0", "ServiceArray_0_0=0", "ServiceArray_1_0=" & Stopped)
        Plugin.CheckNow()
        Assert.Equal(2, Plugin.LastStatus)
        Assert.Contains(Stopped & ": Stopped" & vbCrLf, Plugin.LastStatusDetails)
    End Sub
End Class
