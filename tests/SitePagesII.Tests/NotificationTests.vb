''' <summary>W10 Config/Notification.aspx (TestPage): notifications by client, the recovered flag and saved searches.</summary>
Public Class NotificationTests
    <Fact>
    Public Sub ClientNotificationIsShownAndMarkedRecovered()
        CheckTable("CheckPages2")
        Forget("p2-notif")
        Query("DELETE FROM CheckPages2 WHERE HostName=@p0", "p2-notif")
        Query("INSERT INTO ConfigGroup (HostName, GroupName) VALUES (@p0, 'P2Group')", "p2-notif")
        Query("INSERT INTO CheckPages2 (HostName, Result, MessageString, CheckDate) VALUES (@p0, 2, 'disk full', @p1)", "p2-notif", Now)

        Dim page As PageForm = Ajax(Open("Config/Notification.aspx"), "PageAjaxManager", "tvClients", "p2-notif", "p2-notif", "2")
        Assert.Contains(">disk full<", page.Html)
        Dim box As String = RowInput(page, ">disk full<", "chkRecoved")
        page.Fields(box) = "on"
        page = page.Post("", box)
        Dim row As DataRow = Rows("SELECT * FROM CheckPages2 WHERE HostName=@p0", "p2-notif")(0)
        Assert.True(CBool(row("Recovered")))
        Assert.False(IsDBNull(row("RecoveredDate")))
        Assert.DoesNotContain(">disk full<", page.Html)
    End Sub

    <Fact>
    Public Sub SearchIsSavedUnderItsName()
        Query("DELETE FROM Search WHERE SearchName=@p0", "P2 search")
        Dim page As PageForm = Ajax(Open("Config/Notification.aspx"), "PageAjaxManager", "tvSearch", "New Search", "New Search", "1")
        page.Fields(P & "txtDate") = "2"
        page.Fields(P & "ddlSelect") = "Days"
        page.Fields(P & "ddlType") = "Critical"
        page.Fields(P & "TextBox1") = "P2 search"
        page = page.Post(P & "btnSaveSearch")
        Assert.Equal("Search saved successfully", Alert(page))
        Dim saved As New Dictionary(Of String, String)
        For Each r As DataRow In Rows("SELECT Parameter, Value FROM Search WHERE SearchName=@p0", "P2 search")
            saved(CStr(r(0))) = CStr(r(1))
        Next
        Assert.Equal({"2", "Days", "Critical"}, {saved("Last"), saved("DaysHourMinuteSelection"), saved("NotificationType")})
    End Sub
End Class
