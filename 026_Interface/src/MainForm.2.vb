' Loads, validates and tests the main form's notification settings for the general rules, E-Mail,
' SMS, NET SEND and Script pages. Each notifier is a form-level object made when the form is
' built. Its SET_ routine fills the controls from that object, and its GET_ routine checks the
' controls and writes them back into the same object. Each test button runs the matching GET_
' first and calls the notifier's Notify only if it passes, so a test sends with what is on screen.
' Check-box and radio handlers switch dependent fields on and off.
Imports System.Data.OleDb
Imports System.Drawing
Imports System.Environment
Imports Notifications
Imports DBLogging
Imports PluginMGMT
Imports PelveNia.Common

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region " Variables "
    #Region " NetServices Library BUGs "
    #End Region

#Region " Environment Variables"
    ''' <summary>
    ''' WithEvents lets Handles clauses in this class subscribe to the plug-in engine's events. Like
    ''' the fields below, it is created by its initializer when the form is constructed.
    ''' </summary>
    Private WithEvents PluginMgmtObj As New PluginMGMT.PluginEngine
    ''' <summary>
    ''' Holds the general rule, time-out and log file, shared between SET_NotificationRulesValues
    ''' and GET_NotificationRulesValues.
    ''' </summary>
    Private NotifProcEngObj As New Notifications.NotifClasses.ProcessEngine
    Private EmailNotifObj As New Notifications.NotifClasses.EMail
    Private SMSNotifObj As New Notifications.NotifClasses.SMS
    Private NETSENDNotifObj As New Notifications.NotifClasses.NETSEND
    Private ScriptNotifObj As New Notifications.NotifClasses.Script
    Private ImportConfigurationsObj As New AddOn.ImportConfiguration
    Private AssetMgmtObj As New AddOn.AssetMgmt
    Dim cVNC As New PelveNia.Common.clsVNC
    Private NeedSaving As Boolean = False

    Private RunAfterCheck As Boolean = False

    Private bLoading As Boolean = True
    Private IsLiceanceValid As Boolean = False


#End Region

