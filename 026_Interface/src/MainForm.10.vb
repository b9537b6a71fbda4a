' Drives the main settings window for the program's monitoring service: loading fills every
' settings page from stored values and the plugin engine, a tree on the left picks which tab page
' is shown, and saving gathers each page back, writes it and restarts the service if it is
' running. Closing the form, the Web Service save button and the save path all go through
' SET_Parameters, which calls GET_Parameters first so that nothing is written unless every page
' accepts its input. Plugin add and remove go through clsAddRemovePlugin and are followed by a
' full reload of PluginMgmtObj and a service restart. The update checker, its proxy settings and
' the web service test share the same Main.Check4Update object, which is re-read from storage
' before each use.
Imports System.ServiceProcess

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills every page before the tab pages are stashed and the tree is trimmed, so page contents
    ''' exist before any page is made visible.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = "PelveNia " & Main.Release

        SET_ImportConfigurations()
        SET_StartupOptionsValues()

        SET_NotificationRulesValues()

        SET_CheckForUpdateValues()
        SET_RegistrationInfo()
        SetupConsoleModules()

        SET_EMailNotificationValues()
        SET_NETSENDNotificationValues()
        SET_SMSNotificationValues()
        SET_ScriptNotificationValues()
        ConfigureNotificationTaskItems()

        SET_VNCValues()
        SET_AssetMgmt()
        ' Verbose logging is copied onto each plugin after loading; Reset_Plugin repeats this
        ' because it creates new plugin instances.
        PluginMgmtObj.LoadPlugins()
        For i As Integer = 0 To PluginMgmtObj.plugins.Count - 1
            PluginMgmtObj.plugins(i).VerboseLogging = Main.VerboseLogging
        Next


        ' Copies every tab page into P in the control's order before the control is emptied, so
        ' the pages stay reachable through P after Clear.
        ReDim P(Me.TabControl1.TabPages.Count - 1)
        For i As Integer = 0 To Me.TabControl1.TabPages.Count - 1
            P(i) = Me.TabControl1.TabPages(i)
        Next

        TabControl1.TabPages.Clear()

        Me.ShowHideTabPages(0)
        CreateCheckTaskItems()
        SET_ImportExportValues()
        ' Each RemoveAt counts from the current number of root nodes, which shrinks after every
        ' removal: with 10 root nodes this removes index 6, then index 4 of the remaining 9, then
        ' index 5 of the remaining 8.
        Me.tvGeneral.Nodes.RemoveAt(Me.tvGeneral.GetNodeCount(False) - 4)
        Me.tvGeneral.Nodes.RemoveAt(Me.tvGeneral.GetNodeCount(False) - 5)
        Me.tvGeneral.Nodes.RemoveAt(Me.tvGeneral.GetNodeCount(False) - 3)
        Me.Timer1.Enabled = True
        RunAfterCheck = True
        ' bLoading is cleared last, after every control has been filled and the timer armed.
        bLoading = False
    End Sub

    ' Runs once, a second after MainForm_Load: the update check that the Check for update page
    ' promises every time the interface starts (silent when the version is current).
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Timer1.Enabled = False
        Main.Check4Update.ReadParameters()
        If Main.Check4Update.Enabled Then Main.Check4Update.Check(False)
    End Sub

    ''' <summary>
    ''' Yes saves and still keeps the form open if saving fails, No closes without saving, and
    ''' Cancel keeps the form open; an ArgumentException raised while saving is shown and also keeps
    ''' it open.
    ''' </summary>
    Private Sub MainForm_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Try
            If NeedSaving = True Then
                Select Case MsgBox("Do you want to save configuration ?", MsgBoxStyle.YesNoCancel, "PelveNia Interface")
                    Case MsgBoxResult.Yes


                        If Not SET_Parameters() Then
                            e.Cancel = True
                            Exit Sub
                        End If
                    Case MsgBoxResult.No
                    Case MsgBoxResult.Cancel
                        e.Cancel = True
                        Exit Sub
                End Select
            End If
        Catch ex As ArgumentException
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "PelveNia Interface")
            e.Cancel = True
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Returns True only after every page has been read and written; False means either the user
    ''' declined the alias/prefix warning or a page rejected its input.
    ''' </summary>
    Private Function SET_Parameters() As Boolean
        ' Tag holds the value loaded into each box, so the warning appears only when the alias or
        ' prefix was actually edited.
        If txtCompNameAlias.Text.Trim = txtCompNameAlias.Tag.ToString.Trim = False Or txtCompNamePrefix.Text.Trim = txtCompNamePrefix.Tag.ToString.Trim = False Then
            ' Style 52 is YesNo (4) plus Exclamation (48); a result of 7 is No, which aborts the
            ' save before anything is read or written.
            Dim ans As Integer = MsgBox("Changing Computer Name alias or prefix results loss of data at server end." & vbCrLf & "Do you want to proceed?", 52, "PelveNia")
            Select Case ans
                Case 7 : Return False
            End Select
        End If

        ' Values are written only after GET_Parameters has read and accepted all pages, so a
        ' rejected page leaves the stored configuration untouched.
        If GET_Parameters() Then

            Write_StartupOptionsValues()
            EmailNotifObj.SaveParameters()
            NETSENDNotifObj.SaveParameters()
            SMSNotifObj.SaveParameters()
            ScriptNotifObj.SaveParameters()
            NotifProcEngObj.SaveParameters()
            cVNC.WriteParameters()
            AssetMgmtObj.SaveParameters()
            ImportConfigurationsObj.SaveParameters()
            PelveNia.Common.clsGeneric.SetHostnameParameter()

            Main.myController.Refresh()
            ' The running service is restarted so it picks up the new settings; if it does not
            ' reach Stopped within 10 seconds, WaitForStatus throws a timeout exception and Start
            ' is not reached.
            If Main.myController.Status.ToString = "Running" Then
                Main.myController.Stop()
                Main.myController.WaitForStatus(ServiceControllerStatus.Stopped, TimeSpan.FromSeconds(CDbl("10")))
                Main.myController.Start()
            End If

            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Reads pages in a fixed order and stops at the first one that returns False, leaving later
    ''' pages unread; the VNC and notification rule reads return no result and cannot stop the save.
    ''' </summary>
    Private Function GET_Parameters() As Boolean
        GET_VNCValues()
        If GET_AssetMgmt() = False Then Return False
        If GET_ImportConfigurations() = False Then Return False
        If GET_EMailNotificationValues() = False Then Return False
        If GET_NETSENDNotificationValues() = False Then Return False
        If GET_SMSNotificationValues() = False Then Return False
        If GET_ScriptNotificationValues() = False Then Return False
        GET_NotificationRulesValues()
        Return True
    End Function

    ''' <summary>
    ''' Raised by the plugin engine when a plugin cannot be loaded; after the message, End
    ''' terminates the whole application.
    ''' </summary>
    Private Sub ErrorLoadingPlugin(ByVal oPath As String, ByVal oType As String) Handles PluginMgmtObj.pluginNotAdded
        MsgBox("Failed to load Plugin" & Chr(13) & Chr(10) & "path:" & oPath, MsgBoxStyle.Exclamation, "Error loading plugin")
        End
    End Sub

    ''' <summary>
    ''' Only pages whose feature check passes are shown; a locked feature shows page 20 instead, and
    ''' node text not listed below leaves the current page unchanged.
    ''' </summary>
    Private Sub tvGeneral_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvGeneral.AfterSelect
        If PelveNia.Common.clsFeatureLockUnlock.CheckFeature(e.Node.Text.Trim) Then
            ' Node text is trimmed and upper-cased, so matching ignores case and surrounding
            ' spaces.
            Select Case e.Node.Text.Trim.ToUpper
                Case "STARTUP OPTIONS" : Me.ShowHideTabPages(0)
                Case "NOTIFICATION RULES" : Me.ShowHideTabPages(7)
                Case "CHECK FOR UPDATE" : Me.ShowHideTabPages(9)
                Case "IMPORT/EXPORT" : Me.ShowHideTabPages(6)
                Case "DATABASE LOGGING" : Me.ShowHideTabPages(2)
                Case "ADD/REMOVE PLUGIN" : Me.ShowHideTabPages(11)
                Case "WEB SERVICE" : Me.ShowHideTabPages(17)
                Case "REGISTRATION" : Me.ShowHideTabPages(18)

            End Select
        Else
            Me.ShowHideTabPages(20)
        End If
    End Sub


    Private Sub SET_StartupOptionsValues()
        Me.Label8.Text = _
            "This interface allow you to: " & ChrW(13) & ChrW(10) & ChrW(13) & ChrW(10) & _
            "- enable/disable every check" & ChrW(13) & ChrW(10) & _
            "- configure every check parameter" & ChrW(13) & ChrW(10) & _
            "- configure check schedulation" & ChrW(13) & ChrW(10) & _
            "- enable/disable notification" & ChrW(13) & ChrW(10) & _
            "- change notification parameters" & ChrW(13) & ChrW(10) & ChrW(13) & ChrW(10) & _
            ChrW(13) & ChrW(10) & _
            "If you enable the following check, the interface will start inconified every time a user logon"
        Try
            ' Leaves the box at its designer state when the value is absent; only a failed
            ' registry read forces it off.
            If RegFunctions.ExistValue("SOFTWARE\Microsoft\Windows\CurrentVersion\Run", "PelveNia") Then Me.StartUPCheckBox.Checked = True
        Catch ex As Exception
            Me.StartUPCheckBox.Checked = False
        End Try
    End Sub

    ''' <summary>
    ''' Adds or deletes the Run entry under HKLM that starts the interface at logon; failures are
    ''' written to the event log with level "Medium" and id 101 and are not shown to the user.
    ''' </summary>
    Private Sub Write_StartupOptionsValues()
        Try
            If Me.StartUPCheckBox.Checked = True Then
                RegFunctions.WriteStringValue("HKLM\SOFTWARE\Microsoft\Windows\CurrentVersion\Run\PelveNia", Application.ExecutablePath)
            Else
                RegFunctions.deleteValue("HKLM\SOFTWARE\Microsoft\Windows\CurrentVersion\Run\PelveNia")
            End If
        Catch ex As Exception
            Logging.EventLogging(ex.ToString, "Medium", 101)
        End Try
    End Sub

    Private Sub SET_CheckForUpdateValues()
        Me.CheckForUpdateLabel.Text = "You can check if a new version is available every time your interface is started: " & ChrW(13) & ChrW(10) & ChrW(13) & ChrW(10) & _
            "- you can configure a proxy" & ChrW(13) & ChrW(10) & _
            "- your IP could be logged" & ChrW(13) & ChrW(10) & _
            "- actual version could be logged" & ChrW(13) & ChrW(10) & _
            "- a machineID will be generated with your system informations" & ChrW(13) & ChrW(10) & ChrW(13) & ChrW(10) & _
            "(for details see FAQ on website)"

        ' ReadParameters is called before the flag is read or set so the other update settings
        ' come from storage rather than from a stale copy.
        Main.Check4Update.ReadParameters()
        Me.CheckBox2.Checked = Main.Check4Update.Enabled
    End Sub

    Private Sub GET_CheckForUpdateValues()
        Main.Check4Update.ReadParameters()
        Main.Check4Update.Enabled = Me.CheckBox2.Checked
    End Sub

    Private Sub SetProxyBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetProxyBtn.Click
        Main.Check4Update.ConfigureProxy()
    End Sub

    ''' <summary>
    ''' Uses the current checkbox state, even if unsaved, and passes True where the startup tick
    ''' passes False.
    ''' </summary>
    Private Sub CheckNow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        Main.Check4Update.ReadParameters()
        Main.Check4Update.Enabled = Me.CheckBox2.Checked
        Main.Check4Update.Check(True)
    End Sub

    Private Sub btnBrowsePluginDLL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowsePluginDLL.Click
        With OpenFileDialog1
            .CheckFileExists = True
            .CheckPathExists = True
            .Filter = "Dynamic Link Library(.DLL)|*.DLL"
        End With
        If OpenFileDialog1.ShowDialog = DialogResult.OK Then
            txtPluginDLL.Text = OpenFileDialog1.FileName
            ' GetPluginName returns Nothing for an invalid DLL, which leaves the name box empty
            ' and makes Add stop at its name check.
            txtPluginName.Text = GetPluginName(OpenFileDialog1.FileName)
        End If
    End Sub

    ''' <summary>
    ''' All three fields must be filled, checked in the order name, DLL, category; only the first
    ''' missing one is reported.
    ''' </summary>
    Private Sub btnAddPlugin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddPlugin.Click
        If txtPluginName.Text = "" Then
            MsgBox("Please enter plugin name", MsgBoxStyle.OKOnly + MsgBoxStyle.Exclamation, "PelveNia")
            Exit Sub
        End If
        If txtPluginDLL.Text = "" Then
            MsgBox("Please select plugin DLL", MsgBoxStyle.OKOnly + MsgBoxStyle.Exclamation, "PelveNia")
            Exit Sub
        End If

        If cmbPluginCategory.Text = "" Then
            MsgBox("Please select plugin category", MsgBoxStyle.OKOnly + MsgBoxStyle.Exclamation, "PelveNia")
            Exit Sub
        End If

        Dim AddRemove As clsAddRemovePlugin = New clsAddRemovePlugin
        Dim strMsg As String = ""

        ' strMsg is filled by AddPlugin with the text shown for both success and failure.
        If AddRemove.AddPlugin(txtPluginName.Text.Trim, cmbPluginCategory.Text.Trim, txtPluginDLL.Text.Trim, strMsg) Then
            MsgBox(strMsg, MsgBoxStyle.Information, "PelveNia")
            txtPluginName.Text = ""
            txtPluginDLL.Text = ""
            cmbPluginCategory.SelectedIndex = -1
            ' After a successful add the plugin engine is rebuilt and a running service restarted
            ' so both see the new plugin.
            Reset_Plugin()
            Reset_Service()
        Else
            MsgBox(strMsg, MsgBoxStyle.Critical, "PelveNia")
        End If

    End Sub

    Private Sub btnRemovePlugin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemovePlugin.Click
        Dim bType As Boolean = False


        ' Only root nodes of tvRemovePlugin are checked; this first pass just confirms at least
        ' one is ticked before asking.
        For Each item As Windows.Forms.TreeNode In tvRemovePlugin.Nodes
            If item.Checked Then
                bType = True
                Exit For
            End If
        Next

        If bType = True Then
            If MsgBox("Are you sure want to remove this plugins?", MsgBoxStyle.YesNo, "PelveNia") = MsgBoxResult.Yes Then
                Dim AddRemove As clsAddRemovePlugin = New clsAddRemovePlugin
                Dim strTmp As String
                Dim strMsg As String = ""
                Dim strFinalMsg As String = ""

                ' Removes ticked plugins in tree order and stops at the first failure; plugins
                ' already removed stay removed and are listed with the name of the one that
                ' failed, while a failure on the first one shows only its own message.
                For Each item As Windows.Forms.TreeNode In tvRemovePlugin.Nodes
                    If item.Checked Then
                        strTmp = PluginMgmtObj.GetPluginCategory(item.Text.Trim)
                        If AddRemove.RemovePlugin(item.Text.Trim, strTmp, strMsg) Then
                            strFinalMsg &= strMsg & vbCrLf
                        Else
                            If strFinalMsg <> "" Then
                                strFinalMsg = "Following Plugins are removed " & vbCrLf & strFinalMsg & vbCrLf & "But error while removing plugin:" & item.Text.Trim
                            Else
                                strFinalMsg = strMsg
                            End If
                            Exit For
                        End If
                    End If
                Next
                MsgBox(strFinalMsg, MsgBoxStyle.Information, "PelveNia")
                ' The reload and restart run even after a partial removal, so the engine matches
                ' whatever was actually removed.
                Reset_Plugin()
                Reset_Service()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each check on the old plugins is stopped before the engine is replaced, then a new engine
    ''' loads plugins again and the check task items are rebuilt from it.
    ''' </summary>
    Private Sub Reset_Plugin()
        For i As Integer = 0 To PluginMgmtObj.plugins.Count - 1
            PluginMgmtObj.plugins(i).StopCheck()
        Next
        PluginMgmtObj = Nothing
        ' Because PluginMgmtObj has a Handles clause, assigning a new engine re-attaches
        ' ErrorLoadingPlugin, so a plugin that fails to reload also ends the application.
        PluginMgmtObj = New PluginMGMT.PluginEngine
        PluginMgmtObj.LoadPlugins()

        For i As Integer = 0 To PluginMgmtObj.plugins.Count - 1
            PluginMgmtObj.plugins(i).VerboseLogging = Main.VerboseLogging
        Next

        CreateCheckTaskItems()
    End Sub

    ''' <summary>
    ''' Unlike SET_Parameters, this pauses a fixed 200 ms between Stop and Start instead of waiting
    ''' for the Stopped status; a service that is not running is left alone.
    ''' </summary>
    Private Sub Reset_Service()
        If Main.myController.Status = ServiceControllerStatus.Running Then
            Main.myController.Stop()
            Threading.Thread.Sleep(200)
            Main.myController.Start()
        End If
    End Sub
    ''' <summary>
    ''' Loads the DLL at pStrPath, creates HM_Plugin.CheckPlugin from it and returns that plugin's
    ''' Name; if the file lacks that type or the cast fails, the message is shown and the function
    ''' returns Nothing.
    ''' </summary>
    Private Function GetPluginName(ByVal pStrPath As String) As String
        Dim [myClass] As PluginMGMT.Check_Plugin
        Dim fullyqualifiedname As String = "HM_Plugin.CheckPlugin"
        Dim dynamicClass As System.Runtime.Remoting.ObjectHandle
        Try
            dynamicClass = Activator.CreateInstanceFrom(pStrPath, fullyqualifiedname)
            [myClass] = CType(dynamicClass.Unwrap(), PluginMGMT.Check_Plugin)
            Return [myClass].Name
        Catch ex As Exception
            MsgBox(pStrPath & " is not a valid plugin", MsgBoxStyle.OKOnly + MsgBoxStyle.Exclamation, "PelveNia")
        End Try

    End Function


    Private Sub btnWebServiceSetProxy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnWebServiceSetProxy.Click
        btnWebServiceSetProxy.Cursor = Cursors.WaitCursor
        ' Parameters are re-read after the proxy dialog so the web service test uses the proxy
        ' just entered.
        Main.Check4Update.ConfigureProxy()
        Main.Check4Update.ReadParameters()
        btnWebServiceSetProxy.Cursor = Cursors.Default
    End Sub

    Private Sub btnTestWebService_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTestWebService.Click
        btnTestWebService.Cursor = Cursors.WaitCursor

        ' This check runs before the Try, so the cursor is reset here by hand instead of by the
        ' Finally block.
        If txtServerName.Text.Trim = "" Then
            MsgBox("Please specify the server name!!!", MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "Web Service")
            btnTestWebService.Cursor = Cursors.Default
            Exit Sub
        End If

        Dim oWSClient As HMLogger.Service = Nothing
        Try
            Dim WebServiceName As String = Me.txtServerName.Text.Trim
            Main.Check4Update.ReadParameters()
            oWSClient = New HMLogger.Service(WebServiceName)

            ' A proxy is used only when both address and port are non-blank; a non-numeric port
            ' makes CInt throw, which lands in the Catch below.
            If Trim(Main.Check4Update.ProxyAddress) <> "" And Trim(Main.Check4Update.ProxyPort) <> "" Then
                Dim aProxy As New Net.WebProxy(Main.Check4Update.ProxyAddress, CInt(Main.Check4Update.ProxyPort))
                oWSClient.Proxy = aProxy
                If Main.Check4Update.ProxyAuthenticated = True Then
                    Dim myCredentials As New System.Net.NetworkCredential(Main.Check4Update.ProxyUser, Main.Check4Update.ProxyPassword)
                    oWSClient.Proxy.Credentials = myCredentials
                End If
            End If

            ' The test passes only when the service returns exactly "Hello World"; any other reply
            ' counts as an error.
            Dim str As String = oWSClient.HelloWorld()
            If str = "Hello World" Then
                MsgBox("Test Connection successfull to web service !!", MsgBoxStyle.Information + MsgBoxStyle.OKOnly, "Web Service")
            Else
                ShowMessage("Error occured while test to web service !!", MainForm.MsgType.Error)
            End If
        Catch ex As Exception
            ShowMessage("An error occured while communicating with web server " & vbCrLf & ex.Message & vbCrLf & "Make sure you have entered the correct server name and you can conncet this web service via explorer" & vbCrLf & "If you are behind the proxy then please set the proxy parameter", MainForm.MsgType.Error)
            Exit Sub
        Finally
            ' The Finally block disposes the client and restores the cursor on every path,
            ' including the Exit Sub inside the Catch.
            If oWSClient IsNot Nothing Then
                oWSClient.Dispose()
            End If
            btnTestWebService.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Saves all pages, then reloads registration info with the licence error cleared beforehand,
    ''' so any message afterwards comes from this reload; if the save fails nothing is shown here.
    ''' </summary>
    Private Sub btnWebServiceSaveConfiguration_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnWebServiceSaveConfiguration.Click
        If SET_Parameters() Then
            PelveNia.Common.clsLiceance.ErrorMessage = ""
            SET_RegistrationInfo()
            If PelveNia.Common.clsLiceance.ErrorMessage <> "" Then
                ShowMessage(PelveNia.Common.clsLiceance.ErrorMessage, MainForm.MsgType.Error)
            Else
                ShowMessage("Configuration saved successfully !!", MainForm.MsgType.Info)
            End If
        End If
    End Sub
End Class
