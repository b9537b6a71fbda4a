''' <summary>W8 Config/Clients.aspx: a client's tabs and the rows its actions write for the agent.</summary>
Public Class ClientsTests
    Private Shared Function Client(ByVal host As String) As PageForm
        Forget(host)
        For Each t As String In {"Processes", "BorderDiary"}
            Query("DELETE FROM " & t & " WHERE HostName=@p0", host)
        Next
        Query("INSERT INTO ConfigGroup (HostName, GroupName, OSName, HMClientVersion) VALUES (@p0, 'P2Group', 'Debian', '2.0')", host)
        Dim page As PageForm = Open("Config/Clients.aspx")
        Assert.Contains("<td>" & host & "</td>", page.Html)
        Return Ajax(page, "PageAjaxManager", "tvClients", "P2Group", host, "2")
    End Function

    <Fact>
    Public Sub ProcessStopLogBookEntryAndRebootAreWritten()
        Query("DELETE FROM Processes WHERE HostName=@p0", "p2-cli")
        Dim page As PageForm = Client("p2-cli")
        Assert.Equal("p2-cli", page.Fields(P & "lblHostName"))
        Query("INSERT INTO Processes (HostName, ProcessName, PageFault, MemoryUsage, CPUUsage, ProcessID) VALUES (@p0, 'sleepy', 1, 2097152, 5, '4242')", "p2-cli")

        page = page.Post("", P & "tabClientInfo", "4")
        page = page.Post("", RowLink(page, "sleepy", "Stop"))
        Dim action As DataRow = Rows("SELECT * FROM tblAction WHERE HostName=@p0", "p2-cli")(0)
        Assert.Equal({"Process", "Stop", "4242"}, {action("Type"), action("Command"), action("CommandArgs")})

        page = page.Post("", P & "tabClientInfo", "7")
        page = page.Post("", RowLink(page, "", "Add note"))
        Dim boxes As New List(Of String)
        For Each name As String In page.Fields.Keys
            If name.Contains("gvLogBook") Then boxes.Add(name)
        Next
        page.Fields(boxes(0)) = "disk replaced"
        page.Fields(boxes(1)) = "tester"
        page = page.Post("", RowLink(page, "", "Update"))
        Dim note As DataRow = Rows("SELECT * FROM BorderDiary WHERE HostName=@p0", "p2-cli")(0)
        Assert.Equal({"disk replaced", "tester"}, {note("Note"), note("User")})
        Assert.Contains(">disk replaced<", page.Html)

        page.Fields(P & "RadComboRemoteAction") = "Reboot"
        page = page.Post(P & "btnAddRemoteAction")
        Assert.Equal("Reboot Action Added Successfully !!", Alert(page))
        Assert.Equal(1, Rows("SELECT * FROM tblAction WHERE HostName=@p0 AND Type='System' AND Command='Reboot'", "p2-cli").Count)
        Assert.Contains("disk replaced", ClickImage(page, "btnExportToExcel").Html)
    End Sub

    <Fact>
    Public Sub RemoteActionNeedsAChoice()
        Dim page As PageForm = Client("p2-cli2")
        page.Fields(P & "RadComboRemoteAction") = ""
        page = page.Post(P & "btnAddRemoteAction")
        Assert.Equal("Incorrect Action !!", Alert(page))
        Assert.Equal(0, Rows("SELECT * FROM tblAction WHERE HostName=@p0", "p2-cli2").Count)
    End Sub
End Class