#End Region

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' In VB, field initializers run right after MyBase.New, so the notifier objects exist before
    ''' InitializeComponent builds the controls that later read them.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The component list is released only on an explicit Dispose (disposing True). A finalizer
        ' call skips it, but MyBase.Dispose runs in both cases.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer

#End Region

#Region " Tab 6. Notifications "
    #Region " 1. General "

    ' Each SET_ fills its page from the notifier, read from the saved settings (or the defaults
    ' when none are saved). Each GET_ copies the page back into the notifier and returns False,
    ' with the field focused, when an enabled notifier lacks the value its Notify needs.
    Private Sub SET_NotificationRulesValues()
        If NotifProcEngObj.ReadParameters() = False Then
            NotifProcEngObj.LoadDefaultParameters()
        End If

        ' Any Rule other than 1 or 2 selects the third option. For example, a stored Rule of 0 or
        ' 7 shows RadioButton45, and GET_NotificationRulesValues then saves it back as 3.
        Select Case NotifProcEngObj.Rule
            Case 1
                RadioButton43.Checked = True
            Case 2
                RadioButton44.Checked = True
            Case Else
                RadioButton45.Checked = True
        End Select

        ' The time-out goes in as text, so a stored value that is not one of the list's items
        ' still shows.
        ComboBox1.Text = NotifProcEngObj.TimeOut
        LogFileNotification.Text = NotifProcEngObj.LoggingFile
    End Sub

    Private Function GET_NotificationRulesValues() As Boolean
        ' These are independent Ifs. Grouped radio buttons allow at most one to be checked, and if
        ' none is, Rule keeps its earlier value.
        If RadioButton43.Checked Then NotifProcEngObj.Rule = 1
        If RadioButton44.Checked Then NotifProcEngObj.Rule = 2
        If RadioButton45.Checked Then NotifProcEngObj.Rule = 3

        ' The time-out is copied even when rule 3 is off and the list is disabled, so the last
        ' entry is kept.
        NotifProcEngObj.TimeOut = ComboBox1.Text
        NotifProcEngObj.LoggingFile = LogFileNotification.Text.Trim
        Return True
    End Function

    ''' <summary>
    ''' Each notification node shows its notifier's own icon, as the plug-in nodes do. The nodes
    ''' stand in the designer's order: E-Mail, SMS, NET SEND, Script.
    ''' </summary>
    Private Sub ConfigureNotificationTaskItems()
        ' Icon i is assumed to belong to node i. Each icon is added to the end of smallimageList
        ' and the node points at it through Count - 1. For example, if 5 images are already
        ' present, the E-Mail icon lands at index 5.
        Dim Icons() As Image = {EmailNotifObj.Icon, SMSNotifObj.Icon, NETSENDNotifObj.Icon, ScriptNotifObj.Icon}
        For i As Integer = 0 To tvNotification.Nodes.Count - 1
            smallimageList.Images.Add(Icons(i))
            tvNotification.Nodes(i).ImageIndex = smallimageList.Images.Count - 1
            tvNotification.Nodes(i).SelectedImageIndex = smallimageList.Images.Count - 1
        Next
    End Sub

    ' The time-out list only counts for rule 3 ("or every:").
    Private Sub RadioButton45_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton45.CheckedChanged
        ' The list is enabled only while the third rule is selected. Switching to rule 1 or 2
        ' raises this event with Checked False and disables it.
        ComboBox1.Enabled = RadioButton45.Checked
    End Sub

    Private Sub SelectNotificationLogFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectNotificationLogFile.Click
        ' Cancelling the dialog leaves the current path unchanged.
        If SaveFileDialog1.ShowDialog() = DialogResult.OK Then
            LogFileNotification.Text = SaveFileDialog1.FileName
        End If
    End Sub

    Private Sub SET_EMailNotificationValues()
        ' If no saved settings can be read, defaults are loaded so every field below has a value.
        If Not EmailNotifObj.ReadParameters Then
            EmailNotifObj.LoadDefaultParameters()
        End If

        TxtFrom.Text = EmailNotifObj.SenderAddress
        TxtFromName.Text = EmailNotifObj.SenderName
        TxtTo.Text = EmailNotifObj.ReceiverAddress
        TxtSMTPServer.Text = EmailNotifObj.SMTPServer
        SMTPAuthentication.Checked = EmailNotifObj.SMTPAuthenticated
        SMTPUsername.Text = EmailNotifObj.AuthUsername
        SMTPPassword.Text = EmailNotifObj.AuthPassword
        EMailNotificationEnabled.Checked = EmailNotifObj.Enabled
    End Sub

    Private Function GET_EMailNotificationValues() As Boolean
        ' The server is checked before the receiver, so when both are empty the focus goes to the
        ' server field first. A disabled notifier skips both checks.
        If EMailNotificationEnabled.Checked And TxtSMTPServer.Text.Trim = "" Then
            TxtSMTPServer.Focus()
            ShowMessage("Please enter the SMTP server for E-Mail notification !!", MsgType.Warning)
            Return False
        End If
        If EMailNotificationEnabled.Checked And TxtTo.Text.Trim = "" Then
            TxtTo.Focus()
            ShowMessage("Please enter the receiver address for E-Mail notification !!", MsgType.Warning)
            Return False
        End If

        ' Nothing is written until both checks pass, so a False result leaves EmailNotifObj as it
        ' was.
        EmailNotifObj.Enabled = EMailNotificationEnabled.Checked
        EmailNotifObj.SMTPServer = TxtSMTPServer.Text.Trim
        EmailNotifObj.SMTPAuthenticated = SMTPAuthentication.Checked
        ' With authentication off, the stored username and password are not overwritten and
        ' survive for the next time it is turned on. The password is not trimmed, so leading or
        ' trailing spaces count.
        If EmailNotifObj.SMTPAuthenticated Then
            EmailNotifObj.AuthUsername = SMTPUsername.Text.Trim
            EmailNotifObj.AuthPassword = SMTPPassword.Text
        End If
        EmailNotifObj.ReceiverAddress = TxtTo.Text.Trim
        EmailNotifObj.SenderName = TxtFromName.Text.Trim
        EmailNotifObj.SenderAddress = TxtFrom.Text.Trim
        Return True
    End Function

    Private Sub SMTPAuthentication_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SMTPAuthentication.CheckedChanged
        ' Disabling the fields keeps their text, so turning authentication back on shows the
        ' earlier credentials.
        SMTPUsername.Enabled = SMTPAuthentication.Checked
        SMTPPassword.Enabled = SMTPAuthentication.Checked
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' If validation fails, no test is sent and the focused field shows what is missing.
        If Not GET_EMailNotificationValues() Then Exit Sub
        Button1.Cursor = Cursors.WaitCursor
        ' Notify reports success as a Boolean. The body carries the current time, so each test
        ' message can be told apart.
        If EmailNotifObj.Notify("PelveNia Notification", "Test message generated at: " & Now.ToString) Then
            ShowMessage("E-Mail Notification Test Completed Succesfully !", MsgType.Info)
        Else
            ShowMessage("E-Mail Notification Test Failed !", MsgType.Error)
        End If
        Button1.Cursor = Cursors.Default
    End Sub

    Private Sub SET_NETSENDNotificationValues()
        If NETSENDNotifObj.ReadParameters = False Then
            NETSENDNotifObj.LoadDefaultParameters()
        End If

        TextBox4.Text = NETSENDNotifObj.ReceiverAddress
        NETSENDNotificationEnabled.Checked = NETSENDNotifObj.Enabled
    End Sub

    Private Function GET_NETSENDNotificationValues() As Boolean
        ' An empty receiver blocks the save only while NET SEND is enabled. When it is disabled,
        ' the empty value is stored.
        If NETSENDNotificationEnabled.Checked And TextBox4.Text.Trim = "" Then
            TextBox4.Focus()
            ShowMessage("Please enter the receiver address for NET SEND notification !!", MsgType.Warning)
            Return False
        End If

        NETSENDNotifObj.ReceiverAddress = TextBox4.Text.Trim
        NETSENDNotifObj.Enabled = NETSENDNotificationEnabled.Checked
        Return True
    End Function

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        If Not GET_NETSENDNotificationValues() Then Exit Sub
        ' The test uses the receiver just copied into NETSENDNotifObj, not a value read back from
        ' saved settings.
        If NETSENDNotifObj.Notify("PelveNia Notification", "Test message generated at: " & Now.ToString) Then
            ShowMessage("NETSEND Notification Test Completed Succesfully !", MsgType.Info)
        Else
            ShowMessage("NETSEND Notification Test Failed !", MsgType.Error)
        End If
    End Sub

#End Region

#Region " 2. SMS "

    Private Sub SET_SMSNotificationValues()
        If Not SMSNotifObj.ReadParameters() Then
            SMSNotifObj.LoadDefaultParameters()
        End If

        SMSNotificationEnabled.Checked = SMSNotifObj.Enabled
        SMSNotificationUserName.Text = SMSNotifObj.SMSUsername
        SMSNotificationPassword.Text = SMSNotifObj.SMSPassword
        SMSNotificationAPIID.Text = SMSNotifObj.SMSAPIID
        SMSNotificationReceiver.Text = SMSNotifObj.SMSReceiverNumber
    End Sub

    Private Function GET_SMSNotificationValues() As Boolean
        ' Only the receiver number is required. Username, password and API ID may be empty even
        ' when SMS is enabled.
        If SMSNotificationEnabled.Checked And SMSNotificationReceiver.Text.Trim = "" Then
            SMSNotificationReceiver.Focus()
            ShowMessage("Please enter the receiver number for SMS notification !!", MsgType.Warning)
            Return False
        End If

        SMSNotifObj.Enabled = SMSNotificationEnabled.Checked
        SMSNotifObj.SMSUsername = SMSNotificationUserName.Text.Trim
        ' The password is stored untrimmed, unlike the other SMS fields.
        SMSNotifObj.SMSPassword = SMSNotificationPassword.Text
        SMSNotifObj.SMSAPIID = SMSNotificationAPIID.Text.Trim
        SMSNotifObj.SMSReceiverNumber = SMSNotificationReceiver.Text.Trim
        Return True
    End Function

    ' The gateway answers a failed send with an error code, which Notify throws as its text.
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If Not GET_SMSNotificationValues() Then Exit Sub
        Button3.Cursor = Cursors.WaitCursor
        ' The Finally block restores the cursor even when Notify throws.
        Try
            If SMSNotifObj.Notify("PelveNia Notification", "Test message generated at: " & Now.ToString) Then
                ShowMessage("SMS Notification Test Completed Succesfully !", MsgType.Info)
            Else
                ShowMessage("SMS Notification Test Failed !", MsgType.Error)
            End If
        Catch ex As Exception
            ' The gateway's error text is preferred when present. For example, if SMSErrorMessage
            ' is empty, the exception's own message is shown after the failure line instead.
            ShowMessage("SMS Notification Test Failed !" & vbCrLf & IIf(SMSNotifObj.SMSErrorMessage <> "", SMSNotifObj.SMSErrorMessage, ex.Message), MsgType.Error)
        Finally
            Button3.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub btnRegisterToClickatell_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRegisterToClickatell.Click
        Main.OpenBrowser("http://www.clickatell.com")
    End Sub

#End Region

#Region " 3. Database Logging "

#End Region

#Region " 4. Script "

    ''' <summary>
    ''' Same load-or-default pattern as the other pages, filling path, arguments and the enabled
    ''' flag.
    ''' </summary>
    Private Sub SET_ScriptNotificationValues()
        If Not ScriptNotifObj.ReadParameters() Then
            ScriptNotifObj.LoadDefaultParameters()
        End If

        ScriptNotificationPath.Text = ScriptNotifObj.ScriptPath
        ScriptNotificationArguments.Text = ScriptNotifObj.ScriptArguments
        ScriptNotificationEnabled.Checked = ScriptNotifObj.Enabled
    End Sub

    Private Function GET_ScriptNotificationValues() As Boolean
        ' A path is required only while Script notification is enabled. Arguments may always be
        ' empty.
        If ScriptNotificationEnabled.Checked And ScriptNotificationPath.Text.Trim = "" Then
            ScriptNotificationPath.Focus()
            ShowMessage("Please enter the script path for Script notification !!", MsgType.Warning)
            Return False
        End If

        ' Path and arguments are trimmed before storing, so surrounding spaces typed in either box
        ' are dropped.
        ScriptNotifObj.ScriptPath = ScriptNotificationPath.Text.Trim
        ScriptNotifObj.ScriptArguments = ScriptNotificationArguments.Text.Trim
        ScriptNotifObj.Enabled = ScriptNotificationEnabled.Checked
        Return True
    End Function

    Private Sub TestScriptNotification_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TestScriptNotification.Click
        If Not GET_ScriptNotificationValues() Then Exit Sub
        ' The test passes the same subject and time-stamped body as the other notifiers, using the
        ' path and arguments just copied in.
        If ScriptNotifObj.Notify("PelveNia Notification", "Test message generated at: " & Now.ToString) Then
            ShowMessage("Script Notification Test Completed Succesfully !", MsgType.Info)
        Else
            ShowMessage("Script Notification Test Failed !", MsgType.Error)
        End If
    End Sub

#End Region

#End Region

End Class
