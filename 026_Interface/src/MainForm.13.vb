' Backs the settings form's feature pages. Tree selections pass a feature check and then choose
' tab pages through ShowHideTabPages; an unregistered feature shows the FeatureCheck page instead.
' The SET_ routines copy values from the VNC, import-configuration and asset-management objects
' into controls. The GET_ routines validate the controls and copy them back, returning False with
' focus on the bad box. VNC actions report failures through cVNC.ErrorMessage, which is cleared
' after it is shown. The shared bLoading flag stops the hardware and software grids from loading
' while the tree handler changes pages.
Imports PelveNia.Common
Imports AddOn
Imports System.ServiceProcess.ServiceController
Imports System.ServiceProcess.ServiceBase
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

#Region "Message box structure"

    ''' <summary>
    ''' Severity chosen by callers of ShowMessage, which turns each value into a message-box icon.
    ''' </summary>
    Private Enum MsgType
        [Error] = 0
        Warning = 1
        Info = 2
    End Enum

#End Region

    ''' <summary>
    ''' Values are not in declaration order; each name stands for the fixed number handed to
    ''' ShowHideTabPages, so reordering the members does not change which page opens.
    ''' </summary>
    Private Enum Tabs
        StartupOptions = 0
        NotificationRules = 7
        CheckForUpdate = 9
        ImportExport = 6
        DatabaseLogging = 2
        AddRemovePlugin = 11
        WebService = 17
        Registration = 18
        FeatureCheck = 20
        Plugin = 8
        PluginList = 12
        EMail = 5
        SMS = 1
        NETSEND = 4
        SCRIPT = 3
        VNC = 10
        ImportConfiguration = 13
        AssetMgmtConfiguration = 14
        AssetMgmtSoftware = 15
        AssetMgmtHardware = 16
        TroubleTicket = 19
    End Enum

    Private Sub TabControl1_SelectedTabChanged(ByVal sender As Object, ByVal e As Janus.Windows.UI.Tab.TabEventArgs) Handles TabControl1.SelectedTabChanged
        ' bLoading is set around the asset page switch in tvAddOn_AfterSelect, so showing those
        ' pages does not start a grid load.
        If Not bLoading Then
            If CType(e.Page, Janus.Windows.UI.Tab.UITabPage).Name = "TabHardware" Then
                Me.lblHardwareWait.Visible = True
                ' Refresh paints the wait label at once, because GetHardwareInfo then blocks the
                ' UI thread and no normal paint could happen until it returns.
                Me.lblHardwareWait.Refresh()
                Me.TabControl1.Refresh()
                GetHardwareInfo()
                Me.lblHardwareWait.Visible = False
            Else
                If CType(e.Page, Janus.Windows.UI.Tab.UITabPage).Name = "TabSoftware" Then
                    Me.lblSoftwareWail.Visible = True
                    Me.lblSoftwareWail.Refresh()
                    Me.TabControl1.Refresh()
                    GetSoftwareInfo()
                    Me.lblSoftwareWail.Visible = False
                End If
            End If
        End If

    End Sub

    Private Sub tvAddOn_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvAddOn.AfterSelect

        'Something has been selected

        'Check whether registered or not for this feature
        'If not registered then dont show the features
        If clsFeatureLockUnlock.CheckFeature(e.Node.Text.Trim) Then
            ' The node text is trimmed and upper-cased, so "Vnc " still matches "VNC"; text
            ' matching no case leaves the visible pages as they are.
            Select Case e.Node.Text.Trim.ToUpper
                Case "VNC"
                    ShowHideTabPages(Tabs.VNC)
                Case "IMPORT CONFIGURATIONS"
                    ShowHideTabPages(Tabs.ImportConfiguration)
                Case "ASSET MGMT"
                    bLoading = True
                    ' All three asset pages are shown together; bLoading is raised around the
                    ' switch so the tab change handler does not query hardware or software data.
                    ShowHideTabPages(New String() {Tabs.AssetMgmtConfiguration, Tabs.AssetMgmtSoftware, Tabs.AssetMgmtHardware})
                    bLoading = False
                Case "TROUBLE TICKET"
                    ShowHideTabPages(Tabs.TroubleTicket)
            End Select
        Else
            ' A feature that fails the check is routed to the FeatureCheck page, whatever node was
            ' picked.
            ShowHideTabPages(Tabs.FeatureCheck)
        End If 'From If registered check
    End Sub

    Private Sub tvNotification_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvNotification.AfterSelect
        If clsFeatureLockUnlock.CheckFeature(e.Node.Text.Trim) Then
            Select Case e.Node.Text.Trim.ToUpper
                Case "E-MAIL"
                    ShowHideTabPages(Tabs.EMail)
                Case "SMS"
                    ShowHideTabPages(Tabs.SMS)
                Case "NET SEND"
                    ShowHideTabPages(Tabs.NETSEND)
                Case "SCRIPT"
                    ShowHideTabPages(Tabs.SCRIPT)
            End Select
        Else
            ShowHideTabPages(Tabs.FeatureCheck)
        End If
    End Sub

#Region "VNC"
    ''' <summary>
    ''' Copies from the VNC object into the controls; GET_VNCValues below goes the other way, from
    ''' controls to object.
    ''' </summary>
    Private Sub SET_VNCValues()
        Me.txtVNCPassword.Text = cVNC.Password
        Me.chkStartupVNC.Checked = cVNC.RunVNCOnStartup
    End Sub

    Private Sub GET_VNCValues()
        cVNC.Password = Me.txtVNCPassword.Text.Trim
        cVNC.RunVNCOnStartup = Me.chkStartupVNC.Checked
    End Sub

    ''' <summary>
    ''' The password is applied first, and cVNC then reports any failure through ErrorMessage rather
    ''' than an exception. Clearing ErrorMessage afterwards keeps the same error from being shown
    ''' again by the next VNC action.
    ''' </summary>
    Private Sub btnSetVNCPassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetVNCPassword.Click
        Try
            Me.btnSetVNCPassword.Cursor = Cursors.WaitCursor

            If Me.txtVNCPassword.Text.Trim = "" Then
                ShowMessage("VNC Server password cannot be blank !!", MsgType.Info)
                ' Exit Try still runs the Finally block, so the cursor is reset on every path.
                Exit Try
            Else
                cVNC.Password = Me.txtVNCPassword.Text.Trim
            End If

            If cVNC.ErrorMessage <> "" Then
                ShowMessage(cVNC.ErrorMessage, MsgType.Error)
                cVNC.ErrorMessage = ""
                Exit Try
            Else
                ShowMessage("VNC Server password set successfully !!", MsgType.Info)
            End If

        Catch ex As Exception

            ShowMessage(ex.ToString, MsgType.Error)
        Finally
            Me.btnSetVNCPassword.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' The password box is pushed to cVNC before starting, so the server uses the value shown even
    ''' if it was never saved.
    ''' </summary>
    Private Sub btnStartVNCServer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStartVNCServer.Click
        Me.btnStartVNCServer.Cursor = Cursors.WaitCursor
        Try
            If Me.txtVNCPassword.Text.Trim = "" Then
                MsgBox("VNC Server password cannot be blank", MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly)
                Exit Try
            Else
                cVNC.Password = Me.txtVNCPassword.Text.Trim
            End If

            cVNC.StartVNCServer()

            If cVNC.ErrorMessage <> "" Then
                ShowMessage(cVNC.ErrorMessage, MsgType.Error)
                cVNC.ErrorMessage = ""
                Exit Try
            Else
                ShowMessage("VNC Server started successfully !!", MsgType.Info)
            End If

        Catch ex As Exception
            ShowMessage(ex.ToString, MsgType.Error)
        Finally
            Me.btnStartVNCServer.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Needs no password; errors here show in a plain MsgBox and then ErrorMessage is cleared.
    ''' </summary>
    Private Sub btnStopVNCServer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStopVNCServer.Click
        Me.btnStopVNCServer.Cursor = Cursors.WaitCursor

        Try
            cVNC.StopVNCServer()

            If cVNC.ErrorMessage <> "" Then
                MsgBox(cVNC.ErrorMessage)
                cVNC.ErrorMessage = ""
                Exit Try
            Else
                ShowMessage("VNC Server stopped successfully !!", MsgType.Info)
            End If

        Catch ex As Exception
            ShowMessage(ex.ToString, MsgType.Error)
        Finally
            Me.btnStopVNCServer.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Has no Try block or cursor change, so an exception from StartVNCViewer reaches the caller.
    ''' </summary>
    Private Sub btnStartVNCClient_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        cVNC.StartVNCViewer()

        If cVNC.ErrorMessage <> "" Then
            MsgBox(cVNC.ErrorMessage)
            cVNC.ErrorMessage = ""
            Exit Sub
        End If
    End Sub

    Private Sub btnStopVNCClient_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        cVNC.StopVNCViewer()

        If cVNC.ErrorMessage <> "" Then
            MsgBox(cVNC.ErrorMessage)
            cVNC.ErrorMessage = ""
            Exit Sub
        End If
    End Sub
