Imports System.IO
Imports System.Xml
Imports Microsoft.Win32
Imports PluginMGMT

' The plug-ins keep their state in one module each, and these tests share the registry: one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the plug-ins inside the service: PelveNia.exe (014) is made the entry assembly of the test
''' domain (outside mono-service its Main returns at once), so the plug-ins reach its Logging and
''' ProcessNotification; PluginEngine creates each plug-in from its registration.
''' </summary>
Module Service
    Private ReadOnly Bin As String = AppDomain.CurrentDomain.BaseDirectory
    Private ReadOnly NotificationFile As String = Path.Combine(Bin, "notifications.txt")

    Function Load(ByVal Name As String, ByVal Part As String) As Check_Plugin
        SyncLock NotificationFile
            If Reflection.Assembly.GetEntryAssembly() Is Nothing Then AppDomain.CurrentDomain.ExecuteAssembly(Path.Combine(Bin, "PelveNia.exe"))
        End SyncLock
        ' Mono keeps a key's values per spelling of its path: this is PluginEngine's spelling.
        Const Category As String = "Software\\PelveNia\\Plugins\\pluginstests\\"
        Registry.LocalMachine.CreateSubKey(Category).SetValue(Name, Path.GetFullPath(Path.Combine(Bin, "../../../../..", Part, "src/bin/Debug/net48", Name & ".dll")))
        Try
            Dim Engine As New PluginEngine
            Assert.True(Engine.LoadPlugins())
            Return Engine.plugins.toArray().First(Function(Plugin) Plugin.Name = Name)
        Finally
            Registry.LocalMachine.DeleteSubKeyTree(Category, False)
        End Try
    End Function

    ''' <summary>
    ''' Sets the plug-in up through its own export and import: its exported settings with the given
    ''' elements ("Name=Value") replaced or added.
    ''' </summary>
    Sub Configure(ByVal Plugin As Check_Plugin, ByVal ParamArray Settings() As String)
        Dim Doc As New XmlDocument
        Doc.AppendChild(Doc.ImportNode(Plugin.ExportParameters(), True))
        For Each Setting As String In Settings
            Dim Pair As String() = Setting.Split("="c)
            Dim Node As XmlNode = Doc.DocumentElement.SelectSingleNode(Pair(0))
            If Node Is Nothing Then Node = Doc.DocumentElement.AppendChild(Doc.CreateElement(Pair(0)))
            Node.InnerText = Pair(1)
        Next
        Dim File As String = Path.GetTempFileName()
        Try
            Doc.Save(File)
            Assert.True(Plugin.ImportParameters(File))
        Finally
            IO.File.Delete(File)
        End Try
    End Sub

    ''' <summary>
    ''' From now on the service logs verbosely (as with -v) and notifies into a file, as set up in
    ''' its settings.
    ''' </summary>
    Sub ListenToService()
        Dim Entry As Reflection.Assembly = Reflection.Assembly.GetEntryAssembly()
        Entry.GetType("PelveNia.Logging").GetField("VerboseLogging").SetValue(Nothing, True)
        CallByName(Entry.GetType("PelveNia.ProcessNotification").GetField("NotifProcEngObj").GetValue(Nothing), "LoggingFile", CallType.Let, NotificationFile)
        File.Delete(NotificationFile)
        LogStart = If(File.Exists(LogFile), New FileInfo(LogFile).Length, 0)
    End Sub
    Private ReadOnly LogFile As String = Path.Combine(Bin, "log.txt")
    Private LogStart As Long

    ''' <summary>
    ''' Waits (at most 20 s) until the service's notifications, and with InLog its text log too,
    ''' hold Text; returns the text log written since ListenToService and the notifications.
    ''' </summary>
    Function ServiceReceived(ByVal Text As String, Optional ByVal InLog As Boolean = True) As String()
        Dim Found As String() = {"", ""}
        For Wait As Integer = 1 To 200
            If File.Exists(LogFile) Then Found(0) = File.ReadAllText(LogFile).Substring(CInt(LogStart))
            If File.Exists(NotificationFile) Then Found(1) = File.ReadAllText(NotificationFile)
            If Found(1).Contains(Text) AndAlso (Not InLog OrElse Found(0).Contains(Text)) Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Return Found
    End Function

    ''' <summary>Runs the plug-in on its timer, as the service does, until the service received Text.</summary>
    Function RunOnTimer(ByVal Plugin As Check_Plugin, ByVal Text As String) As String()
        ListenToService()
        Plugin.StartCheck()
        Try
            Return ServiceReceived(Text)
        Finally
            Plugin.StopCheck()
        End Try
    End Function
End Module
