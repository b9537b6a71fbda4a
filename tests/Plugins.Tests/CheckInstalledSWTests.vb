Imports Microsoft.Win32

' P13 CheckInstalledSW (028): software added to or removed from the Uninstall keys since the stored
' list is critical; AutoFix makes the installed software the stored list.
Public Class CheckInstalledSWTests
    Implements IDisposable
    Private Const Uninstall As String = "Software\Microsoft\Windows\CurrentVersion\Uninstall"

    Public Sub New()
        Using Key = Registry.LocalMachine.CreateSubKey(Uninstall & "\PelveNiaTestApp")
            Key.SetValue("DisplayName", "PelveNia Test App [x64]")
            Key.SetValue("DisplayVersion", "1.0")
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Registry.LocalMachine.DeleteSubKeyTree(Uninstall & "\PelveNiaTestApp", False)
    End Sub

    <Fact>
    Public Sub InstalledAndRemovedSoftwareIsCritical()
        Dim Plugin = Load("CheckInstalledSW", "028_HMPlugin")
        ' The stored list also holds the machine's other software (e.g. PelveNia's own entry): the check names the last new one only.
        Dim Stored = CType(Activator.CreateInstance(Plugin.GetType().Assembly.GetTypes().First(Function(T) T.Name = "SoftwareMeteringCLS")).getList(""), Object()).
            Where(Function(S) S IsNot Nothing AndAlso Not CStr(S).StartsWith("PelveNia Test App")).Select(Function(S, I) "SWArray_" & I + 1 & "=" & CStr(S))
        Configure(Plugin, {"AutoFix=False", "NumOfSW=" & Stored.Count(), "SWArray_0=PelveNia Removed App"}.Concat(Stored).ToArray())
        Plugin.CheckNow()
        Assert.Equal(2, Plugin.LastStatus)
        Assert.Contains("Critical !  Found New SW Installed: PelveNia Test App (x64) ( Version: 1.0).", Plugin.LastStatusDetails)
        Assert.Contains("Critical !  Found SW UnInstalled: PelveNia Removed App.", Plugin.LastStatusDetails)
    End Sub

    <Fact>
    Public Sub AutoFixTakesTheInstalledSoftwareAsTheNewList()
        Dim Plugin = Load("CheckInstalledSW", "028_HMPlugin")
        Configure(Plugin, "AutoFix=True", "NumOfSW=0", "SWArray_0=PelveNia Removed App")
        Plugin.CheckNow()
        Assert.Equal(2, Plugin.LastStatus)
        Plugin = Load("CheckInstalledSW", "028_HMPlugin") ' as after a restart: the stored list is read again
        Plugin.CheckNow()
        Assert.Equal(0, Plugin.LastStatus)
    End Sub
End Class