#End Region

#Region "Import Configurations"

    ''' <summary>
    ''' If stored parameters cannot be read, defaults are loaded before any control is filled.
    ''' </summary>
    Private Sub SET_ImportConfigurations()
        If Not ImportConfigurationsObj.ReadParameters Then
            ImportConfigurationsObj.LoadDefaultParameters()
        End If
        Me.txtServerName.Text = ImportConfigurationsObj.CheckUrl
        With txtCompNameAlias
            .Text = ImportConfigurationsObj.AliasForHostName
            ' Tag keeps the loaded value beside the editable Text.
            .Tag = ImportConfigurationsObj.AliasForHostName
        End With
        With txtCompNamePrefix
            .Text = ImportConfigurationsObj.PrefixForHostName
            .Tag = ImportConfigurationsObj.PrefixForHostName
        End With
        Me.txtCheckMinutes.Text = ImportConfigurationsObj.CheckMinutes
        Me.chkImportConfig.Checked = ImportConfigurationsObj.Enabled
        Me.txtConfigurationName.Text = ImportConfigurationsObj.ConfigurationName
        Me.chkForceImportAtStartup.Checked = ImportConfigurationsObj.ImportWhenServiceStart
        clsGeneric.SetHostnameParameter()
    End Sub

    ''' <summary>
    ''' All checks run before any property is written, so a rejected value leaves
    ''' ImportConfigurationsObj unchanged. The allowed range is 1 to 1440: "0.5" fails the lower
    ''' bound and "1441" fails the upper one.
    ''' </summary>
    Private Function GET_ImportConfigurations() As Boolean
        'Validations

        If Not IsNumeric(Me.txtCheckMinutes.Text) Then
            Me.txtCheckMinutes.Focus()
            ShowMessage("Please enter correct value in Import Configurations CheckMinutes!!", MsgType.Warning)
            Return False
        End If

        If CDbl(Me.txtCheckMinutes.Text) < 1 Then
            Me.txtCheckMinutes.Focus()
            ShowMessage("Import Configurations checkminutes minium value is 1 Minutes", MsgType.Warning)
            Return False
        End If

        If CDbl(Me.txtCheckMinutes.Text) > 1440 Then
            Me.txtCheckMinutes.Focus()
            ShowMessage("Import Configurations checkminutes maximum value is 1440 Minutes(1 Day)", MsgType.Warning)
            Return False
        End If


        ImportConfigurationsObj.Enabled = Me.chkImportConfig.Checked
        ImportConfigurationsObj.CheckUrl = Me.txtServerName.Text.Trim

        ' CInt rounds to the nearest even number on a tie: "30.6" is stored as 31 and "2.5" as 2.
        ImportConfigurationsObj.CheckMinutes = CInt(Me.txtCheckMinutes.Text.Trim)
        ImportConfigurationsObj.ConfigurationName = Me.txtConfigurationName.Text
        ImportConfigurationsObj.ImportWhenServiceStart = Me.chkForceImportAtStartup.Checked
        ImportConfigurationsObj.AliasForHostName = txtCompNameAlias.Text.Trim
        ImportConfigurationsObj.PrefixForHostName = txtCompNamePrefix.Text.Trim
        Return True
    End Function

    ''' <summary>
    ''' A blank configuration name is sent as "Default". A non-empty return value is used as the
    ''' file to import, while an exception or empty return skips the import.
    ''' </summary>
    Private Sub btnImportNow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImportNow.Click
        Dim strReturn As String = ""

        If Me.txtServerName.Text = "" Then
            MsgBox("Please enter Configuration Server name")
            Exit Sub
        End If

        Me.btnImportNow.Cursor = Cursors.WaitCursor
        Try
            strReturn = ImportConfigurationsObj.DownloadConfigFile(Me.txtServerName.Text.Trim, _
                                                       IIf(Me.txtConfigurationName.Text.Trim = "", "Default", Me.txtConfigurationName.Text.Trim))

        Catch ex As Exception
            strReturn = ""
            ShowMessage(ex.Message, MsgType.Warning)
        End Try


        If strReturn <> "" Then
            ' ImportFile holds the downloaded path only while Button9_Click runs on the
            ' import/export page with RadioButton2 selected. It is then reset to "" so a later
            ' manual import does not reuse it.
            ImportFile = strReturn
            'Show import/export tab and then click on the import button
            ShowHideTabPages(Tabs.ImportExport)
            Me.RadioButton2.Checked = True
            Button9_Click(Me.Button9, New System.EventArgs)
            ImportFile = ""
        End If

        Me.btnImportNow.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Gives early feedback only. An empty box is allowed, and there is no lower bound, so "0"
    ''' passes here but GET_ImportConfigurations still rejects it.
    ''' </summary>
    Private Sub txtCheckMinutes_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCheckMinutes.Leave
        If txtCheckMinutes.Text = "" Then
            Exit Sub
        End If

        If Not IsNumeric(txtCheckMinutes.Text) Then
            MsgBox("Enter Numeric value in CheckMinutes !!", MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly)
            Me.txtCheckMinutes.Focus()
            Exit Sub
        Else
            If CDbl(txtCheckMinutes.Text) > 1440 Then
                MsgBox("Enter value less then 1440 Minutes(1 Day) !!", MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly)
                Me.txtCheckMinutes.Focus()
                Exit Sub
            End If
        End If
    End Sub

