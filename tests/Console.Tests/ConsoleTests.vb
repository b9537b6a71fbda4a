Imports Microsoft.Win32
Imports Janus.Windows.EditControls
Imports Janus.Windows.GridEX.EditControls
Imports Janus.Windows.UI.Tab
Imports PelveNia.Common

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' The console (026): its tray menu through Main (I1) and MainForm's pages (I2-I8), on display :99.
' The licence is refused here (Free edition); tests of locked jobs set the edition themselves.
Public Class ConsoleTests
    Implements IDisposable

    Private Shared ReadOnly MainModule As Type = GetType([Interface].MainForm).Assembly.GetType("Interface.Main")
    Private ReadOnly Forms As New List(Of Form)
    Private ReadOnly SavedConfigServer As Object = Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\PelveNia\AddOn\ImportConfiguration", "ConfigServer", Nothing)

    Public Sub New()
        ' No running service is touched: the ServiceController stand-in reads a lock file of its own.
        Environment.SetEnvironmentVariable("PELVENIA_LOCK", IO.Path.Combine(IO.Path.GetTempPath(), "console-tests.lock"))
        Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\PelveNia\CheckForUpdate", "Enabled", "False")
        ' Every plug-in category needs its tree icon (the installation registers them).
        Using plugins = Registry.LocalMachine.CreateSubKey("Software\PelveNia\Plugins"), icons = Registry.LocalMachine.CreateSubKey("Software\PelveNia\PluginCategoryIcon")
            For Each category As String In plugins.GetSubKeyNames()
                icons.SetValue(category, "blank.png")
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
        If SavedConfigServer IsNot Nothing Then Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\PelveNia\AddOn\ImportConfiguration", "ConfigServer", SavedConfigServer)
    End Sub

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

    Private Shared Sub SelectNode(f As Form, tree As String, text As String)
        Dim tv As TreeView = Ctl(Of TreeView)(f, tree)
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
        Try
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
        Finally
            Using run = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Run", True)
                run?.DeleteValue("PelveNia", False)
            End Using
        End Try
    End Sub
End Class
