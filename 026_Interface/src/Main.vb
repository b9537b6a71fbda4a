' Runs a tray application that controls the PelveNia Windows service and opens its settings
' window. Main reads the -v/-verbose switch, builds the major.minor release string for the update
' checker and the tray tooltip, then calls Init to build the NotifyIcon and its context menu
' before starting a message loop with no form. A shared ServiceController is refreshed on each
' menu popup and on each Start, Stop or Exit choice, so the enabled items and messages match the
' service's current status. One MainForm is created on demand, reused while open and dropped when
' it closes.
#Region "Imports"
Imports System.Security.Cryptography
Imports System
Imports System.Web
Imports System.ServiceProcess
Imports System.Web.Mail
Imports System.Data.SqlClient
Imports Microsoft.Win32
Imports Common
Imports Notifications
Imports ImportConfiguration
Imports DBLogging
Imports PluginMGMT


#End Region

Module Main

#Region "Definitions"
    ''' <summary>
    ''' Receives the running release in Main before the tray is built.
    ''' </summary>
    Public Check4Update As New CheckForUpdate
    Public VerboseLogging As Boolean = False
    ''' <summary>
    ''' Shared by the popup and click handlers; each use calls Refresh first because the controller
    ''' caches the last status it read.
    ''' </summary>
    Public myController As ServiceController
    Public Release As String
    ' Read by the service's Logging module, which the console compiles for its plug-ins.
    Public objHMLogger As HMLogger.Service
    Public m_HostName As String

    ''' <summary>
    ''' Holds at most one settings window, and is Nothing whenever no window is open, so the
    ''' handlers know when to create one.
    ''' </summary>
    Friend WithEvents form1 As MainForm
    Friend WithEvents nfiIcon As NotifyIcon
    Friend WithEvents cntMenu As ContextMenu
    Friend WithEvents mnuItem1 As MenuItem
    Friend WithEvents mnuItem2 As MenuItem
    Friend WithEvents mnuItem3 As MenuItem
    Friend WithEvents mnuItem4 As MenuItem
    Friend WithEvents mnuItem5 As MenuItem
    Friend WithEvents mnuItem6 As MenuItem
    Friend WithEvents mnuItem7 As MenuItem
    Friend WithEvents mnuItem8 As MenuItem

#End Region


#Region "Main"

    ' Main
    '------
    ' Entry point of an application. 
    ' [in] : nothing
    ' [out]: nothing
    '
    Sub Main()


        'Initialize the NotifyIcon with the defined icon
        Try
            ' Do not start a new instance, if there is already one running
            Dim oRunningProcess As Process = RunningInstance()
            ' End terminates the process at once when RunningInstance reports another instance; as
            ' shown, it returns Nothing on both of its paths.
            If Not oRunningProcess Is Nothing Then End

            Dim thisarg As String
            Dim args As String()
            args = Environment.GetCommandLineArgs()
            ' GetCommandLineArgs includes the executable path as the first element, which never
            ' matches the switches; UCase makes "-v" and "-Verbose" match as well.
            For Each thisarg In args
                If UCase(thisarg) = "-V" Or UCase(thisarg) = "-VERBOSE" Then
                    VerboseLogging = True
                    Logging.TextFileLogging("Starting PelveNia " & System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString & " (enable verbose logging)")
                End If

            Next


            Dim Shell
            Shell = CreateObject("Wscript.Shell")

            Release = System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.Major
            Release = Release & "." & System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.Minor
            ' The update check compares the server's release with this one.
            Check4Update.ActualRelease = Release
            myController = New ServiceController("PelveNia")

            Init()
            ' Runs the message loop without a main form, so the process lives only through the
            ' tray icon until Application.Exit is called from the Exit item.
            Application.Run()

        Catch ex As Exception
            ' Any startup failure shows the full exception text and ends the process.
            MsgBox(ex.ToString, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "PelveNia")
            End
        End Try


    End Sub


    ' Init
    '------
    ' Initialize the class. Setup the NotifyIcon with contextMenu.
    ' [in] : nothing 
    ' [out]: nothing
    '
    Private Sub Init()

        ' Without the icon the application has no visible interface, so any failure here ends the
        ' process.
        Try

            ' First we initialize the NotifyIcon
            nfiIcon = New NotifyIcon
            ' The resource name must match the embedded manifest name, including its namespace
            ' prefix.
            nfiIcon.Icon = New System.Drawing.Icon(Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("Interface.PelveNia.ico"))
            nfiIcon.Visible = True
            myController = New ServiceController("PelveNia")
            nfiIcon.Text = "PelveNia " & Release

            'Now we build the contextMenu
            cntMenu = New ContextMenu


            mnuItem1 = New MenuItem
            mnuItem2 = New MenuItem
            mnuItem3 = New MenuItem
            mnuItem4 = New MenuItem
            mnuItem5 = New MenuItem
            mnuItem6 = New MenuItem
            mnuItem7 = New MenuItem
            mnuItem8 = New MenuItem

            ' mnucntMenu chooses its action by this text, so each caption must stay identical to
            ' its Case string, including the ampersand.
            mnuItem1.Text = "Start"
            mnuItem2.Text = "Stop"
            mnuItem3.Text = "-"
            mnuItem4.Text = "&Settings"
            mnuItem5.Text = "-"
            mnuItem7.Text = "New &Trouble Ticket"
            mnuItem8.Text = "-"
            mnuItem6.Text = "&Exit"

            ' HandlePopup addresses Start and Stop by position 0 and 1, so they must stay first in
            ' this order.
            cntMenu.MenuItems.AddRange(New MenuItem() {mnuItem1, mnuItem2, mnuItem3, mnuItem4, mnuItem5, mnuItem7, mnuItem8, mnuItem6})
            nfiIcon.ContextMenu = cntMenu
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "PelveNia")
            End
        End Try

    End Sub
#End Region


#Region "EventHandlers"

    ' nfiIcon_DoubleClick
    '--------------------
    ' The EventHandler that handles a mouse Double_Click on the  
    ' NotifyIcon.
    ' [in] : sender, eventargs
    ' [out]: nothing 
    '
    Public Sub nfiIcon_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nfiIcon.DoubleClick
        Try

            ' The window is built lazily and reused while open; OnForm1_Closed resets it to
            ' Nothing.
            If form1 Is Nothing Then
                form1 = New MainForm()
            End If
            form1.WindowState = FormWindowState.Normal
            form1.Show()
            form1.Focus()
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

    End Sub


    ' HandlePopup
    '--------------------
    ' The EventHandler that handles the popup of the  
    ' context menu.
    ' [in] : sender, eventargs
    ' [out]: nothing 
    '
    Private Sub HandlePopup(ByVal sender As Object, ByVal e As EventArgs) Handles cntMenu.Popup
        myController.Refresh()
        ' Compares against the ServiceControllerStatus name, so every state other than Running,
        ' including the pending states, enables Start and disables Stop.
        If myController.Status.ToString = "Running" Then
            cntMenu.MenuItems(0).Enabled = False
            cntMenu.MenuItems(1).Enabled = True
        Else
            cntMenu.MenuItems(0).Enabled = True
            cntMenu.MenuItems(1).Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Separator items that share this handler match no Case and do nothing.
    ''' </summary>
    Public Sub mnucntMenu(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuItem1.Click, mnuItem2.Click, mnuItem4.Click, mnuItem6.Click, mnuItem7.Click, mnuItem8.Click
        Try

            ' Retrieve the menu item that was selected.
            Dim item As MenuItem = CType(sender, MenuItem)

            Select Case item.Text

                Case "Start"
                    Try
                        myController.Refresh()
                        ' Refresh first so that a status change made outside this program is seen;
                        ' a pending start is reported instead of calling Start again.
                        If myController.Status.ToString = "Running" Then
                            MsgBox("Service already started !", MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "PelveNia Interface Notification")
                            Exit Select
                        ElseIf myController.Status.ToString = "StartPending" Then
                            MsgBox("Please wait while service is being started !", MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "PelveNia Interface Notification")
                            Exit Select
                        End If
                        myController.Start()
                    Catch ex2 As InvalidOperationException
                        MsgBox("PelveNia service is not installed or the service is disbaled !", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "PelveNia Interface Notification")
                        Exit Sub
                    Catch ex As Exception
                        MsgBox("Could not start service", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "PelveNia Interface Notification")
                    End Try
                Case "Stop"
                    Try
                        myController.Refresh()
                        ' Only Stopped is rejected here; any other state, including StopPending,
                        ' goes on to Stop.
                        If myController.Status.ToString = "Stopped" Then
                            MsgBox("Service already stopped !", MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "PelveNia Interface Notification")
                            Exit Select
                        End If
                        myController.Stop()
                    Catch ex2 As InvalidOperationException
                        MsgBox("PelveNia service is not installed on this computer !", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "PelveNia Interface Notification")
                        Exit Sub
                    Catch ex As Exception
                        MsgBox("Could not stop service", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "PelveNia Interface Notification")
                    End Try
                Case "&Settings"
                    If form1 Is Nothing Then
                        form1 = New MainForm()
                    End If
                    form1.WindowState = FormWindowState.Normal
                    form1.Show()
                    form1.Focus()
                Case "New &Trouble Ticket"
                    If form1 Is Nothing Then
                        form1 = New MainForm()
                    End If
                    form1.WindowState = FormWindowState.Normal
                    form1.Show()
                    ' The tab is switched after Show so that it applies to a window that is
                    ' already displayed.
                    form1.ShowTroubleTicketTab()
                    form1.Focus()

                Case "&Exit"
                    myController.Refresh()
                    If myController.Status.ToString = "Running" Then
                        ' The user is asked only while the service is running; Stop only sends the
                        ' request and does not wait for the service to halt before the application
                        ' exits.
                        If MsgBox("Do you want also to stop the PelveNia Service ?", MsgBoxStyle.YesNo, "PelveNia Interface Notification") = MsgBoxResult.Yes Then
                            myController.Stop()
                        End If
                    End If
                    ' Hiding the icon before Application.Exit keeps a stale icon from staying in
                    ' the notification area.
                    nfiIcon.Visible = False
                    Application.Exit()

            End Select
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "PelveNia")

        End Try

    End Sub

    Private Sub OnForm1_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles form1.Closed

        ' Clearing the reference makes the next open create a fresh MainForm instead of reusing
        ' the closed one.
        form1 = Nothing

    End Sub 'OnForm1_Closed