#End Region

#Region "AssetMgmt"

    ''' <summary>
    ''' The five checkboxes and intervals mirror AssetMgmtObj. chkEnableAll is set only when all
    ''' five are enabled; this routine never clears it.
    ''' </summary>
    Private Sub SET_AssetMgmt()
        If Not AssetMgmtObj.ReadParameters Then
            AssetMgmtObj.LoadDefaultParameters()
        End If

        Me.chkHardware.Checked = AssetMgmtObj.EnabledHardwareCheck
        Me.txtHardwareCheckMinutes.Text = AssetMgmtObj.CheckMinutesHardware
        Me.chkSoftware.Checked = AssetMgmtObj.EnabledSoftwareCheck
        Me.txtSoftwareCheckMinutes.Text = AssetMgmtObj.CheckMinutesSoftware
        Me.chkProcesses.Checked = AssetMgmtObj.EnabledProcessesCheck
        Me.txtProcessesCheckMinutes.Text = AssetMgmtObj.CheckMinutesProcesses
        Me.chkServices.Checked = AssetMgmtObj.EnabledServicesCheck
        Me.txtServicesCheckMinutes.Text = AssetMgmtObj.CheckMinutesServices
        Me.chkMediumValue.Checked = AssetMgmtObj.EnabledMediumValueCheck
        Me.txtMdValCheckMinutes.Text = AssetMgmtObj.CheckMinutesMediumValue

        If Me.chkHardware.Checked And Me.chkSoftware.Checked And Me.chkProcesses.Checked And _
            Me.chkServices.Checked And Me.chkMediumValue.Checked Then
            ' Setting chkEnableAll raises its CheckedChanged handler, which sets the five boxes to
            ' True again; they are already True, so nothing changes.
            Me.chkEnableAll.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Each interval box is checked in turn, and the first failure stops the save with focus on
    ''' that box. Nothing is written to AssetMgmtObj until all five pass.
    ''' </summary>
    Private Function GET_AssetMgmt() As Boolean

        If Not ValidateAssetMgmt(Me.txtHardwareCheckMinutes) Then Return False
        If Not ValidateAssetMgmt(Me.txtSoftwareCheckMinutes) Then Return False
        If Not ValidateAssetMgmt(Me.txtProcessesCheckMinutes) Then Return False
        If Not ValidateAssetMgmt(Me.txtServicesCheckMinutes) Then Return False
        If Not ValidateAssetMgmt(Me.txtMdValCheckMinutes) Then Return False

        AssetMgmtObj.EnabledHardwareCheck = Me.chkHardware.Checked
        AssetMgmtObj.CheckMinutesHardware = CInt(Me.txtHardwareCheckMinutes.Text)
        AssetMgmtObj.EnabledSoftwareCheck = Me.chkSoftware.Checked
        AssetMgmtObj.CheckMinutesSoftware = CInt(Me.txtSoftwareCheckMinutes.Text)
        AssetMgmtObj.EnabledProcessesCheck = Me.chkProcesses.Checked
        AssetMgmtObj.CheckMinutesProcesses = CInt(Me.txtProcessesCheckMinutes.Text)
        AssetMgmtObj.EnabledServicesCheck = Me.chkServices.Checked
        AssetMgmtObj.CheckMinutesServices = CInt(Me.txtServicesCheckMinutes.Text)
        AssetMgmtObj.EnabledMediumValueCheck = Me.chkMediumValue.Checked
        AssetMgmtObj.CheckMinutesMediumValue = CInt(Me.txtMdValCheckMinutes.Text)

        'Return True if all fine
        Return True
    End Function

    ''' <summary>
    ''' Overwrites all five individual checkboxes, so clearing "enable all" also clears every single
    ''' check.
    ''' </summary>
    Private Sub chkEnableAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEnableAll.CheckedChanged
        Me.chkHardware.Checked = Me.chkEnableAll.Checked
        Me.chkSoftware.Checked = Me.chkEnableAll.Checked
        Me.chkProcesses.Checked = Me.chkEnableAll.Checked
        Me.chkServices.Checked = Me.chkEnableAll.Checked
        Me.chkMediumValue.Checked = Me.chkEnableAll.Checked

    End Sub

    ''' <summary>
    ''' The grid is unbound and emptied first, so old rows are not shown while the query runs. If
    ''' GetData returns Nothing, the grid stays empty.
    ''' </summary>
    Private Sub GetHardwareInfo()
        Dim dt As System.Data.DataTable

        Me.dgHardware.SetDataBinding(Nothing, Nothing)
        Me.dgHardware.RetrieveStructure()
        Me.TabControl1.Refresh()

        dt = AssetMgmtObj.GetData("Hardware")

        If Not dt Is Nothing Then
            Me.dgHardware.SetDataBinding(dt, "")
            Me.dgHardware.RetrieveStructure()
        End If

        dt = Nothing

    End Sub

    Private Sub GetSoftwareInfo()
        Dim dt As System.Data.DataTable

        Me.dgSoftware.SetDataBinding(Nothing, Nothing)
        Me.dgSoftware.RetrieveStructure()
        Me.TabControl1.Refresh()

        dt = AssetMgmtObj.GetData("Software")

        If Not dt Is Nothing Then
            ' Only the software path clears DataBindings before binding the new table.
            Me.dgSoftware.DataBindings.Clear()
            Me.dgSoftware.SetDataBinding(dt, "")
            Me.dgSoftware.RetrieveStructure()
        End If

        dt = Nothing

    End Sub

