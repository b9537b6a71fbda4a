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
    Private Const Category As String = "PluginsIITests"

    Function Load(ByVal Name As String, ByVal Part As String) As Check_Plugin
        PluginHost.Host.BecomeEntryAssembly()
        Registry.LocalMachine.DeleteSubKeyTree("SOFTWARE\PelveNia\Check\" & Name, False)
        Dim Dll As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../../" & Part & "/src/bin/Debug/net48/" & Name & ".dll"))
        Using Key = Registry.LocalMachine.CreateSubKey("Software\PelveNia\Plugins\" & Category)
            Key.SetValue(Name, Dll)
        End Using
        Try
            Dim Engine As New PluginEngine
            Assert.True(Engine.LoadPlugins())
            Return Engine.plugins.toArray().First(Function(Plugin) Plugin.Name = Name)
        Finally
            Registry.LocalMachine.DeleteSubKeyTree("Software\PelveNia\Plugins\" & Category, False)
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
    ''' Runs the plug-in on its timer, as the service does, until the host has received Count calls
    ''' of the form Prefix (at most 20 s); returns them.
    ''' </summary>
    Function RunOnTimer(ByVal Plugin As Check_Plugin, ByVal Prefix As String, Optional ByVal Count As Integer = 1) As String()
        SyncLock PluginHost.Host.Calls : PluginHost.Host.Calls.Clear() : End SyncLock
        Plugin.StartCheck()
        Try
            Dim Found As String() = {}
            For Wait As Integer = 1 To 200
                SyncLock PluginHost.Host.Calls
                    Found = PluginHost.Host.Calls.Where(Function(c) c.StartsWith(Prefix)).ToArray()
                End SyncLock
                If Found.Length >= Count Then Exit For
                Threading.Thread.Sleep(100)
            Next
            Return Found
        Finally
            Plugin.StopCheck()
        End Try
    End Function
End Module
