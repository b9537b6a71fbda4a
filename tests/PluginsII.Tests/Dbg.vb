Public Class Dbg
    <Fact>
    Public Sub D()
        PluginHost.Host.BecomeEntryAssembly()
        Dim Dll As String = IO.Path.GetFullPath(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../../024_HMPlugin/src/bin/Debug/net48/CheckPing.dll"))
        Using Key = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("Software\PelveNia\Plugins\PluginsIITests")
            Key.SetValue("CheckPing", Dll)
        End Using
        Dim e As New PluginMGMT.PluginEngine
        Dim s = ""
        AddHandler e.pluginNotAdded, Sub(p, t) s &= "NOT " & p & ";"
        AddHandler e.pluginAdded, Sub(p, t) s &= "ADD " & p & ";"
        Dim r = e.LoadPlugins()
        For Each p In e.plugins.toArray() : s &= "[" & p.Name & "]" : Next
        Assert.Equal("", r & s & String.Join(",", Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\PelveNia\Plugins").GetSubKeyNames()))
    End Sub
End Class