#End Region

#Region "Validate"
    ''' <summary>
    ''' Tag supplies the label used in each message, so every box passed in needs a non-null Tag.
    ''' The range is 1 to 86400: "0.9" fails the lower bound and "90000" fails the upper one.
    ''' </summary>
    Private Function ValidateAssetMgmt(ByRef txtBox As Janus.Windows.GridEX.EditControls.EditBox) As Boolean
        If Not IsNumeric(txtBox.Text.Trim) Then
            ShowMessage(txtBox.Tag.ToString & " check minutes is incorrect", MsgType.Warning)
            txtBox.Focus()
            Return False
        End If

        If CDbl(txtBox.Text.Trim) < 1 Then
            ShowMessage(txtBox.Tag.ToString & " check minutes mininum value is 1 minutes", MsgType.Warning)
            txtBox.Focus()
            Return False
        End If

        If CDbl(txtBox.Text.Trim) > 86400 Then
            ShowMessage(txtBox.Tag.ToString & " check minutes maximum value is 86400 minutes (1 Day)", MsgType.Warning)
            txtBox.Focus()
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' The Leave handlers ignore the result. An invalid value shows a warning and takes focus back,
    ''' but it is only stored when GET_AssetMgmt runs.
    ''' </summary>
    Private Sub txtHardwareCheckMinutes_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtHardwareCheckMinutes.Leave
        ValidateAssetMgmt(Me.txtHardwareCheckMinutes)
    End Sub
    Private Sub txtSoftwareCheckMinutes_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSoftwareCheckMinutes.Leave
        ValidateAssetMgmt(Me.txtSoftwareCheckMinutes)
    End Sub
    Private Sub txtProcessesCheckMinutes_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtProcessesCheckMinutes.Leave
        ValidateAssetMgmt(Me.txtProcessesCheckMinutes)
    End Sub
    Private Sub txtServicesCheckMinutes_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtServicesCheckMinutes.Leave
        ValidateAssetMgmt(Me.txtServicesCheckMinutes)
    End Sub
    Private Sub txtMdValCheckMinutes_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMdValCheckMinutes.Leave
        ValidateAssetMgmt(Me.txtMdValCheckMinutes)
    End Sub
