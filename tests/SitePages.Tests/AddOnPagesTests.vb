''' <summary>W7: the add-on pages (002) through the running site.</summary>
Public Class AddOnPagesTests

    <Fact>
    Public Sub VncStartSavesThePasswordAndQueuesTheActionsForTheAgent()
        Forget("pages-w7")
        Dim page As New PageForm("Config/AddOn/VNC.aspx?ConfigType=Clients&Group=Clients&Client=pages-w7&AddOnName=VNC")
        page.Fields("txtVNCPassword") = "secret7"
        Assert.Equal("VNC Server Start action inserted successfully !!", page.Post("btnStartVNCServer").Text("statusLabel"))
        Assert.Equal("VNC Server Stop action inserted successfully !!", page.Post("btnStopVNCServer").Text("statusLabel"))

        Assert.Equal("secret7", Stored("ClientConfig", "pages-w7", "VNC")("Password"))
        Dim actions As DataTable = Query("SELECT Type, Command FROM tblAction WHERE HostName=@p0 AND Result=0 AND IsSentToClient=0 ORDER BY ID", "pages-w7")
        Assert.Equal({"VNC Start", "VNC Stop"}, (From r As DataRow In actions.Rows Select r(0) & " " & r(1)).ToArray())
        Assert.Equal(2, Query("SELECT * FROM ClientUpdate WHERE HostName=@p0 AND PluginName IN ('VNC','Action')", "pages-w7").Rows.Count)
    End Sub

    <Fact>
    Public Sub TemplateAssetIntervalsAreStoredInSecondsAndShownInMinutes()
        Forget("pages-assets")
        Dim url As String = "Config/AddOn/AssetMgmt.aspx?ConfigType=Configuration&ConfigName=pages-assets&AddOnName=AssetMgmt"
        Dim page As New PageForm(url)
        page.Fields("txtSoftwareCheckMinutes") = "90"
        Assert.Equal("Configuration saved successfully !!", page.Post("btnSave").Text("statusLabel"))
        Assert.Equal("5400", Stored("ConfigType", "pages-assets", "AssetMgmt")("SoftwareCheckSeconds"))
        Assert.Equal("90", New PageForm(url).Fields("txtSoftwareCheckMinutes"))
    End Sub
End Class
