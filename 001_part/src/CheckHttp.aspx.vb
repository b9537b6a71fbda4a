' Edits the stored settings of one HTTP-check plugin, either for a single client or for a named
' configuration, as chosen by the ConfigType query value. On first load, ReadValues pulls settings
' and the URL list from the DataSet that clsPlugins.GetData returns into page fields, and
' SetValues copies those fields into the controls. After that, the URL list lives only in
' ListBoxUrls, whose items carry the enabled flag in their Value as "url#True" or "url#False". On
' save, RetrieveValues copies the controls back into the fields and WriteValues stores them, then
' the proxy choice, through clsPlugins.WriteValue.
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Data
Imports System.Web.UI


Partial Class Plugins_CheckHttp
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Plugin key passed to every clsPlugins write and to InsertIntoClientUpdate, so stored rows
    ''' are grouped under this name.
    ''' </summary>
    Public _Name As String = "CheckHttp"
    Friend Hostname As String
    Friend LoadedParameters As Boolean
    Friend CheckSeconds As Int32
    Friend CheckEnabled As Boolean
    Friend LoggingEnabled As Boolean
    Friend myDTFI As System.Globalization.DateTimeFormatInfo
    Friend NotifyEnabled As Boolean
    Friend SMSNotifyEnable As Boolean
    ''' <summary>
    ''' Filled only on the first load in Page_Load, so it is Nothing on postbacks; saving therefore
    ''' works from the controls, not from this DataSet.
    ''' </summary>
    Friend dSet As DataSet
    ''' <summary>
    ''' URL list shared by ReadURLList, RetrieveValues, SetValues and WriteValues; counturl gives
    ''' how many entries are in use, and loops never go past counturl - 1.
    ''' </summary>
    Public myurls() As Url2check
    Public counturl As Integer