#End Region

    ''' <summary>
    ''' The caption is the same for every severity; a value outside the three cases shows nothing.
    ''' </summary>
    Private Sub ShowMessage(ByVal MsgText As String, ByVal enumMsgType As MsgType)
        Select Case enumMsgType
            Case MsgType.Warning
                MsgBox(MsgText, MsgBoxStyle.Exclamation, "PelveNia Interface")
            Case MsgType.Error
                MsgBox(MsgText, MsgBoxStyle.Critical, "PelveNia Interface")
            Case MsgType.Info
                MsgBox(MsgText, MsgBoxStyle.Information, "PelveNia Interface")
        End Select
    End Sub



    Private Sub lnkPelveNiaWeb_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkPelveNiaWeb.LinkClicked
        ' The link label's own text is passed to Process.Start, which opens it with the shell's
        ' default handler.
        Process.Start(lnkPelveNiaWeb.Text.Trim)
    End Sub

#Region "Trouble Ticket"
    ''' <summary>
    ''' Unlike the tree handlers, an unregistered feature here goes to the Registration page, not
    ''' FeatureCheck.
    ''' </summary>
    Public Sub ShowTroubleTicketTab()
        If clsFeatureLockUnlock.CheckFeature("TROUBLE TICKET") Then
            ShowHideTabPages(Tabs.TroubleTicket)
        Else
            ShowHideTabPages(Tabs.Registration)
        End If
    End Sub
    ''' <summary>
    ''' SetupLoggerService must succeed before the web service is called; if it returns False, the
    ''' user is told to enter a web server name.
    ''' </summary>
    Private Sub btnTroubleTicketSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTroubleTicketSend.Click
        Try
            If Me.txtTroubleTicketNote.Text.Trim = "" Then
                ShowMessage("Please enter the trouble note", MsgType.Warning)
                Exit Sub
            End If

            ' Setup the intialize the Web Service - .Url 
            If SetupLoggerService() Then
                Dim strReturn As String = ""
                Dim strHostname As String

                '' Get the Hostname from the register file
                strHostname = clsGeneric.ReadHostName()
                '' Call the WebService Function ( NewTroubleTicket ) to add the trouble ticket
                strReturn = objHMLogger.NewTroubleTicket(strHostname, Me.txtTroubleTicketNote.Text.Trim)

                ' Only the exact string "Success" counts as success; any other return text is
                ' shown to the user as the error.
                If strReturn <> "Success" Then
                    ShowMessage(strReturn, MsgType.Error)
                    Exit Sub
                End If

                ShowMessage("New Trouble Ticket inserted successfully ", MsgType.Info)
            Else
                ShowMessage("Enter Web server name in Web service section to send trouble ticket", MsgType.Warning)
            End If
        Catch ex As Exception
            ShowMessage(ex.ToString, MsgType.Error)
        End Try
    End Sub

#End Region
End Class
