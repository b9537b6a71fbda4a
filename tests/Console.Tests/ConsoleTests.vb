Imports Microsoft.Win32
Imports Janus.Windows.EditControls
Imports Janus.Windows.GridEX.EditControls
Imports Janus.Windows.UI.Tab
Imports PelveNia.Common

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

<CollectionDefinition("Console")>
Public Class ConsoleCollection
    Implements ICollectionFixture(Of ConsoleRun)
End Class

Public Class ConsoleRun
    Implements IDisposable
    Public Sub Dispose() Implements IDisposable.Dispose
        Ui.Stop()
    End Sub
End Class

' The console (026): its tray menu through Main (I1) and MainForm's pages (I2-I8), on display :99.
' The licence is refused here (Free edition); tests of locked jobs set the edition themselves.
<Collection("Console")>
Public Class ConsoleTests
    Implements IDisposable

    Private Shared ReadOnly MainModule As Type = GetType([Interface].MainForm).Assembly.GetType("Interface.Main")
    Private ReadOnly Forms As New List(Of Form)
    Private ReadOnly SavedConfigServer As Object = Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\PelveNia\AddOn\ImportConfiguration", "ConfigServer", Nothing)
    Private ReadOnly Saved As New Dictionary(Of String, Dictionary(Of String, Object)) From {
        {"SOFTWARE\PelveNia\Notification", Snapshot("SOFTWARE\PelveNia\Notification")},
        {"SOFTWARE\Microsoft\Windows\CurrentVersion\Run", Snapshot("SOFTWARE\Microsoft\Windows\CurrentVersion\Run")},
        {"SOFTWARE\PelveNia\CheckForUpdate", Snapshot("SOFTWARE\PelveNia\CheckForUpdate")}}

    Public Sub New()
        ' No running service is touched: the ServiceController stand-in reads a lock file of its own.
        Environment.SetEnvironmentVariable("PELVENIA_LOCK", IO.Path.Combine(IO.Path.GetTempPath(), "console-tests.lock"))
        RegWrite("HKLM\SOFTWARE\PelveNia\CheckForUpdate\Enabled", "False")
        ' Every plug-in category needs its tree icon (the installation registers them).
        Using plugins = Registry.LocalMachine.CreateSubKey("Software\PelveNia\Plugins"), icons = Registry.LocalMachine.CreateSubKey("Software\PelveNia\PluginCategoryIcon")
            For Each category As String In plugins.GetSubKeyNames()
                icons.SetValue(category, IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Checks", "CategoryIcons", "blank.png"))
            Next
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Ui.Run(Sub()
                   For Each f As Form In Forms
                       f.Dispose()
                   Next
                   Ui.SetMember(MainModule, "form1", Nothing)
               End Sub)
        clsFeatureLockUnlock.HMVersion = clsLiceance.Version.Free
        For Each path In Saved
            Using key = Registry.LocalMachine.CreateSubKey(path.Key)
                For Each name As String In key.GetValueNames()
                    If Not path.Value.ContainsKey(name) Then key.DeleteValue(name)
                Next
                For Each value In path.Value
                    key.SetValue(value.Key, value.Value)
                Next
            End Using
        Next
        Using key = Registry.LocalMachine.CreateSubKey("SOFTWARE\PelveNia\AddOn\ImportConfiguration")
            If SavedConfigServer Is Nothing Then key.DeleteValue("ConfigServer", False) Else key.SetValue("ConfigServer", SavedConfigServer)
        End Using
    End Sub

    Private Shared Function Snapshot(path As String) As Dictionary(Of String, Object)
        Using key = Registry.LocalMachine.CreateSubKey(path)
            Return key.GetValueNames().ToDictionary(Function(n) n, Function(n) key.GetValue(n))
        End Using
    End Function

    ' Settings are written as the console writes them (WScript.Shell, stubs/COM).
    Private Shared Sub RegWrite(name As String, value As String)
        CreateObject("WScript.Shell").RegWrite(name, value, "REG_SZ")
    End Sub

    Private Shared Function WaitFor(condition As Func(Of Boolean)) As Boolean
        For i As Integer = 1 To 100
            Try
                If condition() Then Return True
            Catch ex As IO.IOException ' the peer has not written its file yet
            End Try
            Threading.Thread.Sleep(100)
        Next
        Return False
    End Function

    Private Function Open() As [Interface].MainForm
        Dim f As [Interface].MainForm = Nothing
        Ui.Run(Sub()
                   f = New [Interface].MainForm()
                   f.Show()
               End Sub)
        Forms.Add(f)
        Return f
    End Function

    Private Shared Function Ctl(Of T)(f As Form, name As String) As T
        Return CType(Ui.Member(f, name), T)
    End Function

    ''' <summary>Opens the navigator panel that holds the tree (its button below), then picks the node.</summary>
    Private Shared Sub SelectNode(f As Form, tree As String, text As String)
        Dim tv As TreeView = Ctl(Of TreeView)(f, tree)
        Dim panel As Control = tv.Parent.Parent
        If Not panel.Visible Then panel.Parent.Controls.OfType(Of Button)().First(Function(b) b.Text = panel.Text).PerformClick()
        tv.SelectedNode = tv.Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = text)
    End Sub

    Private Shared Function Page(f As Form, index As Integer) As UITabPage
        Return CType(Ui.Member(f, "P"), UITabPage())(index)
    End Function

    Private Shared Function Shown(f As Form) As TabPage
        Return Ctl(Of UITab)(f, "TabControl1").SelectedTab
    End Function

    <Fact>
    Public Sub I1_TraySettingsOpensMainFormOnItsStartupPage()
        Ui.Run(Sub()
                   Dim menu As ContextMenu = CType(Ui.Member(MainModule, "cntMenu"), ContextMenu)
                   Assert.True(CType(Ui.Member(MainModule, "nfiIcon"), NotifyIcon).Visible)
                   Assert.Equal({"Start", "Stop", "-", "&Settings", "-", "New &Trouble Ticket", "-", "&Exit"}, menu.MenuItems.Cast(Of MenuItem)().Select(Function(m) m.Text))
                   menu.MenuItems(3).PerformClick()
                   Dim f As Form = CType(Ui.Member(MainModule, "form1"), Form)
                   Forms.Add(f)
                   Assert.True(f.Visible)
                   Assert.Same(Page(f, 0), Shown(f))
               End Sub)
    End Sub

    <Fact>
    Public Sub I1_NewTroubleTicketInFreeEditionOpensRegistration()
        Dim f = Open()
        Ui.Run(Sub()
                   f.ShowTroubleTicketTab()
                   Assert.Same(Page(f, 18), Shown(f))
                   clsFeatureLockUnlock.HMVersion = clsLiceance.Version.Pro
                   f.ShowTroubleTicketTab()
                   Assert.Same(Page(f, 19), Shown(f))
               End Sub)
    End Sub

    <Fact>
    Public Sub I2_WebServiceTestReachesServerAndStartupOptionIsSavedAndReadBack()
        Dim f = Open()
        Ui.Run(Sub()
                   SelectNode(f, "tvGeneral", "Web Service")
                   Assert.Same(Page(f, 17), Shown(f))
                   Ctl(Of EditBox)(f, "txtServerName").Text = "127.0.0.1"
                   Ctl(Of UIButton)(f, "btnTestWebService").PerformClick()
                   Assert.Equal("Test Connection successfull to web service !!", Ui.LastMessage())

                   Ctl(Of UICheckBox)(f, "StartUPCheckBox").Checked = True
                   Ctl(Of UIButton)(f, "btnWebServiceSaveConfiguration").PerformClick()
               End Sub)
        Assert.NotNull(Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\Run", "PelveNia", Nothing))
        Dim again = Open()
        Ui.Run(Sub() Assert.True(Ctl(Of UICheckBox)(again, "StartUPCheckBox").Checked))
    End Sub

    <Fact>
    Public Sub I2_StartupUpdateCheckShowsTheUpdateServersNewerRelease()
        RegWrite("HKLM\SOFTWARE\PelveNia\CheckForUpdate\Enabled", "True")
        RegWrite("HKLM\SOFTWARE\PelveNia\CheckForUpdate\ProxyAddress", "127.0.0.1")
        RegWrite("HKLM\SOFTWARE\PelveNia\CheckForUpdate\ProxyPort", "3128")
        Dim before As Integer = Ui.Messages.Count
        Dim shown As New List(Of [Interface].VersionInfo)
        Open() ' Timer1 runs the check a second after MainForm_Load
        Assert.True(WaitFor(Function()
                                Ui.Run(Sub() shown = Application.OpenForms.OfType(Of [Interface].VersionInfo)().ToList())
                                Return shown.Count > 0
                            End Function))
        Forms.AddRange(shown)
        Ui.Run(Sub()
                   Dim info = Assert.Single(shown)
                   Assert.Equal("A new version is available: 1.0", Ctl(Of Label)(info, "Version").Text)
                   Assert.Equal("Release 1.0" & vbCrLf & "First release.", Ctl(Of TextBox)(info, "TextBox1").Text)
                   Assert.Equal("http://updates.example/download/", Ctl(Of LinkLabel)(info, "LinkLabel1").Text)
               End Sub)
        Assert.Equal(before, Ui.Messages.Count)
    End Sub
    <Fact>
    Public Sub I3_EmailTestButtonSendsThroughTheSmtpServer()
        Dim f = Open()
        Dim receiver As String = "console-" & Guid.NewGuid().ToString("N") & "@localhost"
        Ui.Run(Sub()
                   SelectNode(f, "tvNotification", "E-Mail")
                   Assert.Same(Page(f, 5), Shown(f))
                   Ctl(Of EditBox)(f, "TxtSMTPServer").Text = "127.0.0.1"
                   Ctl(Of EditBox)(f, "TxtTo").Text = receiver
                   Ctl(Of UIButton)(f, "Button1").PerformClick()
                   Assert.Equal("E-Mail Notification Test Completed Succesfully !", Ui.LastMessage())
               End Sub)
        Assert.True(WaitFor(Function() IO.File.ReadAllText("/var/lib/pelvenia-smtp/mail/mailbox").Contains(receiver)))
    End Sub

    <Fact>
    Public Sub I3_SmsTestButtonSendsThroughTheGatewayBehindTheProxy()
        RegWrite("HKLM\SOFTWARE\PelveNia\CheckForUpdate\ProxyAddress", "127.0.0.1")
        RegWrite("HKLM\SOFTWARE\PelveNia\CheckForUpdate\ProxyPort", "3128")
        Dim receiver As String = "39" & (Now.Ticks Mod 100000000).ToString("00000000")
        Dim f = Open()
        Ui.Run(Sub()
                   SelectNode(f, "tvNotification", "SMS")
                   Assert.Same(Page(f, 1), Shown(f))
                   Ctl(Of EditBox)(f, "SMSNotificationUserName").Text = "pelvenia"
                   Ctl(Of EditBox)(f, "SMSNotificationPassword").Text = "wrong"
                   Ctl(Of EditBox)(f, "SMSNotificationAPIID").Text = "3141592"
                   Ctl(Of EditBox)(f, "SMSNotificationReceiver").Text = receiver
                   Ctl(Of UIButton)(f, "Button3").PerformClick()
                   Assert.Equal("SMS Notification Test Failed !" & vbCrLf & "Authentication failed", Ui.LastMessage())
                   Ctl(Of EditBox)(f, "SMSNotificationPassword").Text = "sms-secret"
                   Ctl(Of UIButton)(f, "Button3").PerformClick()
                   Assert.Equal("SMS Notification Test Completed Succesfully !", Ui.LastMessage())
               End Sub)
        Assert.Contains(receiver, IO.File.ReadAllText("/var/lib/pelvenia-outside/sms-messages.txt"))
    End Sub

    <Fact>
    Public Sub I3_NetSendTestButtonRunsTheNetCommand()
        Dim receiver As String = "host" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Dim f = Open()
        Ui.Run(Sub()
                   SelectNode(f, "tvNotification", "NET SEND")
                   Assert.Same(Page(f, 4), Shown(f))
                   Ctl(Of EditBox)(f, "TextBox4").Text = receiver
                   Ctl(Of UIButton)(f, "Button2").PerformClick()
                   Assert.Equal("NETSEND Notification Test Completed Succesfully !", Ui.LastMessage())
               End Sub)
        Assert.True(WaitFor(Function() IO.File.ReadAllText("/var/lib/pelvenia-outside/netsend-messages.txt").Contains(receiver)))
    End Sub

    <Fact>
    Public Sub I3_EnabledEmailWithoutSmtpServerIsRefusedBeforeSending()
        Dim f = Open()
        Ui.Run(Sub()
                   SelectNode(f, "tvNotification", "E-Mail")
                   Ctl(Of UICheckBox)(f, "EMailNotificationEnabled").Checked = True
                   Ctl(Of EditBox)(f, "TxtSMTPServer").Text = " "
                   Ctl(Of UIButton)(f, "Button1").PerformClick()
                   Assert.Equal("Please enter the SMTP server for E-Mail notification !!", Ui.LastMessage())
               End Sub)
    End Sub

    <Fact>
    Public Sub I3_OnlyRuleThreeTakesTheTimeoutAndTheRulesAreSavedWhenTheFormCloses()
        Dim f = Open()
        Ui.Run(Sub()
                   SelectNode(f, "tvGeneral", "Notification Rules")
                   Assert.Same(Page(f, 7), Shown(f))
                   Ctl(Of UIRadioButton)(f, "RadioButton44").Checked = True
                   Assert.False(Ctl(Of UIComboBox)(f, "ComboBox1").Enabled)
                   Ctl(Of UIRadioButton)(f, "RadioButton45").Checked = True
                   Assert.True(Ctl(Of UIComboBox)(f, "ComboBox1").Enabled)
                   Ctl(Of UIComboBox)(f, "ComboBox1").Text = "6 Hour"
                   f.Close() ' "Do you want to save configuration ?" is answered Yes
               End Sub)
        Dim again = Open()
        Ui.Run(Sub()
                   Assert.True(Ctl(Of UIRadioButton)(again, "RadioButton45").Checked)
                   Assert.Equal("6 Hour", Ctl(Of UIComboBox)(again, "ComboBox1").Text)
               End Sub)
    End Sub

    <Fact>
    Public Sub I3_ScriptIsLockedInFreeAndItsTestRunsTheScriptInPro()
        Dim dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "console-tests-" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(dir)
        Dim script As String = IO.Path.Combine(dir, "notify.sh")
        IO.File.WriteAllText(script, "#!/bin/sh" & vbLf & "echo ""$1|$2"" > " & dir & "/out" & vbLf)
        Process.Start("chmod", "+x " & script).WaitForExit()
        Dim f = Open()
        Ui.Run(Sub()
                   SelectNode(f, "tvNotification", "Script")
                   Assert.Same(Page(f, 20), Shown(f))
                   clsFeatureLockUnlock.HMVersion = clsLiceance.Version.Pro
                   SelectNode(f, "tvNotification", "E-Mail")
                   SelectNode(f, "tvNotification", "Script")
                   Assert.Same(Page(f, 3), Shown(f))
                   Ctl(Of EditBox)(f, "ScriptNotificationPath").Text = script
                   Ctl(Of EditBox)(f, "ScriptNotificationArguments").Text = "%S %M"
                   Ctl(Of UIButton)(f, "TestScriptNotification").PerformClick()
                   Assert.Equal("Script Notification Test Completed Succesfully !", Ui.LastMessage())
               End Sub)
        Assert.StartsWith("PelveNia Notification|Test message generated at: ", IO.File.ReadAllText(dir & "/out"))
    End Sub

    <Fact>
    Public Sub I4_CheckNowShowsThePluginStatusAndItsNotificationsGoThroughTheConsole()
        Dim dll As String = IO.Path.GetFullPath(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../../012_HMPlugin/src/bin/Debug/net48/CheckNetwork.dll"))
        Dim log As String = IO.Path.GetTempFileName()
        Using key = Registry.LocalMachine.CreateSubKey("Software\PelveNia\Plugins\ConsoleTests")
            key.SetValue("CheckNetwork", dll)
        End Using
        RegWrite("HKLM\SOFTWARE\PelveNia\Notification\NotificationRule", "1")
        RegWrite("HKLM\SOFTWARE\PelveNia\Notification\NotificationTimeOut", "3 Hour")
        RegWrite("HKLM\SOFTWARE\PelveNia\Notification\LoggingFile", log)
        Try
            RegWrite("HKLM\Software\PelveNia\PluginCategoryIcon\consoletests", IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Checks", "CategoryIcons", "blank.png"))
            Dim f = Open()
            Ui.Run(Sub()
                       SelectNode(f, "tvPlugin", "consoletests Plugins")
                       Dim tv As TreeView = Ctl(Of TreeView)(f, "tvPlugin")
                       Dim category As TreeNode = tv.SelectedNode
                       Assert.Same(Page(f, 12), Shown(f))
                       tv.SelectedNode = category.Nodes(0)
                       Assert.Same(Page(f, 8), Shown(f))
                       Assert.Equal("CheckNetwork", Ctl(Of UIGroupBox)(f, "GroupBox2").Text)
                       Ctl(Of UIButton)(f, "Button6").PerformClick()
                       Assert.NotEqual("", Ctl(Of EditBox)(f, "lblCheckDetails").Text)
                       Assert.Equal(Now.Date, CDate(Ctl(Of Label)(f, "Label6").Text).Date)
                       ' A plug-in notifies through the entry assembly's module, as in the service.
                       Reflection.Assembly.GetEntryAssembly().GetType("Interface.ProcessNotification").GetMethod("ProcessNotificationEngine").Invoke(Nothing, New Object() {"host", "CheckNetwork", 2, 0, Now, "network down", False})
                   End Sub)
            Assert.Contains("host - CheckNetwork: CRITICAL", IO.File.ReadAllText(log))
        Finally
            Registry.LocalMachine.DeleteSubKeyTree("Software\PelveNia\Plugins\ConsoleTests", False)
        End Try
    End Sub

    <Fact>
    Public Sub I5_ExportThenImportRestoresTheSettings()
        Dim file As String = IO.Path.GetTempFileName()
        Dim f = Open()
        Ui.Run(Sub()
                   SelectNode(f, "tvGeneral", "Import/Export")
                   Assert.Same(Page(f, 6), Shown(f))
                   Ctl(Of EditBox)(f, "TxtFromName").Text = "Exported sender"
                   Ui.CallMember(f, "GET_EMailNotificationValues")
                   Ctl(Of UICheckBox)(f, "ImpExp5").Checked = True
                   Ui.CallMember(f, "Export", file) ' Execute in Export asks SaveFileDialog2 for this name
                   Ctl(Of EditBox)(f, "TxtFromName").Text = "Changed sender"
                   Ui.CallMember(f, "GET_EMailNotificationValues")

                   Ui.SetMember(f, "ImportFile", file)
                   Ctl(Of UIRadioButton)(f, "RadioButton2").Checked = True ' ticks what the file holds
                   Assert.True(Ctl(Of UICheckBox)(f, "ImpExp5").Checked)
                   Assert.False(Ctl(Of UICheckBox)(f, "ImpExp2").Checked)
                   Ctl(Of UIButton)(f, "Button9").PerformClick()
                   Assert.Equal("Import complete", Ui.LastMessage())
                   Assert.Equal("Exported sender", Ctl(Of EditBox)(f, "TxtFromName").Text)
               End Sub)
        Assert.Equal("Exported sender", Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\PelveNia\Notification", "SMTPSenderName", Nothing))
    End Sub

    <Fact>
    Public Sub I7_RegistrationIsRefusedAndTheEditionStaysFree()
        Dim f = Open()
        Ui.Run(Sub()
                   SelectNode(f, "tvGeneral", "Registration")
                   Assert.Same(Page(f, 18), Shown(f))
                   Assert.False(Ctl(Of UIButton)(f, "btnRegistrationSubmit").Enabled)
                   Ctl(Of UIButton)(f, "btnIAgree").PerformClick()
                   Ctl(Of EditBox)(f, "txtRegistrationCompanyName").Text = "Company"
                   Ctl(Of EditBox)(f, "txtRegistrationEmail").Text = "admin@localhost"
                   Ctl(Of EditBox)(f, "txtRegistrationKey1").Text = "KEY1"
                   Ctl(Of EditBox)(f, "txtRegistrationKey2").Text = "KEY2"
                   Dim before As Integer = Ui.Messages.Count
                   Ctl(Of UIButton)(f, "btnRegistrationSubmit").PerformClick()
                   Assert.True(Ui.Messages.Count > before)
                   Assert.DoesNotContain("Thank you for registring with PelveNia !!", Ui.Messages.Skip(before))
                   Assert.False(clsFeatureLockUnlock.CheckFeature("SCRIPT"))
               End Sub)
    End Sub

    <Fact>
    Public Sub I8_AddOnsAreLockedInFreeAndTheVncPageStartsAndStopsTheServerInPro()
        Dim f = Open()
        Ui.Run(Sub()
                   SelectNode(f, "tvAddOn", "VNC")
                   Assert.Same(Page(f, 20), Shown(f))
                   clsFeatureLockUnlock.HMVersion = clsLiceance.Version.Pro
                   SelectNode(f, "tvAddOn", "Asset MGMT")
                   SelectNode(f, "tvAddOn", "VNC")
                   Assert.Same(Page(f, 10), Shown(f))
                   Ctl(Of EditBox)(f, "txtVNCPassword").Text = "console"
                   Ctl(Of UIButton)(f, "btnStartVNCServer").PerformClick()
                   Assert.Equal("VNC Server started successfully !!", Ui.LastMessage())
                   Dim pid As Integer = CInt(IO.File.ReadAllText(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "vnc.pid")))
                   Assert.Equal("x11vnc", Process.GetProcessById(pid).ProcessName)
                   Ctl(Of UIButton)(f, "btnStopVNCServer").PerformClick()
                   Assert.Equal("VNC Server stopped successfully !!", Ui.LastMessage())
                   Assert.False(IO.Directory.Exists("/proc/" & pid))
               End Sub)
    End Sub

    ' The site on 127.0.0.1 with its database (Site.Db), and the console set to use it, as the service is.
    Private Shared Sub UseSite()
        Dim ready As String = Site.Db
        RegWrite("HKLM\SOFTWARE\PelveNia\AddOn\ImportConfiguration\ConfigServer", "127.0.0.1")
    End Sub

    <Fact>
    Public Sub I8_AssetGridShowsTheHardwareTheHostLogged()
        UseSite()
        Dim host As String = clsGeneric.ReadHostName()
        Site.Query("DELETE FROM Hardware WHERE HostName=@p0", host)
        Dim f = Open()
        ' The service's inventory run, sent through the console's Logging.LogAssets.
        Call New AddOn.AssetMgmt.Hardware().CheckHardware()
        Assert.True(WaitFor(Function() Site.Query("SELECT * FROM Hardware WHERE HostName=@p0", host).Rows.Count > 0))
        Ui.Run(Sub()
                   clsFeatureLockUnlock.HMVersion = clsLiceance.Version.Pro
                   Ui.SetMember(f, "IsLiceanceValid", True)
                   SelectNode(f, "tvAddOn", "Asset MGMT")
                   Ctl(Of UITab)(f, "TabControl1").SelectedTab = Page(f, 16)
                   Dim grid = Ctl(Of Janus.Windows.GridEX.GridEX)(f, "dgHardware")
                   Assert.Contains("Processor", grid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells("HWName").Value)))
               End Sub)
    End Sub

    <Fact>
    Public Sub I8_TroubleTicketReachesTheServer()
        UseSite()
        Dim note As String = "console ticket " & Guid.NewGuid().ToString("N")
        Dim f = Open()
        Ui.Run(Sub()
                   clsFeatureLockUnlock.HMVersion = clsLiceance.Version.Pro
                   f.ShowTroubleTicketTab()
                   Ctl(Of EditBox)(f, "txtTroubleTicketNote").Text = note
                   Ctl(Of UIButton)(f, "btnTroubleTicketSend").PerformClick()
                   Assert.Equal("New Trouble Ticket inserted successfully ", Ui.LastMessage())
               End Sub)
        Assert.Equal(1, Site.Query("SELECT ID FROM TroubleTicket WHERE HostName=@p0 AND Note LIKE @p1", clsGeneric.ReadHostName(), note).Rows.Count)
    End Sub
End Class
