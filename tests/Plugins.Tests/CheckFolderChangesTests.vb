Imports System.IO

' P1 CheckFolderChanges (003): changes of the configured kinds to files matching the patterns in the
' watched folders are reported: 1 when notifying, 2 when logged.
Public Class CheckFolderChangesTests
    Implements IDisposable
    Private ReadOnly Folders As String() = {NewFolder(), NewFolder()}

    Private Shared Function NewFolder() As String
        Return Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "folderchanges-" & Guid.NewGuid().ToString("N"))).FullName
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each Folder As String In Folders
            Directory.Delete(Folder, True)
        Next
    End Sub

    ''' <summary>Starts watching Folder (Check Now); the change must match *.txt.</summary>
    Private Sub Watch(ByVal Plugin As PluginMGMT.Check_Plugin, ByVal Folder As String, ByVal LoggingEnabled As Boolean)
        Configure(Plugin, "NotifyEnabled=True", "LoggingEnabled=" & LoggingEnabled, "FileCheckFileName=True", "FoldersArray=" & Folder, "FilePatternsArray=*.txt")
        Plugin.CheckNow()
    End Sub

    ''' <summary>Creates the file and waits until the service and the plug-in's status have it.</summary>
    Private Function Create(ByVal Plugin As PluginMGMT.Check_Plugin, ByVal File As String, ByVal InLog As Boolean) As String()
        IO.File.WriteAllText(File, "")
        Dim Received = ServiceReceived("File/Folder: " & File, InLog)
        For Wait As Integer = 1 To 50
            If Plugin.LastStatusDetails.Contains(File) Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Return Received
    End Function

    <Fact>
    Public Sub NewFileMatchingThePatternIsReported()
        Dim Plugin = Load("CheckFolderChanges", "003_HMPlugin")
        ListenToService()
        Watch(Plugin, Folders(0), False)
        File.WriteAllText(Path.Combine(Folders(0), "notes.log"), "")
        Dim Notified = Create(Plugin, Path.Combine(Folders(0), "report.txt"), False)(1)
        Assert.Contains("CheckFolderChanges: WARNING", Notified)
        Assert.Contains("Change Type: Object created", Notified)
        Assert.DoesNotContain("notes.log", Notified)
        Assert.Equal(1, Plugin.LastStatus)
    End Sub

    <Fact>
    Public Sub FolderNoLongerWatchedIsNotReportedAndLoggedChangeIsCritical()
        Dim Plugin = Load("CheckFolderChanges", "003_HMPlugin")
        ListenToService()
        Watch(Plugin, Folders(0), True)
        Watch(Plugin, Folders(1), True)
        File.WriteAllText(Path.Combine(Folders(0), "old.txt"), "")
        Dim Received = Create(Plugin, Path.Combine(Folders(1), "new.txt"), True)
        Assert.DoesNotContain("old.txt", Received(1))
        Assert.Contains("=Critical - Check File Notification", Received(0))
        Assert.Equal(2, Plugin.LastStatus)
    End Sub
End Class
