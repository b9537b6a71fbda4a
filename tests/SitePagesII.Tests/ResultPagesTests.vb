''' <summary>W11 Config/Plugins.aspx, Software.aspx, Assets.aspx (additional assets) and TroubleTickets.aspx.</summary>
Public Class ResultPagesTests
    <Fact>
    Public Sub PluginAndSoftwarePagesListWhatTheClientSent()
        CheckTable("CheckPages2")
        Forget("p2-res")
        Query("DELETE FROM CheckPages2 WHERE HostName=@p0", "p2-res")
        Query("DELETE FROM Software WHERE HostName=@p0", "p2-res")
        Query("INSERT INTO ConfigGroup (HostName, GroupName, OSName) VALUES (@p0, 'P2Group', 'Debian')", "p2-res")
        Query("INSERT INTO ClientConfig (HostName, PlugName, Parameter, Value) VALUES (@p0, 'CheckPages2', 'CheckEnabled', 'True')", "p2-res")
        Query("INSERT INTO CheckPages2 (HostName, Result, MessageString, CheckDate) VALUES (@p0, 1, 'slow answer', @p1)", "p2-res", Now)
        Query("INSERT INTO Software (HostName, SWName, Producer, Version, LastUpdate, IsHotFix) VALUES (@p0, 'P2 Editor', 'ACME', '1.2', @p1, 0)", "p2-res", Now)

        Dim page As PageForm = Ajax(Open("Config/Plugins.aspx"), "PageAjaxManager", "tvPlugins", "CheckPages2", "CheckPages2", "1")
        page = page.Post("", RowLink(page, "p2-res", "Notifications"))
        Assert.Contains(">slow answer<", page.Html)

        page = Ajax(Open("Config/Software.aspx"), "PageAjaxManager", "tvSoftware", "P2 Editor", "P2 Editor(1)", "1")
        Assert.Contains(">p2-res<", page.Html)
    End Sub

    <Fact>
    Public Sub AdditionalAssetIsInsertedUpdatedAndDeleted()
        Query("DELETE FROM AdditionalAssets WHERE Category=@p0", "P2 Printers")
        Dim page As PageForm = Ajax(Open("Config/Assets.aspx"), "PageAjaxManager", "tvAdditionalAssets", "NewAdditionalAssets", "New Additional Asset", "1")
        For Each f As String() In {New String() {"txtName", "P2 Laser"}, New String() {"txtCategory", "P2 Printers"}, New String() {"txtProducer", "ACME"}, New String() {"txtLocation", "Room 1"}}
            page.Fields(RowInput(page, "txtName", f(0))) = f(1)
        Next
        page = page.Post("", RowLink(page, "", "Update"))
        Assert.Equal("Room 1", Rows("SELECT Location FROM AdditionalAssets WHERE Name=@p0", "P2 Laser")(0)(0))

        page = page.Post("", RowLink(page, "P2 Laser", "Edit"))
        page.Fields(RowInput(page, "txtLocation", "txtLocation")) = "Room 2"
        page = page.Post("", RowLink(page, "", "Update"))
        Assert.Equal("Room 2", Rows("SELECT Location FROM AdditionalAssets WHERE Name=@p0", "P2 Laser")(0)(0))

        page = page.Post("", RowLink(page, "P2 Laser", "Delete"))
        Assert.Equal(0, Rows("SELECT * FROM AdditionalAssets WHERE Name=@p0", "P2 Laser").Count)
    End Sub

    <Fact>
    Public Sub TroubleTicketStatusAndNotesAreSaved()
        Query("DELETE FROM TroubleTicket WHERE HostName=@p0", "p2-tt")
        Query("INSERT INTO TroubleTicket (HostName, DateStart, Note, Status) VALUES (@p0, @p1, 'printer jammed', 0)", "p2-tt", Now)
        Dim page As PageForm = Ajax(Open("Config/TroubleTickets.aspx"), "PageAjaxManager", "tvClients", "p2-tt", "p2-tt", "2")
        page = page.Post("", RowLink(page, "printer jammed", "Edit"))
        page.Fields(RowInput(page, "ddlStatus", "ddlStatus")) = "Finished"
        page.Fields(RowInput(page, "txtNotes", "txtNotes")) = "paper removed"
        page = page.Post("", RowLink(page, "", "Update"))
        Assert.Equal("Trouble Ticket Updated successfully !!", Alert(page).Trim())
        Dim ticket As DataRow = Rows("SELECT * FROM TroubleTicket WHERE HostName=@p0", "p2-tt")(0)
        Assert.Equal(2, CInt(ticket("Status")))
        Assert.Equal("paper removed", ticket("Note"))
    End Sub
End Class
