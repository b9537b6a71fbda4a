Imports System.IO

' P3 CheckNTBackup (005): the keywords counted in the newest *.log of the folder; a hit is
' critical, no log is a warning.
Public Class CheckNTBackupTests
    Implements IDisposable
    Private ReadOnly Folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "ntbackup-" & Guid.NewGuid().ToString("N"))).FullName

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(Folder, True)
    End Sub

    <Fact>
    Public Sub KeywordInNewestLogIsCritical()
        File.WriteAllText(Path.Combine(Folder, "backup01.log"), "Operation failed: error")
        File.SetLastWriteTime(Path.Combine(Folder, "backup01.log"), Now.AddDays(-1))
        File.WriteAllText(Path.Combine(Folder, "backup02.log"), "Error on file 1" & vbCrLf & "ERROR on file 2")
        Dim Plugin = Load("CheckNTBackup", "005_HMPlugin")
        Configure(Plugin, "Path=" & Folder, "KeywordCount=2", "Keyword_0=error", "Keyword_1=failed")
        Plugin.CheckNow()
        Assert.Equal(2, Plugin.LastStatus)
        Assert.Equal(" This Keywords:error(2) are found in Backup Log file: " & Path.Combine(Folder, "backup02.log"), Plugin.LastStatusDetails)
    End Sub

    <Fact>
    Public Sub FolderWithoutLogIsWarning()
        Dim Plugin = Load("CheckNTBackup", "005_HMPlugin")
        Configure(Plugin, "Path=" & Folder, "KeywordCount=1", "Keyword_0=error")
        Plugin.CheckNow()
        Assert.Equal(1, Plugin.LastStatus)
    End Sub

    <Fact>
    Public Sub MissingFolderIsUnknown()
        Dim Plugin = Load("CheckNTBackup", "005_HMPlugin")
        Configure(Plugin, "Path=" & Path.Combine(Folder, "absent"), "KeywordCount=1", "Keyword_0=error")
        Plugin.CheckNow()
        Assert.Equal(-1, Plugin.LastStatus)
        Assert.Equal("Path for NTBackup is not exist: " & Path.Combine(Folder, "absent"), Plugin.LastStatusDetails)
    End Sub
End Class
