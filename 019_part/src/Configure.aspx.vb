' Lets the user pick a client or a configuration from two navigation trees and then loads a
' settings page for that item into PluginPane. Page_Load fills the trees once. The client sends
' tree clicks to AjaxManager1_AjaxRequest as line-separated fields. A client or configuration
' click stores its kind in ViewState("ConfigType") and fills the name controls. Later clicks on
' the general, plugin, notification and add-on trees need that stored kind to build the pane URL
' from those controls. The buttons save, delete or assign the selected configuration and change a
' client's group.
Imports Telerik.WebControls
Imports System.Web.UI

Public Class Configure
    Inherits clsBasePage
    Implements System.Web.SessionState.IRequiresSessionState


    ''' <summary>
    ''' Setup runs only on the first request, so later postbacks keep the panel visibility and menus
    ''' set by the AJAX handler and the buttons.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not Page.IsPostBack Then
            'Load Navigation Menu
            LoadnavigationMenu()
            ' Both information panels stay hidden until a client or configuration item is picked
            ' in AjaxManager1_AjaxRequest.
            divClientInformation.Visible = False
            divConfigInfomation.Visible = False
            ' The confirm script returns false when the user cancels, which stops the postback, so
            ' btnDeleteConfiguration_Click runs only after the user confirms.
            Me.btnDeleteConfiguration.Attributes.Add("onclick", "javascript:if(confirm('Are you sure to delete this Configuartion ?')== false) return false;")

        End If
    End Sub

    ''' <summary>
    ''' Each tree is found as a control inside the first child item of the panel bar item with the
    ''' given text. The method is called again after a save so the configuration tree shows the new
    ''' name.
    ''' </summary>
    Private Sub LoadnavigationMenu()
        Dim ObjMenu As New Menu2
        ObjMenu.Load("Configure", RadPanelbar1.FindItemByText("Clients").Items(0).FindControl("tvClients"), "Clients")
        ObjMenu.Load("Configure", RadPanelbar1.FindItemByText("Configuration").Items(0).FindControl("tvConfiguration"), "Configurations")
    End Sub


    ''' <summary>
    ''' CRLF is changed to LF before splitting, so either line ending from the client gives the same
    ''' fields. Field 0 names the tree, and fields 1 and 2 carry the values for each case. For
    ''' example, "tvClients", "GroupA", "Host1" puts GroupA in txtGroupName and Host1 in
    ''' lblClientName. Tree names that no case matches do nothing. A case that reads field 2 throws
    ''' if fewer than three fields arrive.
    ''' </summary>
    Public Sub AjaxManager1_AjaxRequest(ByVal sender As Object, ByVal e As Telerik.WebControls.AjaxRequestEventArgs)
        Dim strHref As String = ""
        Dim strArgValues() As String
        Dim strArg As String = e.Argument.Replace(vbCrLf, vbLf)
        Dim strType As String
        strArgValues = strArg.Split(CChar(vbLf))
        Dim ControlName As String = strArgValues(0).ToString


        Select Case (ControlName)
            Case "tvClients"
                lblClientName.Text = strArgValues(2).ToString
                txtGroupName.Text = strArgValues(1).ToString
                ' The four tree cases below read this value to choose between Group/Client and
                ' ConfigName query parameters.
                ViewState("ConfigType") = "Clients"
                ' Clearing the URL empties the pane, so a page for the previous selection is not
                ' left showing beside the new one.
                Me.PluginPane.ContentUrl = ""
                divClientInformation.Visible = True
                divConfigInfomation.Visible = False

            Case "tvConfiguration"
                lblConfigName.Text = strArgValues(2).ToString
                ' The label holds the selected name that save, delete and assign act on. The
                ' textbox holds the editable new name.
                txtConfigName.Text = strArgValues(2).ToString
                ViewState("ConfigType") = "Configuration"
                Me.PluginPane.ContentUrl = ""
                divClientInformation.Visible = False
                divConfigInfomation.Visible = True

            Case "tvGeneral"
                ' Without a prior client or configuration pick, the user gets an alert and the
                ' pane is left unchanged.
                If ViewState("ConfigType") Is Nothing Then
                    CType(RadAjaxManager1, RadAjaxUtils.RadAJAXControl).Alert("Please select the Configuration or Client")
                Else
                    Dim Control As String
                    Control = CType(ViewState("ConfigType"), String)
                    ' Only the value "NotificationRule" in field 1 is handled. Any other value
                    ' leaves the pane as it is.
                    Select Case (strArgValues(1).ToString)
                        Case "NotificationRule"
                            If Control = "Clients" Then
                                Me.PluginPane.ContentUrl = "General/NotificationRule.aspx?ConfigType=" & Control & "&Group=" & Me.txtGroupName.Text() & "&Client=" & lblClientName.Text()
                            Else
                                Me.PluginPane.ContentUrl = "General/NotificationRule.aspx?ConfigType=" & Control & "&ConfigName=" & lblConfigName.Text()
                            End If

                    End Select
                End If
            Case "tvPlugins"
                If ViewState("ConfigType") Is Nothing Then
                    CType(RadAjaxManager1, RadAjaxUtils.RadAJAXControl).Alert("Please select the Configuration or Client")
                Else
                    Dim Control As String
                    Control = CType(ViewState("ConfigType"), String)
                    If Control = "Clients" Then
                        ' Field 2 is both the page file name and the Pluginname value. With field
                        ' 2 "Disk" and a configuration selected, the URL becomes
                        ' "Plugins/Disk.aspx?ConfigType=Configuration&ConfigName=<name>&Pluginname=Disk".
                        Me.PluginPane.ContentUrl = "Plugins/" & strArgValues(2).ToString & ".aspx?ConfigType=" & Control & "&Group=" & Me.txtGroupName.Text() & "&Client=" & lblClientName.Text() & "&Pluginname=" & strArgValues(2).ToString
                    Else
                        Me.PluginPane.ContentUrl = "Plugins/" & strArgValues(2).ToString & ".aspx?ConfigType=" & Control & "&ConfigName=" & lblConfigName.Text() & "&Pluginname=" & strArgValues(2).ToString
                    End If
                End If
            Case "tvNotification"
                If ViewState("ConfigType") Is Nothing Then
                    CType(RadAjaxManager1, RadAjaxUtils.RadAJAXControl).Alert("Please select the Configuration or Client")
                Else
                    Dim Control As String
                    Control = CType(ViewState("ConfigType"), String)
                    ' Field 2 selects the notification page. Names that match no case load
                    ' Plugin.aspx with only Pluginname and no ConfigType.
                    Select Case (strArgValues(2).ToString)
                        Case "E-Mail"
                            If Control = "Clients" Then
                                Me.PluginPane.ContentUrl = "Notifications/Email.aspx?ConfigType=" & Control & "&Group=" & Me.txtGroupName.Text() & "&Client=" & lblClientName.Text() & "&NotificationName=" & strArgValues(2).ToString
                            Else
                                Me.PluginPane.ContentUrl = "Notifications/Email.aspx?ConfigType=" & Control & "&ConfigName=" & lblConfigName.Text() & "&NotificationName=" & strArgValues(2).ToString
                            End If
                        Case "SMS"
                            If Control = "Clients" Then
                                Me.PluginPane.ContentUrl = "Notifications/SMS.aspx?ConfigType=" & Control & "&Group=" & Me.txtGroupName.Text() & "&Client=" & lblClientName.Text() & "&NotificationName=" & strArgValues(2).ToString
                            Else
                                Me.PluginPane.ContentUrl = "Notifications/SMS.aspx?ConfigType=" & Control & "&ConfigName=" & lblConfigName.Text() & "&NotificationName=" & strArgValues(2).ToString
                            End If
                        Case "Script"
                            If Control = "Clients" Then
                                Me.PluginPane.ContentUrl = "Notifications/Script.aspx?ConfigType=" & Control & "&Group=" & Me.txtGroupName.Text() & "&Client=" & lblClientName.Text() & "&NotificationName=" & strArgValues(2).ToString
                            Else
                                Me.PluginPane.ContentUrl = "Notifications/Script.aspx?ConfigType=" & Control & "&ConfigName=" & lblConfigName.Text() & "&NotificationName=" & strArgValues(2).ToString
                            End If
                        Case "NET SEND"
                            If Control = "Clients" Then
                                Me.PluginPane.ContentUrl = "Notifications/NETSEND.aspx?ConfigType=" & Control & "&Group=" & Me.txtGroupName.Text() & "&Client=" & lblClientName.Text() & "&NotificationName=" & strArgValues(2).ToString
                            Else
                                Me.PluginPane.ContentUrl = "Notifications/NETSEND.aspx?ConfigType=" & Control & "&ConfigName=" & lblConfigName.Text() & "&NotificationName=" & strArgValues(2).ToString
                            End If
                        Case Else
                            Me.PluginPane.ContentUrl = "Plugin.aspx?Pluginname=" & strArgValues(2).ToString
                    End Select
                End If

            Case "tvAddOn"
                If ViewState("ConfigType") Is Nothing Then
                    CType(RadAjaxManager1, RadAjaxUtils.RadAJAXControl).Alert("Please select the Configuration or Client")
                Else
                    ' Both strings are reset so that an add-on name not listed below leaves
                    ' strType empty and the pane unchanged.
                    strType = ""
                    strHref = ""
                    Dim Control As String
                    Control = CType(ViewState("ConfigType"), String)
                    Select Case (strArgValues(1).ToString)
                        Case "VNC"
                            strType = "AddOn/VNC.aspx"
                        Case "AssetMGMT"
                            strType = "AddOn/AssetMgmt.aspx"
                        Case "ImportConfiguration"
                            strType = "AddOn/ImportConfiguration.aspx"
                    End Select
                    If strType <> "" Then
                        If Control = "Clients" Then
                            strHref = strType & "?ConfigType=" & Control & "&Group=" & Me.txtGroupName.Text() & "&Client=" & lblClientName.Text() & "&AddOnName=" & strArgValues(1).ToString
                        Else
                            strHref = strType & "?ConfigType=" & Control & "&ConfigName=" & lblConfigName.Text() & "&AddOnName=" & strArgValues(1).ToString
                        End If
                        Me.PluginPane.ContentUrl = strHref
                    End If
                End If

        End Select

    End Sub


    ''' <summary>
    ''' The ConfigType sent here is the fixed value "ConfigAll", not the kind stored in ViewState.
    ''' </summary>
    Protected Sub btnAssignTo_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnAssignTo.Click
        If lblConfigName.Text <> "" Then
            Dim strGroup As String
            strGroup = "ConfigAll"
            Me.PluginPane.ContentUrl = "AssignConfiguration.aspx?ConfigName=" & lblConfigName.Text & "&ConfigType=" & strGroup
        Else
            CType(RadAjaxManager1, RadAjaxUtils.RadAJAXControl).Alert("Please select the configuration name")

        End If

    End Sub

    Protected Sub btnSaveConfiguration_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnSaveConfiguration.Click
        ' A blank name and the "New Configuration" text are both rejected as a name to save.
        If txtConfigName.Text = "" Or txtConfigName.Text = "New Configuration" Then
            CType(RadAjaxManager1, RadAjaxUtils.RadAJAXControl).Alert("Please specify configuration name")
            Exit Sub
        End If
        If lblConfigName.Text = "" Then
            CType(RadAjaxManager1, RadAjaxUtils.RadAJAXControl).Alert("Please select configuration")
            Exit Sub
        End If
        Dim icount As Int16
        Dim strsql As String
        Dim objDB As New clsDBTransaction()

        ' Single quotes are doubled so the name stays inside the SQL string literal.
        strsql = "SELECT COUNT(*) FROM  ConfigType Where Convert(varchar(500),ConfigName)='" & txtConfigName.Text.Replace("'", "''") & "' "
        icount = objDB.GetCount(strsql)
        ' Any existing row with this name blocks the save, including the case where the text still
        ' equals the selected name.
        If icount <> 0 Then
            CType(RadAjaxManager1, RadAjaxUtils.RadAJAXControl).Alert("Configuration Name is already Exists")
            Exit Sub
        End If

        ' The label text "New Configuration" marks a configuration still to be created. Any other
        ' label is renamed from the label value to the textbox value.
        If lblConfigName.Text <> "New Configuration" Then
            clsPlugins.WriteValue("update", lblConfigName.Text, "", "", "", txtConfigName.Text)
        Else
            clsPlugins.WriteValue("", "", "", "", "", txtConfigName.Text)
        End If
        ' The label is updated before the menu reload so that later assign, delete and save calls
        ' act on the new name.
        lblConfigName.Text = txtConfigName.Text
        LoadnavigationMenu()
        CType(RadAjaxManager1, RadAjaxUtils.RadAJAXControl).Alert("Configuration Name Saved successfully")
    End Sub

    Protected Sub btnDeleteConfiguration_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnDeleteConfiguration.Click

        ' Deletion clears both name controls and ViewState("ConfigType"), so later tree clicks
        ' again ask for a selection. The panels and menus are left as they were.
        If lblConfigName.Text <> "" Then
            clsPlugins.DeleteValue("", "", "", lblConfigName.Text)
            lblConfigName.Text = ""
            txtConfigName.Text = ""
            ViewState("ConfigType") = Nothing
            Exit Sub
        Else
            CType(RadAjaxManager1, RadAjaxUtils.RadAJAXControl).Alert("Please Select Configuration")

        End If
    End Sub


    ''' <summary>
    ''' Every ConfigGroup row whose Hostname equals the selected client is given the group from the
    ''' textbox. The menu is not reloaded here, which is why the message asks for a refresh. Any
    ''' exception is caught and its full text is shown in the alert.
    ''' </summary>
    Protected Sub btnChangeGroup_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnChangeGroup.Click
        Try
            If txtGroupName.Text = "" Then
                CType(RadAjaxManager1, RadAjaxUtils.RadAJAXControl).Alert("Please specify group name")
                Exit Sub
            End If

            Dim UpdateStr As String
            Dim GroupName As String
            Dim HostName As String

            GroupName = txtGroupName.Text
            HostName = lblClientName.Text

            ' Quotes in both the group and host values are doubled for the SQL literals.
            UpdateStr = "Update ConfigGroup set GroupName= '" & GroupName.Replace("'", "''") & "' where Hostname= '" & HostName.Replace("'", "''") & "'"
            Dim objDB As New clsDBTransaction()
            objDB.ExecuteNonQuery(UpdateStr)
            objDB = Nothing
            CType(RadAjaxManager1, RadAjaxUtils.RadAJAXControl).Alert("Group change successsfully. Press the refresh button to see effect")

        Catch ex As Exception
            CType(RadAjaxManager1, RadAjaxUtils.RadAJAXControl).Alert("Error occured while changing group " & vbCrLf & ex.ToString)
        End Try


    End Sub

End Class