#Region "Events of Forms Controls"

    Protected Sub Page_Load(ByVal sender As Object, _
            ByVal e As System.EventArgs) Handles Me.Load

        ' Setup runs only on the first request; on postbacks the controls keep their state,
        ' including the port items added below.
        If (Not IsPostBack) Then

            Dim ConfigType As String = Request.QueryString("ConfigType")
            Dim Group As String
            Dim Client As String
            Dim ConfigName As String
            Dim PluginName As String = Request.QueryString("Pluginname")
            Dim Urlname() As String = CType(Me.ViewState("UrlName"), String())
            Dim i As Integer

            ' A client config is looked up by group and client with an empty config name; any
            ' other type is looked up by config name alone, and the host name box is shown only
            ' for clients.
            If (ConfigType = "Clients") Then
                Group = Request.QueryString("Group")
                Client = Request.QueryString("Client")
                PluginName = Request.QueryString("Pluginname")
                dSet = clsPlugins.GetData(ConfigType, PluginName, Group, Client, "")
                Me.DivHostName.Visible = True
            Else
                ConfigName = Request.QueryString("ConfigName")
                PluginName = Request.QueryString("Pluginname")
                Me.hdnConfigName.Value = ConfigName
                dSet = clsPlugins.GetData(ConfigType, PluginName, "", "", ConfigName)
                Me.DivHostName.Visible = False
            End If

            Me.hdnConfigType.Value = ConfigType
            Me.PluginName.Text = PluginName

            ' Order matters: ReadValues fills the fields from dSet and SetValues then copies those
            ' fields into the controls.
            ReadValues()
            SetValues()
            Me.divInsertURL.Visible = False
            Me.divProxyConfig.Visible = False

            ' Offers ports 0 to 300; btnAdd preselects "80", which ValidateAddURL treats as the
            ' port to leave off the URL.
            For i = 0 To 300
                Me.DropDownPort.Items.Add(New System.Web.UI.WebControls.ListItem(i.ToString, i.ToString))
            Next
        End If
    End Sub
    Protected Sub btnRemoveAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRemoveAll.Click
        Me.ListBoxUrls.Items.Clear()
    End Sub
    Protected Sub btnDisableAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDisableAll.Click

        Dim lst_item As ListItem

        If Me.ListBoxUrls.Items.Count > 0 Then
            For Each lst_item In Me.ListBoxUrls.Items
                ' Rewrites each Value as "text#False", the same encoding BindListBoxUrls and
                ' RetrieveValues split on '#'.
                lst_item.Value = lst_item.Text.Trim.ToString & "#False"
            Next
        End If
        ' Styles are set again after every change because ListItem attributes are not kept in view
        ' state across postbacks.
        BindListBoxUrls()
    End Sub

    Protected Sub btnEnableAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnEnableAll.Click

        Dim lst_item As ListItem

        If Me.ListBoxUrls.Items.Count > 0 Then
            For Each lst_item In Me.ListBoxUrls.Items
                lst_item.Value = lst_item.Text.Trim.ToString & "#True"
            Next
        End If
        BindListBoxUrls()
    End Sub

    Protected Sub btnAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Me.divInsertURL.Visible = True
        Me.DropDownPort.Text = "80"
    End Sub
    Protected Sub btnInsert_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnInsert.Click

        Dim url2checkadd As Url2check
        Dim port_number As Integer
        Dim j As Integer
        Dim url_item As ListItem

        ' An empty or all-space entry is refused with an alert, and the list is restyled before
        ' leaving.
        If URLTextBox.Text.Trim.ToString = "" Then
            Me.PluginAjaxManager.Alert("Please enter the URL")
            BindListBoxUrls()
            Exit Sub
        End If

        url2checkadd = New Url2check
        ' The label text is prefixed to the typed host, with spaces removed and ":port" appended
        ' unless the port is 80.
        url2checkadd.Url = Labelhttp.Text + ValidateAddURL(Me.URLTextBox.Text, DropDownPort.SelectedValue)
        url2checkadd.StatusUrl = Me.CBStatus.Checked

        For j = 0 To Me.ListBoxUrls.Items.Count - 1 'Loop to parse all the rows in the listboxurl.

            ' Case-insensitive match against each existing item's text; a match stops the insert
            ' with an alert, so the list holds no two items that compare equal this way.
            If StrComp(url2checkadd.Url, Me.ListBoxUrls.Items(j).Text.ToString, vbTextCompare) = 0 Then
                Me.PluginAjaxManager.Alert("Url already exist")
                BindListBoxUrls()
                Exit Sub
            End If

        Next
        url_item = New ListItem(url2checkadd.ToString, url2checkadd.ToString & "#" & url2checkadd.StatusUrl.ToString)
        Me.ListBoxUrls.Items.Add(url_item)
        BindListBoxUrls()
        Me.URLTextBox.Text = ""
        url2checkadd = Nothing
        port_number = 0
        Me.divInsertURL.Visible = False
    End Sub

    ''' <summary>
    ''' Removes every space and appends ":port" for any port but 80; for example "my host" with "81"
    ''' gives "myhost:81", while with "80" it gives "myhost".
    ''' </summary>
    Public Function ValidateAddURL(ByVal url As String, ByVal port_number As String) As String
        url = url.Replace(" ", "")

        If (port_number = "80") Then
        Else
            url = url + ":" + port_number
        End If

        Return url
    End Function
    Protected Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        ' Fields are first refreshed from the controls, so what is saved is what the page shows;
        ' only client configs are then passed to InsertIntoClientUpdate with the host name.
        RetrieveValues()
        WriteValues(Me.hdnConfigType.Value)
        If (Me.hdnConfigType.Value = "Clients") Then
            clsPlugins.InsertIntoClientUpdate(Me.Hostname, _Name)
        End If
        BindListBoxUrls()

    End Sub
    ''' <summary>
    ''' Swaps the HTTP panel for the proxy panel; btnProxySettingSave swaps them back without
    ''' writing anything, as proxy values are stored only by btnSave.
    ''' </summary>
    Protected Sub btn_proxy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_proxy.Click
        Me.divHTTPConfig.Visible = False
        Me.divProxyConfig.Visible = True
    End Sub

    Protected Sub btnAssignTo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAssignTo.Click

        ' Client configs pass the host name from the text box, while named configs pass the hidden
        ' config name; both pass the type and the plugin name.
        If (Me.hdnConfigType.Value = "Clients") Then
            Response.Redirect("~/Config/AssignConfiguration.aspx?ConfigType=" + Me.hdnConfigType.Value + "&ClientName=" + Me.txtHostName.Text + "&Pluginname=" + Me.PluginName.Text)
        Else
            Response.Redirect("~/Config/AssignConfiguration.aspx?ConfigType=" + Me.hdnConfigType.Value + "&ConfigName=" + Me.hdnConfigName.Value + "&Pluginname=" + Me.PluginName.Text)
        End If

    End Sub

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Gives each item the red class when its flag after '#' is False and the blue class when it is
    ''' True.
    ''' </summary>
    Private Sub BindListBoxUrls()

        Dim lst_item As ListItem

        If Me.ListBoxUrls.Items.Count > 0 Then
            For Each lst_item In Me.ListBoxUrls.Items
                SetListItemStyle(Convert.ToBoolean(lst_item.Value.ToString.Split("#"c)(1)), lst_item)
            Next
        End If

    End Sub
    Private Sub SetListItemStyle(ByVal Status As Boolean, ByRef litem As ListItem)
        If System.Convert.ToBoolean(Status) = False Then
            litem.Attributes.Add("class", "ListItemRed")
        Else
            litem.Attributes.Add("class", "ListItemBlue")
        End If
    End Sub

    ''' <summary>
    ''' Each setting missing from dSet gets a default: 60 seconds, flags False, and the host name
    ''' from the Client query value. Any exception is swallowed, leaving LoadedParameters False.
    ''' </summary>
    Public Sub ReadValues()
        Try
            Dim Found As Boolean
            Dim i As Int32
            Found = True

            ' Read all settings
            If clsPlugins.ReadValue("CheckSeconds", CheckSeconds, dSet) = False Then
                CheckSeconds = 60
                Found = False
            End If
            If clsPlugins.ReadValue("CheckEnabled", CheckEnabled, dSet) = False Then
                CheckEnabled = False
                Found = False
            End If
            If clsPlugins.ReadValue("LoggingEnabled", LoggingEnabled, dSet) = False Then
                LoggingEnabled = False
                Found = False
            End If
            If clsPlugins.ReadValue("Hostname", Hostname, dSet) = False Then
                Hostname = Request.QueryString("Client")
                Found = False
            End If
            If clsPlugins.ReadValue("NotifyEnabled", NotifyEnabled, dSet) = False Then
                NotifyEnabled = False
                Found = False
            End If
            If clsPlugins.ReadValue("SMSNotifyEnable", SMSNotifyEnable, dSet) = False Then
                SMSNotifyEnable = False
                Found = False
            End If

            i = 0

            ' Without a CountUrl row the URL list stays empty and myurls stays Nothing, which
            ' SetValues checks for.
            If clsPlugins.ReadValue("CountUrl", counturl, dSet) = False Then
            Else
                ReadURLList(CShort(counturl))
            End If

            ' Proxy values are read last and go straight into the proxy controls rather than into
            ' fields.
            ReadProxyParameter()
            LoadedParameters = True

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Builds myurls from rows named "Url..." and "StatusUrl...". Both views are sorted by
    ''' Parameter in the same way, so the nth URL row pairs with the nth status row. Any failure,
    ''' such as fewer rows than counturl, returns False with the entries filled so far.
    ''' </summary>
    Public Function ReadURLList(ByVal counturl As Int16) As Boolean
        Try

            ReDim Preserve Me.myurls(counturl)
            Dim View As DataView = Me.dSet.Tables(0).DefaultView
            With View
                ' The pattern matches only names that start with "Url", so "StatusUrl..." and
                ' "CountUrl" rows are left out of this pass.
                .RowFilter = "Parameter like 'Url%'"
                .Sort = "Parameter"
            End With
            Dim Count As Int32
            For Count = 0 To counturl - 1
                Me.myurls(Count) = New Url2check
                Me.myurls(Count).Url = CStr(View.Item(Count).Item("value"))
            Next
            View.RowFilter = ""
            With View
                .RowFilter = "Parameter like 'StatusUrl%'"
                .Sort = "Parameter"
            End With
            For Count = 0 To counturl - 1
                Me.myurls(Count).StatusUrl = CBool(View.Item(Count).Item("value"))
            Next
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function
    ''' <summary>
    ''' DeleteValue runs with the same host, plugin and config keys before any write. For clients
    ''' the config name argument is empty; otherwise it is the hidden config name. Exceptions are
    ''' swallowed, so a failed write leaves the later values unwritten with no message.
    ''' </summary>
    Public Sub WriteValues(ByVal ConfigType As String)
        Try

            Dim i As Int16

            clsPlugins.DeleteValue(Hostname, _Name, ConfigType, CStr(IIf(ConfigType = "Clients", "", hdnConfigName.Value)))
            clsPlugins.WriteValue(Hostname, _Name, "CheckSeconds", CStr(CheckSeconds), ConfigType, CStr(IIf(ConfigType = "Clients", "", hdnConfigName.Value)))
            clsPlugins.WriteValue(Hostname, _Name, "CheckEnabled", CStr(CheckEnabled), ConfigType, CStr(IIf(ConfigType = "Clients", "", hdnConfigName.Value)))
            clsPlugins.WriteValue(Hostname, _Name, "LoggingEnabled", CStr(LoggingEnabled), ConfigType, CStr(IIf(ConfigType = "Clients", "", hdnConfigName.Value)))
            clsPlugins.WriteValue(Hostname, _Name, "Hostname", Hostname, ConfigType, CStr(IIf(ConfigType = "Clients", "", hdnConfigName.Value)))
            clsPlugins.WriteValue(Hostname, _Name, "NotifyEnabled", CStr(NotifyEnabled), ConfigType, CStr(IIf(ConfigType = "Clients", "", hdnConfigName.Value)))
            clsPlugins.WriteValue(Hostname, _Name, "SMSNotifyEnable", CStr(SMSNotifyEnable), ConfigType, CStr(IIf(ConfigType = "Clients", "", hdnConfigName.Value)))

            ' With an empty list CountUrl is not written, and ReadValues then loads no URLs.
            If counturl <> 0 Then
                clsPlugins.WriteValue(Hostname, _Name, "CountUrl", CStr(counturl), ConfigType, CStr(IIf(ConfigType = "Clients", "", hdnConfigName.Value)))
            End If

            i = 0
            ' Writes "Url0"/"StatusUrl0" through "UrlN-1"/"StatusUrlN-1", the names ReadURLList
            ' filters on; with counturl 0 the loop runs zero times.
            For i = 0 To CShort(counturl - 1)
                clsPlugins.WriteValue(Hostname, _Name, "Url" + i.ToString, Me.myurls(i).Url.ToString, ConfigType, CStr(IIf(ConfigType = "Clients", "", hdnConfigName.Value)))
                clsPlugins.WriteValue(Hostname, _Name, "StatusUrl" + i.ToString, Me.myurls(i).StatusUrl.ToString, ConfigType, CStr(IIf(ConfigType = "Clients", "", hdnConfigName.Value)))
            Next

            WriteProxyParemeter(ConfigType)

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Copies the controls into the fields and rebuilds myurls from ListBoxUrls, growing it by one
    ''' entry per item. An empty list leaves myurls Nothing and counturl 0; a failure returns False
    ''' with the fields set so far.
    ''' </summary>
    Private Function RetrieveValues() As Boolean
        Try
            Dim i As Int32

            Hostname = Me.txtHostName.Text
            CheckSeconds = Me.UcFrequency1.CheckSeconds
            CheckEnabled = Me.CheckBox1.Checked
            LoggingEnabled = Me.CheckBox2.Checked
            NotifyEnabled = Me.CheckBox4.Checked
            SMSNotifyEnable = Me.chkSMSNotify.Checked

            myurls = Nothing
            counturl = Me.ListBoxUrls.Items.Count

            For i = 0 To counturl - 1
                ReDim Preserve myurls(i)
                myurls(i) = New Url2check
                myurls(i).Url = Me.ListBoxUrls.Items(i).Text.ToString
                myurls(i).StatusUrl = Convert.ToBoolean(Me.ListBoxUrls.Items(i).Value.ToString.Split("#"c)(1))
            Next

            RetrieveValues = True
        Catch ex As Exception
            RetrieveValues = False
        End Try
    End Function
    ''' <summary>
    ''' Pushes the fields into the controls and rebuilds the list from myurls; any exception is
    ''' swallowed, which can leave the list partly filled.
    ''' </summary>
    Private Sub SetValues()
        Try
            Dim m As Integer
            Dim urlListItem As ListItem

            Me.UcFrequency1.CheckSeconds = CheckSeconds
            Me.CheckBox1.Checked = CheckEnabled
            Me.CheckBox2.Checked = LoggingEnabled
            Me.txtHostName.Text = Hostname
            Me.CheckBox4.Checked = NotifyEnabled
            Me.chkSMSNotify.Checked = SMSNotifyEnable
            Me.ListBoxUrls.Items.Clear()

            If myurls IsNot Nothing Then
                For m = 0 To counturl - 1
                    urlListItem = New ListItem(myurls(m).ToString, myurls(m).ToString & "#" & myurls(m).StatusUrl.ToString)
                    Me.ListBoxUrls.Items.Add(urlListItem)
                Next
                BindListBoxUrls()
            End If

        Catch ex As Exception

        End Try
    End Sub

    Protected Sub btnProxySettingSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnProxySettingSave.Click
        Me.divHTTPConfig.Visible = True
        Me.divProxyConfig.Visible = False
    End Sub
    ''' <summary>
    ''' Stored "Proxy" text is matched against each radio button's Text, so only a button whose Text
    ''' equals the stored value is checked; with no stored value "None" is used.
    ''' </summary>
    Private Sub ReadProxyParameter()

        Dim sret As String = ""

        If (clsPlugins.ReadValue("Proxy", sret, Me.dSet) = False) Then sret = "None"

        If sret = Me.RB_None.Text Then
            Me.RB_None.Checked = True
        Else
            Me.RB_None.Checked = False
        End If

        If sret = Me.RB_BrowserSettings.Text Then
            Me.RB_BrowserSettings.Checked = True
        Else
            Me.RB_BrowserSettings.Checked = False
        End If

        ' Address, port and auth are loaded only for the manual choice. User and password are read
        ' whenever the ProxyAuthenticated row exists, whatever its value.
        If sret = Me.RB_Manually.Text Then
            Me.RB_Manually.Checked = True
            If (clsPlugins.ReadValue("ProxyAddress", Me.txtAddress.Text, Me.dSet) = False) Then Me.txtAddress.Text = ""
            If (clsPlugins.ReadValue("ProxyPort", Me.txtPort.Text, Me.dSet) = False) Then Me.txtPort.Text = ""

            If (clsPlugins.ReadValue("ProxyAuthenticated", Me.chkbox_auth.Checked, Me.dSet) = False) Then
                Me.chkbox_auth.Checked = False
            Else
                If (clsPlugins.ReadValue("ProxyUser", Me.txtUsername.Text, Me.dSet) = False) Then Me.txtUsername.Text = ""
                If (clsPlugins.ReadValue("ProxyPassword", Me.txtPassword.Text, Me.dSet) = False) Then Me.txtPassword.Text = ""

            End If
        Else
            Me.RB_Manually.Checked = False
        End If

    End Sub
    ''' <summary>
    ''' Writes "Proxy" as the Text of the checked radio button, so ReadProxyParameter can match it
    ''' back. Address and port are added only for the manual choice, and user, password and
    ''' ProxyAuthenticated only when auth is checked. With auth unchecked no ProxyAuthenticated row
    ''' is written, and reading then leaves the box unchecked.
    ''' </summary>
    Private Sub WriteProxyParemeter(ByVal ConfigType As String)

        Try
            If Me.RB_None.Checked = True Then clsPlugins.WriteValue(Hostname, _Name, "Proxy", Me.RB_None.Text, ConfigType, CStr(IIf(ConfigType = "Clients", "", hdnConfigName.Value)))
            If Me.RB_BrowserSettings.Checked = True Then clsPlugins.WriteValue(Hostname, _Name, "Proxy", Me.RB_BrowserSettings.Text, ConfigType, CStr(IIf(ConfigType = "Clients", "", hdnConfigName.Value)))

            If Me.RB_Manually.Checked = True Then

                clsPlugins.WriteValue(Hostname, _Name, "Proxy", Me.RB_Manually.Text, ConfigType, CStr(IIf(ConfigType = "Clients", "", hdnConfigName.Value)))
                clsPlugins.WriteValue(Hostname, _Name, "ProxyAddress", Me.txtAddress.Text, ConfigType, CStr(IIf(ConfigType = "Clients", "", hdnConfigName.Value)))
                clsPlugins.WriteValue(Hostname, _Name, "ProxyPort", Me.txtPort.Text, ConfigType, CStr(IIf(ConfigType = "Clients", "", hdnConfigName.Value)))

                If Me.chkbox_auth.Checked = True Then

                    clsPlugins.WriteValue(Hostname, _Name, "ProxyUser", Me.txtUsername.Text, ConfigType, CStr(IIf(ConfigType = "Clients", "", hdnConfigName.Value)))
                    clsPlugins.WriteValue(Hostname, _Name, "ProxyPassword", Me.txtPassword.Text, ConfigType, CStr(IIf(ConfigType = "Clients", "", hdnConfigName.Value)))
                    clsPlugins.WriteValue(Hostname, _Name, "ProxyAuthenticated", CStr(Me.chkbox_auth.Checked), ConfigType, CStr(IIf(ConfigType = "Clients", "", hdnConfigName.Value)))

                End If

            End If

        Catch ex As Exception
            MsgBox(ex.Message.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' The user and password boxes follow the auth box only while the manual proxy choice is
    ''' checked.
    ''' </summary>
    Protected Sub chkbox_auth_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkbox_auth.CheckedChanged
        If Me.RB_Manually.Checked = True Then
            Me.txtUsername.Enabled = Me.chkbox_auth.Checked
            Me.txtPassword.Enabled = Me.chkbox_auth.Checked
        End If
    End Sub
    ''' <summary>
    ''' Address, port and the auth box are usable only while the manual choice is checked.
    ''' </summary>
    Protected Sub RB_Manually_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RB_Manually.CheckedChanged
        Me.txtAddress.Enabled = Me.RB_Manually.Checked
        Me.txtPort.Enabled = Me.RB_Manually.Checked
        Me.chkbox_auth.Enabled = Me.RB_Manually.Checked
    End Sub

