''' <summary>W9 Config/Default.aspx (Home): the dashboard docks, their grid/chart toggle and the configure dock.</summary>
Public Class HomeTests
    Private Shared Function Dashboard() As PageForm
        Return Ajax(Open("Config/Default.aspx"), "myAjaxManager", "Resolution", "1024", "768")
    End Function

    <Fact>
    Public Sub StoppedServiceIsStartedFromItsDock()
        Forget("p2-home")
        Query("DELETE FROM Services WHERE HostName=@p0", "p2-home")
        Query("DELETE FROM LastCheckInfo WHERE HostName=@p0", "p2-home")
        Query("INSERT INTO Services (HostName, ServiceName, Description, Status, StartUpType) VALUES (@p0, 'p2svc', 'P2', 'Stopped', 'Auto')", "p2-home")
        Query("INSERT INTO LastCheckInfo (HostName, PluginName, Result, LastCheck) VALUES (@p0, 'AssetMgmt.Services', 0, @p1)", "p2-home", Now.AddDays(1))

        Dim page As PageForm = ClickImage(Dashboard(), "RadDockServices$btnGrid")
        page = page.Post("", RowLink(page, "p2svc", "Start"))
        Assert.Equal("Record inserted successfully for this service", Alert(page))
        Dim action As DataRow = Rows("SELECT * FROM tblAction WHERE HostName=@p0", "p2-home")(0)
        Assert.Equal({"Service", "Start", "p2svc"}, {action("Type"), action("Command"), action("CommandArgs")})
    End Sub

    <Fact>
    Public Sub MaintenanceDeletesTheChosenCheckRecordsOlderThanTheDate()
        CheckTable("CheckPages2Maint")
        Query("DELETE FROM CheckPages2Maint")
        Query("INSERT INTO CheckPages2Maint (HostName, Result, MessageString, CheckDate) VALUES ('p2-home', 2, 'old', @p0)", Now.AddDays(-3))
        Query("INSERT INTO CheckPages2Maint (HostName, Result, MessageString, CheckDate) VALUES ('p2-home', 2, 'new', @p0)", Now)

        Dim page As PageForm = Dashboard().Post("", P & "RadDockConfigure$tabConfigure", "1")
        page.Fields(RowInput(page, ">CheckPages2Maint<", "chkDelete")) = "on"
        page.Fields(P & "RadDockConfigure$dtPicker1") = Today.AddDays(-1).ToString("yyyy-MM-dd")
        page = page.Post(P & "RadDockConfigure$btnDelete")
        Assert.Equal("Records deleted successfully", Alert(page))
        Assert.Equal({"new"}, {Rows("SELECT MessageString FROM CheckPages2Maint")(0)(0)})
        Assert.Equal(1, Rows("SELECT * FROM CheckPages2Maint").Count)
    End Sub
End Class
