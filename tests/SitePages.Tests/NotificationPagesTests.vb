''' <summary>W6: the notification pages (020) and the notification rules page (015) through the running site.</summary>
Public Class NotificationPagesTests

    <Fact>
    Public Sub EmailSettingsAreSavedForTheClientAndTheTestMailReachesTheServer()
        Forget("pages-w6")
        Dim page As New PageForm("Config/Notifications/Email.aspx?ConfigType=Clients&Group=Clients&Client=pages-w6&NotificationName=E-Mail")
        Dim receiver As String = "w6-" & Guid.NewGuid().ToString("N").Substring(0, 10) & "@localhost"
        page.Fields("TxtSMTPServer") = "127.0.0.1"
        page.Fields("TxtFrom") = "pelvenia@localhost"
        page.Fields("TxtTo") = receiver
        page.Fields("EMailNotificationEnabled") = "on"
        Assert.Equal("Configuration saved successfully !!", page.Post("btnSave").Text("statusLabel"))
        Dim saved = Stored("ClientConfig", "pages-w6", "NotificationEMail")
        Assert.Equal(receiver, saved("SMTPReceiverAddress"))
        Assert.Equal("127.0.0.1", saved("SMTPServer"))
        Assert.Equal(1, Query("SELECT * FROM ClientUpdate WHERE HostName=@p0 AND PluginName='NotificationEMail'", "pages-w6").Rows.Count)

        Assert.Equal("E-Mail Notification Test Completed Succesfully !", page.Post("Button1").Text("statusLabel"))
        Assert.True(Arrived("/var/lib/pelvenia-smtp/mail/mailbox", receiver))
    End Sub

    <Fact>
    Public Sub RuleThreeWithItsTimeoutIsSavedAndShownAgainForATemplate()
        Forget("pages-rules")
        Dim url As String = "Config/General/NotificationRule.aspx?ConfigType=Configuration&ConfigName=pages-rules"
        Dim page As New PageForm(url)
        Assert.Equal("3 Hour", page.Fields("ComboBox1"))
        page.Fields("Rule") = "RadioButton45"
        page.Fields("ComboBox1") = "6 Hour"
        page.Fields("LogFileNotification") = "/tmp/pages-rules.log"
        Assert.Equal("Configuration saved successfully !!", page.Post("btnSave").Text("statusLabel"))
        Dim saved = Stored("ConfigType", "pages-rules", "NotificationRules")
        Assert.Equal("3", saved("NotificationRule"))
        Assert.Equal("6 Hour", saved("NotificationTimeOut"))

        Dim again As New PageForm(url)
        Assert.Equal("RadioButton45", again.Fields("Rule"))
        Assert.Equal("6 Hour", again.Fields("ComboBox1"))
        Assert.Equal("/tmp/pages-rules.log", again.Fields("LogFileNotification"))
    End Sub
    Private Shared Function Arrived(ByVal file As String, ByVal text As String) As Boolean
        For i As Integer = 1 To 40
            If IO.File.Exists(file) AndAlso IO.File.ReadAllText(file).Contains(text) Then Return True
            Threading.Thread.Sleep(250)
        Next
        Return False
    End Function

    <Fact>
    Public Sub SmsTestGoesThroughTheSiteProxyToTheGateway()
        Dim page As New PageForm("Config/Notifications/SMS.aspx?ConfigType=Clients&Group=Clients&Client=pages-sms&NotificationName=SMS")
        Dim number As String = "49" & DateTime.Now.Ticks Mod 1000000000
        page.Fields("SMSNotificationReceiver") = number
        page.Fields("SMSNotificationUserName") = "pelvenia"
        page.Fields("SMSNotificationPassword") = "sms-secret"
        page.Fields("SMSNotificationAPIID") = "3141592"
        Assert.Equal("Test message Sent SuccessFully !!", page.Post("btnTestSMS").Text("statusLabel"))
        Assert.True(Arrived("/var/lib/pelvenia-outside/sms-messages.txt", number & vbTab & "Test Message From PelveNia"))
        page.Fields("SMSNotificationPassword") = "wrong"
        Assert.Equal("Test message failed with error - Authentication failed", page.Post("btnTestSMS").Text("statusLabel"))
    End Sub

    <Fact>
    Public Sub NetSendTestRunsTheNetCommandAndRefusesAnOddReceiver()
        Dim page As New PageForm("Config/Notifications/NETSEND.aspx?ConfigType=Clients&Group=Clients&Client=pages-net&NotificationName=NETSEND")
        Dim receiver As String = "pages-net-" & DateTime.Now.Ticks
        page.Fields("txtReciever") = receiver
        Assert.Equal("NETSEND Notification Test Completed Succesfully !", page.Post("Button1").Text("statusLabel"))
        Assert.True(Arrived("/var/lib/pelvenia-outside/netsend-messages.txt", receiver & vbTab & "Test from PelveNia-Server"))
        page.Fields("txtReciever") = "a;b"
        Assert.Equal("Invalid receiver address", page.Post("Button1").Text("statusLabel"))
    End Sub
End Class
