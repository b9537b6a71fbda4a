''' <summary>W4 Config/Configure.aspx: the clients and configurations trees, the chosen page in the pane, a configuration's life and a client's group.</summary>
Public Class NavigatorTests
    <Fact>
    Public Sub ConfigurationIsCreatedRenamedAssignedAndDeletedAndAClientRegrouped()
        Forget("P2 Servers", "P2 Web", "p2-conf")
        Query("INSERT INTO ConfigGroup (HostName, GroupName, OSName) VALUES (@p0, 'P2Group', 'Debian')", "p2-conf")
        Dim page As PageForm = Open("Config/Configure.aspx")
        Assert.Contains(">p2-conf</a>", page.Html)

        page = Ajax(page, "RadAjaxManager1", "tvConfiguration", "New Configuration", "New Configuration", "1")
        page.Fields(P & "txtConfigName") = "P2 Servers"
        page = ClickImage(page, "btnSaveConfiguration")
        Assert.Equal("Configuration Name Saved successfully", Alert(page))
        Assert.Equal(1, Rows("SELECT * FROM ConfigType WHERE ConfigName=@p0", "P2 Servers").Count)
        Assert.Contains(">P2 Servers</a>", page.Html)

        page.Fields(P & "txtConfigName") = "P2 Web"
        page = ClickImage(page, "btnSaveConfiguration")
        Assert.Equal(0, Rows("SELECT * FROM ConfigType WHERE ConfigName=@p0", "P2 Servers").Count)
        Assert.Equal(1, Rows("SELECT * FROM ConfigType WHERE ConfigName=@p0", "P2 Web").Count)

        page = Ajax(page, "RadAjaxManager1", "tvPlugins", "CheckPing", "CheckPing", "1")
        Assert.Contains("src=""/Config/Plugins/CheckPing.aspx?ConfigType=Configuration&amp;ConfigName=P2 Web&amp;Pluginname=CheckPing""", page.Html)
        page = ClickImage(page, "btnAssignTo")
        Assert.Contains("src=""/Config/AssignConfiguration.aspx?ConfigName=P2 Web&amp;ConfigType=ConfigAll""", page.Html)
        page = ClickImage(page, "btnDeleteConfiguration")
        Assert.Equal(0, Rows("SELECT * FROM ConfigType WHERE ConfigName=@p0", "P2 Web").Count)

        page = Ajax(page, "RadAjaxManager1", "tvClients", "P2Group", "p2-conf", "2")
        page.Fields(P & "txtGroupName") = "P2Moved"
        page = ClickImage(page, "btnChangeGroup")
        Assert.Equal("P2Moved", Rows("SELECT GroupName FROM ConfigGroup WHERE HostName=@p0", "p2-conf")(0)(0))
    End Sub

    <Fact>
    Public Sub NameAlreadyTakenIsRefused()
        Forget("P2 Taken")
        Query("INSERT INTO ConfigType (ConfigName, PlugName, Parameter, Value) VALUES (@p0, '', '', '')", "P2 Taken")
        Dim page As PageForm = Ajax(Open("Config/Configure.aspx"), "RadAjaxManager1", "tvConfiguration", "New Configuration", "New Configuration", "1")
        page.Fields(P & "txtConfigName") = "P2 Taken"
        page = ClickImage(page, "btnSaveConfiguration")
        Assert.Equal("Configuration Name is already Exists", Alert(page))
        Assert.Equal(1, Rows("SELECT * FROM ConfigType WHERE ConfigName=@p0", "P2 Taken").Count)
    End Sub
End Class