#End Region

#Region "Buttons Actions"

    ''' <summary>
    ''' Rebuilds the selected item's Value as "text#True" only when it was disabled; with nothing
    ''' selected only the styles are refreshed.
    ''' </summary>
    Protected Sub btnEnable_Click1(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnEnable.Click
        If Me.ListBoxUrls.SelectedIndex >= 0 Then
            Dim url2check_enable As Url2check

            url2check_enable = New Url2check
            url2check_enable.Url = Me.ListBoxUrls.SelectedItem.Text.ToString
            url2check_enable.StatusUrl = CBool(Me.ListBoxUrls.SelectedItem.Value.ToString.Split("#"c)(1))

            If url2check_enable.StatusUrl = False Then
                Try
                    url2check_enable.StatusUrl = True
                    Me.ListBoxUrls.SelectedItem.Value = url2check_enable.Url.ToString & "#" & url2check_enable.StatusUrl.ToString
                Catch ex As Exception

                End Try
                url2check_enable = Nothing
            End If
        End If
        BindListBoxUrls()
    End Sub
    ''' <summary>
    ''' Mirrors btnEnable: an enabled selected item gets its Value rebuilt as "text#False".
    ''' </summary>
    Protected Sub btnDisable_Click1(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnDisable.Click
        If Me.ListBoxUrls.SelectedIndex >= 0 Then
            Dim url2check_disable As Url2check

            url2check_disable = New Url2check
            url2check_disable.Url = Me.ListBoxUrls.SelectedItem.Text.ToString
            url2check_disable.StatusUrl = CBool(Me.ListBoxUrls.SelectedItem.Value.ToString.Split("#"c)(1))

            If url2check_disable.StatusUrl = True Then
                Try
                    url2check_disable.StatusUrl = False
                    Me.ListBoxUrls.SelectedItem.Value = url2check_disable.Url.ToString & "#" & url2check_disable.StatusUrl.ToString
                Catch ex As Exception

                End Try
                url2check_disable = Nothing
            End If
        End If
        BindListBoxUrls()
    End Sub
    ''' <summary>
    ''' Removes the selected item; with no selection nothing changes apart from the restyling.
    ''' </summary>
    Protected Sub btnRemove_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnRemove.Click
        If (Me.ListBoxUrls.SelectedIndex >= 0) Then
            Me.ListBoxUrls.Items.RemoveAt(Me.ListBoxUrls.SelectedIndex)
        End If
        BindListBoxUrls()
    End Sub
    Protected Sub btnBrowse_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnBrowse.Click
        If Me.ListBoxUrls.SelectedIndex >= 0 Then

        End If
        BindListBoxUrls()
    End Sub

    Protected Sub btnEdit_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnEdit.Click

        If Me.ListBoxUrls.SelectedIndex >= 0 Then

            Dim temp_port_number As Int16
            Dim Url_name As String

            Url_name = Me.ListBoxUrls.SelectedItem.Text.ToString
            Url_name = Url_name.Replace("http://", "")

            temp_port_number = 80

            If Url_name.IndexOf(":") > -1 Then
                temp_port_number = Convert.ToInt16(Url_name.Substring(Url_name.IndexOf(":") + 1, Url_name.Length - Url_name.IndexOf(":") - 1))
                Url_name = Url_name.Substring(0, Url_name.IndexOf(":"))
            End If

            Me.URLTextBox.Text = Url_name
            Me.DropDownPort.SelectedValue = CStr(CInt(temp_port_number))
            Me.CBStatus.Checked = Convert.ToBoolean(Me.ListBoxUrls.SelectedItem.Value.ToString.Split("#"c)(1))
            Me.divInsertURL.Visible = True
            Me.ListBoxUrls.Items.RemoveAt(Me.ListBoxUrls.SelectedIndex)
        End If

        BindListBoxUrls()
    End Sub

#End Region

End Class
