''' <summary>W5: the check-configuration pages (001) and AssignConfiguration (029) through the running site.</summary>
Public Class CheckPagesTests
    Private Const CpuPage As String = "Config/Plugins/CheckCPU.aspx?ConfigType=Clients&Group=Clients&Client=pages-w5&Pluginname=CheckCPU"

    <Fact>
    Public Sub ClientSaveIsReadBackQueuedAndHandedToTheAgent()
        Forget("pages-w5")
        Dim page As New PageForm(CpuPage)
        Assert.Equal("pages-w5", page.Fields("txtHostName"))
        page.Fields("CheckCPUValue") = "75"
        page.Fields("CheckType") = "RadioButton33"
        page.Fields("UcFrequency1$CheckTime") = "3600"
        page.Fields("CheckBox1") = "on"
        Assert.Equal("Configuration saved successfully !!", page.Post("btnSave").Text("statusLabel"))

        Dim saved = Stored("ClientConfig", "pages-w5", "CheckCPU")
        Assert.Equal("75", saved("CheckThreshold"))
        Assert.Equal("Accurate", saved("CheckType"))
        Assert.Equal("3600", saved("CheckSeconds"))
        Assert.Equal("True", saved("CheckEnabled"))
        Assert.Equal(1, Query("SELECT * FROM ClientUpdate WHERE HostName=@p0 AND PluginName='CheckCPU'", "pages-w5").Rows.Count)

        Dim again As New PageForm(CpuPage)
        Assert.Equal("75", again.Fields("CheckCPUValue"))
        Assert.Equal("RadioButton33", again.Fields("CheckType"))
        Assert.Equal("Radio1hour", again.Fields("UcFrequency1$Frequency"))

        Assert.Contains("<CheckThreshold>75</CheckThreshold>", Site.Get("HMLogger/GetConfiguration.aspx?HostName=pages-w5"))
        Assert.Equal(0, Query("SELECT * FROM ClientUpdate WHERE HostName=@p0", "pages-w5").Rows.Count)
    End Sub

    <Fact>
    Public Sub TemplateSaveKeepsItsListAndAssignToCopiesItToTheTickedHost()
        Forget("pages-tpl", "pages-a1", "pages-a2")
        Query("INSERT INTO ConfigGroup (HostName, GroupName) VALUES (@p0, 'PagesGroup')", "pages-a1")
        Query("INSERT INTO ConfigGroup (HostName, GroupName) VALUES (@p0, 'PagesGroup')", "pages-a2")
        Dim page As New PageForm("Config/Plugins/CheckPing.aspx?ConfigType=Configuration&ConfigName=pages-tpl&Pluginname=CheckPing")
        Assert.False(page.Html.Contains("id=""txtHostName"""))
        page.Fields("TextBox1") = "127.0.0.1"
        page = page.Post("Button2")
        page.Fields("UcFrequency1$CheckTime") = "600"
        Assert.Equal("Configuration saved successfully !!", page.Post("btnSave").Text("statusLabel"))
        Assert.Equal("127.0.0.1", Stored("ConfigType", "pages-tpl", "CheckPing")("Host_0"))
        Assert.Equal(0, Query("SELECT * FROM ClientUpdate WHERE PluginName='CheckPing' AND HostName=''").Rows.Count)
        Assert.Contains(">127.0.0.1</option>", New PageForm(page.Url).Html)

        Dim assignPage As PageForm = page.Post("btnAssignTo")
        Assert.StartsWith("Config/AssignConfiguration.aspx?ConfigType=Configuration&ConfigName=pages-tpl", assignPage.Url)
        Assert.Equal("Configuration successfully assigned !!", Assign(assignPage, "pages-a2"))

        Dim copied = Stored("ClientConfig", "pages-a2", "CheckPing")
        Assert.Equal("127.0.0.1", copied("Host_0"))
        Assert.Equal("pages-a2", copied("Hostname"))
        Assert.Equal(1, Query("SELECT * FROM ClientUpdate WHERE HostName=@p0 AND PluginName='CheckPing'", "pages-a2").Rows.Count)
        Assert.Empty(Stored("ClientConfig", "pages-a1", "CheckPing"))
    End Sub

    ''' <summary>Ticks the host in the page's client tree and presses Assign; gives the status text.</summary>
    Private Shared Function Assign(ByVal page As PageForm, ByVal host As String) As String
        page.Fields("tvclients") = Regex.Match(page.Html, "value=""(\d+)"" />(<img[^>]*> )?<a[^>]*>" & host & "<").Groups(1).Value
        Return page.Post("btnAssign").Text("statusLabel")
    End Function

    <Fact>
    Public Sub WholeTemplateReplacesTheHostsSettingsAndQueuesEveryPlugin()
        Forget("pages-all", "pages-b1")
        Query("INSERT INTO ConfigGroup (HostName, GroupName) VALUES (@p0, 'PagesGroup')", "pages-b1")
        Query("INSERT INTO ClientConfig VALUES (@p0, 'CheckDisk', 'CheckThreshold', '5')", "pages-b1")
        Query("INSERT INTO ConfigType VALUES (@p0, 'CheckCPU', 'CheckThreshold', '80')", "pages-all")
        Query("INSERT INTO ConfigType VALUES (@p0, 'NotificationEMail', 'SMTPServer', '127.0.0.1')", "pages-all")
        Dim page As New PageForm("Config/AssignConfiguration.aspx?ConfigName=pages-all&ConfigType=ConfigAll")
        Assert.Equal("Configuration successfully assigned !!", Assign(page, "pages-b1"))
        Assert.Equal(2, Query("SELECT * FROM ClientConfig WHERE HostName=@p0", "pages-b1").Rows.Count)
        Assert.Equal("80", Stored("ClientConfig", "pages-b1", "CheckCPU")("CheckThreshold"))
        Dim queued As DataTable = Query("SELECT PluginName FROM ClientUpdate WHERE HostName=@p0", "pages-b1")
        Assert.Equal(8 + 25, queued.Rows.Count) ' the add-ons and notifications, then each plug-in of App_Data/Plugins.xml
        Assert.Contains(queued.Rows.Cast(Of DataRow)(), Function(r) CStr(r(0)) = "CheckSQLSec")
    End Sub

    <Fact>
    Public Sub FolderChangesFilePatternsAreReadBackUnderTheNameTheyAreSavedBy()
        Forget("pages-fc")
        Dim url As String = "Config/Plugins/CheckFolderChanges.aspx?ConfigType=Clients&Group=Clients&Client=pages-fc&Pluginname=CheckFolderChanges"
        Dim page As New PageForm(url)
        page.Fields("TextBox1") = "/tmp"
        page = page.Post("btnAdd").Post("", "tabConfigure", "1")
        page.Fields("TextBox2") = "*.log"
        page = page.Post("btnAddPattern")
        Assert.Equal("Configuration saved successfully !!", page.Post("btnSave").Text("statusLabel"))
        Assert.Equal("*.log", Stored("ClientConfig", "pages-fc", "CheckFolderChanges")("FilePatternsArray"))
        Assert.Contains(">*.log</option>", New PageForm(url).Post("", "tabConfigure", "1").Html)
    End Sub

    <Fact>
    Public Sub NTBackupPageOpensWithTheDefaultLogFolder()
        Forget("pages-nt")
        Dim page As New PageForm("Config/Plugins/CheckNTBackup.aspx?ConfigType=Clients&Group=Clients&Client=pages-nt&Pluginname=CheckNTBackup")
        Assert.EndsWith("Windows NT\NTBackup\data", page.Fields("txtLogPath"))
    End Sub
End Class