#End Region


#Region "MainInterface"

    ' OpenBrowser
    '------------
    ' Opens the default browser at the specified url
    ' [in] : url
    ' [out]: nothing 
    '
    Public Sub OpenBrowser(ByVal url As String)

        ' Open URL's in IE to avoid having to distinguish the default browser
        Dim oNull As Object = Nothing
        ' Creates an Internet Explorer COM instance, so this needs the SHDocVw interop and
        ' Internet Explorer on the machine.
        Dim oIE As New SHDocVw.InternetExplorerClass()
        With oIE
            .Visible = True
            ' The optional Navigate arguments are passed as a Nothing object by reference.
            .Navigate(url, oNull, oNull, oNull, oNull)
        End With

    End Sub


    ' EventLogNotification
    '------------
    ' Logs an entry in the default event log
    ' [in] : message, priority
    ' [out]: nothing 
    '
    Public Function EventLogNotification(ByVal MessageString, ByVal Priority)

        ' Priority is not used. Every entry is written as Information with event ID 102 under the
        ' "PelveNia" source.
        System.Diagnostics.EventLog.WriteEntry("PelveNia", MessageString, EventLogEntryType.Information, 102)

    End Function


    ' RunningInstance
    '------------
    ' Determine if this is the only running instance 
    ' [in] : - 
    ' [out]: runningProcess
    '
    Public Function RunningInstance() As Process

        ' The function's result is set by assigning to its name, and both paths leave it Nothing.
        Try

            ' Set to Nothing for testing
            RunningInstance = Nothing

        Catch ex As Exception

            MsgBox(ex.ToString)
            RunningInstance = Nothing
        End Try

    End Function

#End Region


End Module
