Imports System.IO
Imports Microsoft.Win32
Imports PluginMGMT

' The plug-ins keep their state in one module each, and these tests share the registry: one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Loads a plug-in as the service does (registered under HKLM\Software\PelveNia\Plugins, created by
''' PluginEngine, with PluginHost as the entry assembly) and sets it up through its XML import.
''' </summary>
Module Plugins
    ' The path as PluginEngine spells it: Mono keeps one copy of a key per spelling of its path.
    Private Const CategoryKey As String = "Software\\PelveNia\\Plugins\\pluginsiitests\\"

    Function Load(ByVal Name As String, ByVal Part As String) As Check_Plugin
        PluginHost.Host.BecomeEntryAssembly()
        Dim Dll As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../../" & Part & "/src/bin/Debug/net48/" & Name & ".dll"))
        Using Key = Registry.LocalMachine.CreateSubKey(CategoryKey)
            Key.SetValue(Name, Dll)
        End Using
        Try
            Dim Engine As New PluginEngine
            Assert.True(Engine.LoadPlugins())
            Return Engine.plugins.toArray().First(Function(Plugin) Plugin.Name = Name)
        Finally
            Using Key = Registry.LocalMachine.OpenSubKey(CategoryKey, True)
                Key.DeleteValue(Name)
            End Using
        End Try
    End Function

    ''' <summary>
    ''' Imports the standard settings (check every CheckSeconds, enabled, no logging or notifying)
    ''' plus the plug-in's own elements.
    ''' </summary>
    Sub Configure(ByVal Plugin As Check_Plugin, ByVal Settings As String, Optional ByVal CheckSeconds As Integer = 60, Optional ByVal Report As Boolean = False)
        Dim File As String = Path.GetTempFileName()
        IO.File.WriteAllText(File, "<Config><" & Plugin.Name & "><CheckSeconds>" & CheckSeconds & "</CheckSeconds><CheckEnabled>True</CheckEnabled>" &
            "<LoggingEnabled>" & Report & "</LoggingEnabled><NotifyEnabled>" & Report & "</NotifyEnabled><SMSNotifyEnable>False</SMSNotifyEnable>" &
            "<Hostname>pluginsii</Hostname>" & Settings & "</" & Plugin.Name & "></Config>")
        Try
            Assert.True(Plugin.ImportParameters(File))
        Finally
            IO.File.Delete(File)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the plug-in on its timer, as the service does, until the host has received a call
    ''' starting with Prefix (at most 20 s); returns every call the host received.
    ''' </summary>
    Function RunOnTimer(ByVal Plugin As Check_Plugin, ByVal Prefix As String) As String()
        SyncLock PluginHost.Host.Calls : PluginHost.Host.Calls.Clear() : End SyncLock
        Plugin.StartCheck()
        Try
            Dim Received As String() = {}
            For Wait As Integer = 1 To 200
                SyncLock PluginHost.Host.Calls
                    Received = PluginHost.Host.Calls.ToArray()
                End SyncLock
                If Received.Any(Function(c) c.StartsWith(Prefix)) Then Exit For
                Threading.Thread.Sleep(100)
            Next
            Return Received
        Finally
            Plugin.StopCheck()
        End Try
    End Function
End Module
