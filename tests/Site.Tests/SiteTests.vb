Imports System.IO
Imports System.Xml

''' <summary>W1 database create/save, W2 the agents' web service, W3 GetConfiguration, and the logging rules under them.</summary>
<Collection("site")>
Public Class SiteTests
    Private ReadOnly Site As SiteFixture

    Public Sub New(ByVal fixture As SiteFixture)
        Site = fixture
    End Sub

    Private Shared Function LogValues(ByVal column As String, ByVal type As String, ByVal value As String) As DataSet
        Dim ds As New DataSet
        Dim t As DataTable = ds.Tables.Add("LogValues")
        t.Columns.Add("ColumnName") : t.Columns.Add("DataType") : t.Columns.Add("Value")
        t.Rows.Add(column, type, value)
        Return ds
    End Function

    <Fact>
    Public Sub DatabasePageCreatesTheDatabaseFromTheScriptAndSavesTheSettings()
        Assert.Equal(Net.HttpStatusCode.Found, Site.CreateStatus)
        Assert.Equal("/Config/Configure.aspx", Site.CreateLocation)
        For Each table As String In {"ConfigGroup", "ClientConfig", "ConfigType", "ClientUpdate", "LastCheckInfo", "UtilizationInfo", "Software", "Hardware", "Services", "Processes", "tblAction", "TroubleTicket", "BorderDiary", "AdditionalAssets", "Search"}
            SiteFixture.Query("SELECT * FROM [" & table & "] WHERE 1=0")
        Next
        ' the INSERTs without a column list rely on the column order
        Dim update As DataTable = SiteFixture.Query("SELECT * FROM ClientUpdate WHERE 1=0")
        Assert.Equal({"HostName", "PluginName"}, update.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName))
        Dim doc As New XmlDocument
        doc.Load(SiteFixture.SiteDir & "AppConfig.Config")
        Assert.Equal(SiteFixture.DbName, doc.SelectSingleNode("/appSettings/add[@key='DatabaseName']/@value").Value)
        Assert.Equal("sa", doc.SelectSingleNode("/appSettings/add[@key='DBUserName']/@value").Value)
    End Sub

    <Fact>
    Public Sub AgentCallsToTheServiceLandInTheTables()
        Dim svc As New PelveNia.HMLogger.Service("127.0.0.1")
        Assert.Equal("Success", svc.ConfigGroupLog("site-w2", "WORKGROUP", "Debian", "2.0", "SN-42"))
        Assert.Equal("SN-42", SiteFixture.Query("SELECT OSSerialNo FROM ConfigGroup WHERE HostName='site-w2'").Rows(0)(0))

        Assert.Equal("Success", svc.Log("site-w2", "CheckSiteDisk", 2, "disk low", LogValues("FreeMB", "Number", "12")))
        Dim logged As DataRow = SiteFixture.Query("SELECT * FROM [CheckSiteDisk] WHERE HostName='site-w2'").Rows(0)
        Assert.Equal("disk low", logged("MessageString"))
        Assert.Equal(12D, CDec(logged("FreeMB")))

        Assert.Equal("Success", svc.LastCheckLog("site-w2", "CheckSiteDisk", "2", ""))
        Assert.Equal(1, SiteFixture.Query("SELECT * FROM LastCheckInfo WHERE HostName='site-w2' AND PluginName='CheckSiteDisk'").Rows.Count)

        Dim assets As New DataSet
        Dim hw As DataTable = assets.Tables.Add("Hardware")
        hw.Columns.Add("HWName") : hw.Columns.Add("HWInfo") : hw.Columns.Add("Notes")
        hw.Rows.Add("CPU", "x86_64", "")
        Assert.Equal("Success", svc.LogAssets("site-w2", "Hardware", assets))
        Assert.Equal("x86_64", SiteFixture.Query("SELECT HWInfo FROM Hardware WHERE HostName='site-w2' AND HWName='CPU'").Rows(0)(0))

        Call New ActionManager().InsertAction("site-w2", ActionManager.ActionType.Service, ActionManager.CommandType.Start, "cron")
        Dim action As DataRow = SiteFixture.Query("SELECT * FROM tblAction WHERE HostName='site-w2'").Rows(0)
        Dim result As New DataSet
        Dim ar As DataTable = result.Tables.Add("Action")
        For Each c As String In {"ID", "HostName", "Type", "Command", "CommandArgs", "Result"}
            ar.Columns.Add(c)
        Next
        ar.Rows.Add(action("ID").ToString(), "site-w2", "Service", "Start", "cron", "1")
        Assert.Equal("Success", svc.LogActionResult("site-w2", "Action", result))
        Assert.Equal(1, CInt(SiteFixture.Query("SELECT Result FROM tblAction WHERE ID=@p0", action("ID")).Rows(0)(0)))

        Assert.Equal("Success", svc.NewTroubleTicket("site-w2", "printer jammed"))
        Assert.Equal("printer jammed", SiteFixture.Query("SELECT Note FROM TroubleTicket WHERE HostName='site-w2'").Rows(0)(0))

        ' the licence check stays in force: no key is valid here
        Assert.False(svc.IsValid("site-w2"))
    End Sub

    <Fact>
    Public Sub GetConfigurationHandsANewHostItsQueuedConfigurationAndTakesItOver()
        SiteFixture.Run(SiteFixture.Login & ";initial catalog=" & SiteFixture.DbName, "DELETE FROM ConfigType WHERE ConfigName='site-w3cfg'")
        clsPlugins.WriteValue("", "CheckCPU", "CheckThreshold", "85", "Configuration", "site-w3cfg")
        clsPlugins.WriteValue("", "CheckCPU", "Hostname", "template", "Configuration", "site-w3cfg")

        Dim xml As String = SiteFixture.Fetch(SiteFixture.Root & "HMLogger/GetConfiguration.aspx?HostName=site-w3&ConfigurationName=site-w3cfg", Nothing).Body
        Dim doc As New XmlDocument
        doc.LoadXml(xml)
        Assert.Equal("85", doc.SelectSingleNode("/Configuration/Checks/CheckCPU/CheckThreshold").InnerText)
        Assert.True(File.Exists(SiteFixture.SiteDir & "HMLogger/Configuration/site-w3.XML"))
        ' the host now has its own copy, with its own name in it
        Assert.Equal("site-w3", SiteFixture.Query("SELECT Value FROM ClientConfig WHERE HostName='site-w3' AND Parameter='Hostname'").Rows(0)(0))
    End Sub

    <Fact>
    Public Sub ConfigGroupLogCreatesAMissingConfigGroupTableWithEveryColumnItWrites()
        SiteFixture.Run(SiteFixture.Login & ";initial catalog=" & SiteFixture.DbName, "DROP TABLE [ConfigGroup]")
        Assert.Equal("Success", New MSSQL().MSSQLExecuteConfigGroupLog("site-cg", "WORKGROUP", "Debian", "2.0", "SN-7"))
        Assert.Equal("SN-7", SiteFixture.Query("SELECT OSSerialNo FROM ConfigGroup WHERE HostName='site-cg'").Rows(0)(0))
    End Sub

    <Fact>
    Public Sub ResultThreeMarksTheOpenResultsRecoveredWithoutANewRow()
        Dim db As New MSSQL()
        Assert.Equal("Success", db.MSSQLExecuteLog("site-rec", "CheckSiteRec", 2, "down", LogValues("Ms", "Number", "5")))
        Assert.Equal("Success", db.MSSQLExecuteLog("site-rec", "CheckSiteRec", 3, "", LogValues("Ms", "Number", "5")))
        Dim rows As DataTable = SiteFixture.Query("SELECT Recovered, RecoveredDate FROM [CheckSiteRec] WHERE HostName='site-rec'")
        Assert.Equal(1, rows.Rows.Count)
        Assert.True(CBool(rows.Rows(0)("Recovered")))
        Assert.False(IsDBNull(rows.Rows(0)("RecoveredDate")))
    End Sub
End Class
