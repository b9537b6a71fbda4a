' Runs the site setup page: one MultiView switches between database, registration, client-removal
' and proxy panels, each filled from the shared ApplicationConfiguration settings or a clsLiceance
' object. Edited values are written back through ApplicationConfiguration.SaveSettings. The first
' request picks a panel from the Type query string, and later panel changes arrive as Ajax
' requests that name the tree node clicked. Database handlers test the connection with
' clsDBTransaction and create the database with clsDatabaseSetup before saving. Registration
' handlers ask a remote web service for keys, optionally through the proxy typed on the page, then
' store them and sign the user in with forms authentication.
Imports System.Net
Imports System.Web
Imports System.Web.UI.Page
Imports System.Web.UI.WebControls
Imports System.Web.Security
Imports Telerik.WebControls
Imports System.Web.Services
Imports System.Web.Services.Protocols

Partial Public Class SiteConfiguration
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Each member's position is used directly as the MultiView view index: Database 0,
    ''' Registration 1, RemoveClient 2, ProxySetting 3. The views must stay in this order, or the
    ''' handlers below will show the wrong panel.
    ''' </summary>
    Private Enum ConfigurationType
        Database
        Registration
        RemoveClient
        ProxySetting
    End Enum
    ''' <summary>
    ''' Selects which remote method the shared web-service routine invokes: GetKeys requests a trial
    ''' through RegisterTrial, and GetKey2 requests the second key using the first.
    ''' </summary>
    Public Enum HMSiteCall
        GetKey2
        GetKeys
    End Enum


    ''' <summary>
    ''' Initial panel setup happens only on the first request, because later panel changes come
    ''' through the Ajax handler. The blur handlers at the end are attached on every request,
    ''' postbacks included.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        If Me.Page.IsPostBack = False Then

            ' A missing Type parameter yields Nothing, and VB's = operator treats Nothing as equal
            ' to an empty string. So an absent Type and a blank Type both fall back to
            ' Registration.
            Dim type As String = Request.QueryString("Type")
            If type = "" Then
                type = "Registration"
            End If


            If type = "Registration" Then
                lblName.Text = "Registration"
                Dim oLicense As New clsLiceance()

                ' Uses non-short-circuit And, so all three conditions are evaluated. The
                ' registration form is skipped only when the license is valid, registered and no
                ' user is signed in yet.
                If oLicense.IsExpired = False And oLicense.IsRegistred = True And System.Web.HttpContext.Current.User.Identity.Name.ToString() = "" Then
                    ' Issues the forms authentication ticket for the configured email address. The
                    ' explicit redirect that follows then decides where the browser goes.
                    System.Web.Security.FormsAuthentication.RedirectFromLoginPage(ApplicationConfiguration.Email.ToString(), False)
                    ' The ReturnURL is followed only when IsLocalUrl accepts it; otherwise the
                    ' user lands on the configuration default page.
                    If Request.QueryString("ReturnURL") IsNot Nothing AndAlso IsLocalUrl(Request.QueryString("ReturnURL")) Then
                        Dim returnurl1 As String = Request.QueryString("ReturnURL")
                        Response.Redirect(returnurl1)
                    Else
                        Response.Redirect("~/Config/Default.aspx")
                    End If
                Else
                    ' Reached when the license is expired, unregistered, or a user is already
                    ' signed in. The stored license values and its error message are shown for
                    ' editing.
                    txtCompanyName.Text = oLicense.ComapanyName
                    txtEmail.Text = oLicense.Email
                    txtKey1.Text = oLicense.Key1
                    txtKey2.Text = oLicense.Key2
                    ltrStatus.Text = oLicense.ErrorMessage

                    multiViewSiteConfiguration.ActiveViewIndex = ConfigurationType.Registration
                End If


            Else
                ' Any Type other than Registration lands here. For example, Type=Database or
                ' Type=abc both show the database panel with the Create Database button visible.
                lblName.Text = "Database"
                multiViewSiteConfiguration.ActiveViewIndex = ConfigurationType.Database
                btnCreateDatabase.Visible = True
                ltrStatus.Text = "Database parameter was not found or can not connect to database <br/>If you want to create database please click on Create Database buttoon"
                txtServerName.Text = ApplicationConfiguration.ServerName
                txtDatabaseName.Text = ApplicationConfiguration.DatabaseName
                txtDatabaseUserName.Text = ApplicationConfiguration.DatabaseUserName
                ' A password-mode TextBox does not render its Text, so the stored password is
                ' pushed into the value attribute to keep it in the field.
                txtDatabasePassword.Attributes.Add("value", ApplicationConfiguration.DatabasePassword)
                cmbAuthentication.SelectedIndex = ApplicationConfiguration.AuthMode
            End If
        End If
        ' Client script re-evaluates which registration buttons are enabled whenever one of these
        ' four fields loses focus.
        txtCompanyName.Attributes.Add("onBlur", "EnableDisableControl();")
        txtEmail.Attributes.Add("onBlur", "EnableDisableControl();")
        txtKey1.Attributes.Add("onBlur", "EnableDisableControl();")
        txtKey2.Attributes.Add("onBlur", "EnableDisableControl();")
    End Sub
#Region "Ajax Events"
    ''' <summary>
    ''' The Ajax argument is a newline-separated list. For example,
    ''' "tvSiteConfiguration\r\nProxySetting" is normalised to LF and split into
    ''' {"tvSiteConfiguration", "ProxySetting"} before being routed to BindConfiguration.
    ''' </summary>
    Public Sub AjaxManager1_AjaxRequest(ByVal sender As Object, ByVal e As Telerik.WebControls.AjaxRequestEventArgs)

        Dim strContent1 As String = e.Argument.Replace(vbCrLf, vbLf)

        Dim arrargs() As String = strContent1.Split(Chr(10))

        BindConfiguration(arrargs)

    End Sub
#End Region
#Region "Private Methods"
    Private Shared Function IsLocalUrl(ByVal url As String) As Boolean
        If String.IsNullOrEmpty(url) Then Return False
        If url.StartsWith("//") OrElse url.StartsWith("/\") OrElse url.StartsWith("\") Then Return False
        Return Uri.IsWellFormedUriString(url, UriKind.Relative)
    End Function
    ''' <summary>
    ''' Switches the panel for a tree click and fills it from the current settings. When the first
    ''' element is tvSiteConfiguration, args must contain at least two elements. Unknown node names
    ''' leave the current view unchanged.
    ''' </summary>
    Private Sub BindConfiguration(ByVal args() As String)

        ViewState("EventArgs") = args

        ' Only requests raised by the tvSiteConfiguration tree are acted on; any other source is
        ' ignored.
        If args(0).ToString() = "tvSiteConfiguration" Then
            Select Case args(1).ToString()
                Case "Database"
                    multiViewSiteConfiguration.ActiveViewIndex = ConfigurationType.Database
                    ' Expects the master page to contain a Literal named ltrHeaderText; if it is
                    ' missing, FindControl returns Nothing and setting Text throws.
                    Dim ltrheading As Literal = CType(Master.FindControl("ltrHeaderText"), Literal)
                    ltrheading.Text = "Site Configuration"
                    txtServerName.Text = ApplicationConfiguration.ServerName
                    txtDatabaseName.Text = ApplicationConfiguration.DatabaseName
                    txtDatabaseUserName.Text = ApplicationConfiguration.DatabaseUserName
                    txtDatabasePassword.Attributes.Add("value", ApplicationConfiguration.DatabasePassword)
                    cmbAuthentication.SelectedIndex = ApplicationConfiguration.AuthMode
                    ' User name and password apply only to SQL Server authentication; in the other
                    ' mode they are disabled so the integrated login is used.
                    If ApplicationConfiguration.AuthMode = ApplicationConfiguration.AuthenticationMode.SQLServer Then
                        txtDatabaseUserName.Enabled = True
                        txtDatabasePassword.Enabled = True
                    Else
                        txtDatabaseUserName.Enabled = False
                        txtDatabasePassword.Enabled = False
                    End If

                    ' Lets client script toggle the credential fields when the authentication mode
                    ' changes, without a postback.
                    cmbAuthentication.Attributes.Add("OnChange", "OnSelectedIndexChanged(this)")
                    ' Opening the panel from the tree hides Create Database. It reappears only
                    ' after a failed connection test.
                    btnCreateDatabase.Visible = False
                    lblName.Text = "Database"

                Case "Registration"
                    lblName.Text = "Registration"
                    Dim oLicense As New clsLiceance()

                    txtCompanyName.Text = oLicense.ComapanyName
                    txtEmail.Text = oLicense.Email
                    txtKey1.Text = oLicense.Key1
                    txtKey2.Text = oLicense.Key2
                    ltrStatus.Text = oLicense.ErrorMessage

                    multiViewSiteConfiguration.ActiveViewIndex = ConfigurationType.Registration

                Case "RemoveClient"
                    lblName.Text = "Remove Client"
                    ' The client tree is reloaded each time the panel opens, so it reflects the
                    ' current data.
                    BindRemoveClientTreeView()
                    multiViewSiteConfiguration.ActiveViewIndex = ConfigurationType.RemoveClient

                Case "ProxySetting"
                    lblName.Text = "Proxy Setting"
                    multiViewSiteConfiguration.ActiveViewIndex = ConfigurationType.ProxySetting

                    txtProxyServer.Text = ApplicationConfiguration.ProxyServer
                    txtProxyPort.Text = ApplicationConfiguration.ProxyPort
                    chkProxyAuthenticated.Checked = ApplicationConfiguration.ProxyAuthenticated
                    txtProxyUserName.Text = ApplicationConfiguration.ProxyUserName
                    txtProxyPassword.Attributes.Add("value", ApplicationConfiguration.ProxyPassword)

                    If chkProxyAuthenticated.Checked = False Then
                        txtProxyUserName.Enabled = False
                        txtProxyPassword.Enabled = False
                    Else
                        txtProxyUserName.Enabled = True
                        txtProxyPassword.Enabled = True
                    End If

                    chkProxyAuthenticated.Attributes.Add("onClick", "OnCheckedChange(this)")

            End Select
        End If
    End Sub
#End Region
#Region "Database Configuration"

    ''' <summary>
    ''' Tries the entered connection settings without saving them. Create Database is offered only
    ''' when the test fails.
    ''' </summary>
    Protected Sub btnTestDatabaseConnection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTestDatabaseConnection.Click

        Dim oTestDBConnection As New clsDBTransaction()
        Dim IsConnectionSuccess As Boolean = oTestDBConnection.TestConnection(txtServerName.Text.Trim().ToString(), txtDatabaseName.Text.Trim().ToString(), cmbAuthentication.SelectedIndex, _
                                                                           txtDatabaseUserName.Text.Trim().ToString(), txtDatabasePassword.Text.Trim().ToString())

        If IsConnectionSuccess Then
            ltrStatus.Text = "Test connection successful !!"
            ltrStatus.ForeColor = Drawing.Color.Green
            btnCreateDatabase.Visible = False

        Else
            ltrStatus.Text = "Test connection failed !! <br/>If you want to create database please click on Create Database buttoon"
            ltrStatus.ForeColor = Drawing.Color.Red
            btnCreateDatabase.Visible = True
        End If
        ' Re-applies the typed password to the value attribute so the field is not blank after
        ' this postback.
        txtDatabasePassword.Attributes.Add("value", txtDatabasePassword.Text.Trim().ToString())
    End Sub
    ''' <summary>
    ''' Validates the form, then creates the database if it cannot be reached. The settings are
    ''' saved and the user is redirected only when the database is reachable or was created.
    ''' </summary>
    Protected Sub btnSaveDatabaseConfiguration_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveDatabaseConfiguration.Click

        Try
            If txtServerName.Text.Trim().ToString() = "" Then
                SiteConfigAjaxManager.Alert("Missing Server name")
                Exit Sub
            End If

            If txtDatabaseName.Text.Trim().ToString() = "" Then
                SiteConfigAjaxManager.Alert("Missing Database name")
                Exit Sub
            End If

            ' Index 1 means SQL Server logins, so a user name and password are required; index 0
            ' skips these checks.
            If cmbAuthentication.SelectedIndex = 1 Then
                If txtDatabaseUserName.Text.Trim().ToString() = "" Then
                    SiteConfigAjaxManager.Alert("Missing Database User name")
                    Exit Sub
                End If

                If txtDatabasePassword.Text.Trim().ToString() = "" Then
                    SiteConfigAjaxManager.Alert("Missing Database Password")
                    Exit Sub
                End If
            End If

            ' The connection test decides whether the database must be created before the settings
            ' can be saved.
            Dim oTestDBConnection As New clsDBTransaction()
            Dim IsConnectionSuccess As Boolean = oTestDBConnection.TestConnection(txtServerName.Text.Trim().ToString(), txtDatabaseName.Text.Trim().ToString(), cmbAuthentication.SelectedIndex, _
                                                                               txtDatabaseUserName.Text.Trim().ToString(), txtDatabasePassword.Text.Trim().ToString())
            Dim oDBSetup As New clsDatabaseSetup()


            oDBSetup.ServerName = txtServerName.Text.Trim().ToString()
            oDBSetup.DatabaseName = txtDatabaseName.Text.Trim().ToString()
            oDBSetup.DBUserName = txtDatabaseUserName.Text.Trim().ToString()
            oDBSetup.DBPassword = txtDatabasePassword.Text.Trim().ToString()
            ' Index 0 maps to integrated security; any other index uses the supplied credentials.
            If cmbAuthentication.SelectedIndex = 0 Then
                oDBSetup.UseIntegratedSecurity = True
            Else
                oDBSetup.UseIntegratedSecurity = False
            End If

            Dim IsCreate As Boolean = False
            ' If the database is unreachable, saving depends on a successful creation; on failure
            ' the setup error is shown and nothing is saved.
            If IsConnectionSuccess = False Then

                If oDBSetup.CreateDatabase() Then
                    IsCreate = True
                Else
                    IsCreate = False
                    ltrStatus.Text = oDBSetup.ErrorMessage
                    ltrStatus.ForeColor = Drawing.Color.Red
                End If

            Else
                ' When the connection already works, CreateDatabase still runs, but its result
                ' does not block saving.
                IsCreate = True
                oDBSetup.CreateDatabase()
            End If

            If IsCreate Then
                ApplicationConfiguration.ServerName = txtServerName.Text.Trim().ToString()
                ApplicationConfiguration.DatabaseName = txtDatabaseName.Text.Trim().ToString()
                ApplicationConfiguration.DatabaseUserName = txtDatabaseUserName.Text.Trim().ToString()
                ApplicationConfiguration.DatabasePassword = txtDatabasePassword.Text.Trim().ToString()
                ApplicationConfiguration.AuthMode = cmbAuthentication.SelectedIndex

                ' The new settings take effect in ApplicationConfiguration first and are then
                ' persisted. On success the user moves on to Configure.aspx; otherwise the save
                ' error is shown.
                If ApplicationConfiguration.SaveSettings() Then
                    Response.Redirect("~/Config/Configure.aspx")
                Else
                    ltrStatus.Text = ApplicationConfiguration.ErrorMessage
                    ltrStatus.ForeColor = Drawing.Color.Red
                End If
            End If

        Catch ex As Exception
            ltrStatus.Text = "Error while seving settings !!!"
            ltrStatus.ForeColor = Drawing.Color.Red
        End Try


    End Sub
    ''' <summary>
    ''' Creates the database directly from the form values, without the validation done by the save
    ''' handler. The settings are saved only if creation succeeds.
    ''' </summary>
    Protected Sub btnCreateDatabase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCreateDatabase.Click
        Dim oDBSetup As New clsDatabaseSetup()
        Try
            oDBSetup.ServerName = txtServerName.Text.Trim().ToString()
            oDBSetup.DatabaseName = txtDatabaseName.Text.Trim().ToString()
            oDBSetup.DBUserName = txtDatabaseUserName.Text.Trim().ToString()
            oDBSetup.DBPassword = txtDatabasePassword.Text.Trim().ToString()
            If cmbAuthentication.SelectedIndex = 0 Then
                oDBSetup.UseIntegratedSecurity = True
            Else
                oDBSetup.UseIntegratedSecurity = False
            End If

            ' Settings are copied into ApplicationConfiguration only after creation succeeds, so a
            ' failed attempt leaves the previous connection settings untouched.
            If oDBSetup.CreateDatabase() Then
                ApplicationConfiguration.ServerName = txtServerName.Text.Trim().ToString()
                ApplicationConfiguration.DatabaseName = txtDatabaseName.Text.Trim().ToString()
                ApplicationConfiguration.DatabaseUserName = txtDatabaseUserName.Text.Trim().ToString()
                ApplicationConfiguration.DatabasePassword = txtDatabasePassword.Text.Trim().ToString()
                ApplicationConfiguration.AuthMode = cmbAuthentication.SelectedIndex

                If ApplicationConfiguration.SaveSettings() Then
                    ltrStatus.Text = "Database Creation successfully !!"
                    ltrStatus.ForeColor = Drawing.Color.Green
                    Response.Redirect("~/Config/Configure.aspx")
                Else
                    ltrStatus.Text = ApplicationConfiguration.ErrorMessage
                    ltrStatus.ForeColor = Drawing.Color.Red
                End If


            Else
                ltrStatus.Text = oDBSetup.ErrorMessage
                ltrStatus.ForeColor = Drawing.Color.Red
            End If

        Catch ex As Exception
            ' Any exception is reported with the setup object's own ErrorMessage rather than the
            ' exception text.
            ltrStatus.Text = oDBSetup.ErrorMessage
            ltrStatus.ForeColor = Drawing.Color.Red
        Finally
            oDBSetup = Nothing
        End Try

    End Sub

#End Region
#Region "Registration"
    ''' <summary>
    ''' Requests trial keys from the remote service.
    ''' </summary>
    Protected Sub btnGetKeys_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetKeys.Click
        CallPelveNia(HMSiteCall.GetKeys)
    End Sub
    ''' <summary>
    ''' Requests the second key, sending the first key already entered.
    ''' </summary>
    Protected Sub btnGetKey2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetKey2.Click
        CallPelveNia(HMSiteCall.GetKey2)
    End Sub
    ''' <summary>
    ''' Stores the entered company, email and keys through clsLiceance. On success the user is
    ''' signed in; otherwise the license error is shown.
    ''' </summary>
    Protected Sub btnSubmitRegistration_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSubmitRegistration.Click
        Dim oLicense As New clsLiceance()
        Try
            If oLicense.Store(txtCompanyName.Text.Trim(), txtEmail.Text.Trim(), txtKey1.Text.Trim(), txtKey2.Text.Trim()) Then
                ltrStatus.Text = "Thank you for registring with PelveNia !!"
                ltrStatus.ForeColor = Drawing.Color.Green
                ' Issues the forms ticket for the configured email and redirects to the return URL
                ' or the default page.
                FormsAuthentication.RedirectFromLoginPage(ApplicationConfiguration.Email, False)
            Else
                ltrStatus.Text = oLicense.ErrorMessage
                ltrStatus.ForeColor = Drawing.Color.Red
            End If

        Catch ex As Exception
            ltrStatus.Text = ex.Message
            ltrStatus.ForeColor = Drawing.Color.Red
        End Try
    End Sub
    ''' <summary>
    ''' Calls the remote registration service and shows its reply in the status literal. Any
    ''' exception, including a bad proxy port, is caught and its message shown in red.
    ''' </summary>
    Public Sub CallPelveNia(ByVal callType As HMSiteCall)
        Try
            ' Nothing is sent until the EULA checkbox is ticked.
            If chkEULA.Checked = False Then
                SiteConfigAjaxManager.Alert("Please read the EULA and check the I Agree CheckBox !!")
                Exit Sub
            End If

            Dim uniqueNo As String = ApplicationConfiguration.UniqueNo

            ' The installation's unique number is generated once and kept in
            ' ApplicationConfiguration, so later calls send the same value.
            If uniqueNo = "" Then
                uniqueNo = clsUniqueNo.UniqueNo()
                ApplicationConfiguration.UniqueNo = uniqueNo
            End If

            ' If generation also returned an empty string, the service is not contacted and an
            ' error is shown instead.
            If uniqueNo <> "" Then
                Dim objHM As New HMSite.WebService()
                Dim strStatus As String = ""


                ' The service address comes from SiteUtility rather than the proxy's compiled-in
                ' URL.
                objHM.Url = SiteUtility.HMSiteURL

                ' Uses the proxy values currently typed on the page, not the saved settings. No
                ' proxy is set unless both server and port are filled in.
                If Trim(txtProxyServer.Text.Trim().ToString()) <> "" And Trim(txtProxyPort.Text.Trim().ToString()) <> "" Then
                    'provide the proxy settings here
                    Dim p As System.Net.WebProxy = Nothing

                    If txtProxyServer.Text.Trim() <> "" And txtProxyPort.Text.Trim <> "" Then
                        ' The port text is converted with CType. "8080" becomes 8080, while "abc"
                        ' throws an exception that is reported by the Catch below.
                        p = New System.Net.WebProxy((txtProxyServer.Text.Trim().ToString()), CType(txtProxyPort.Text.Trim().ToString(), Integer))
                    ElseIf txtProxyServer.Text.Trim() <> "" Then
                        p = New System.Net.WebProxy((txtProxyServer.Text.Trim().ToString()))
                    End If

                    If p IsNot Nothing Then
                        objHM.Proxy = p

                        ' Credentials are attached only when the authenticated box is ticked;
                        ' otherwise the proxy is used anonymously.
                        If chkProxyAuthenticated.Checked Then
                            Dim criede As New System.Net.NetworkCredential(txtProxyUserName.Text.Trim().ToString(), txtProxyPassword.Text.Trim().ToString())
                            objHM.Proxy.Credentials = criede
                        End If
                    End If
                End If

                If callType = HMSiteCall.GetKey2 Then
                    strStatus = objHM.GetKey2(txtCompanyName.Text.Trim(), txtEmail.Text.Trim(), txtKey1.Text.Trim(), uniqueNo)
                ElseIf callType = HMSiteCall.GetKeys Then
                    strStatus = objHM.RegisterTrial(txtCompanyName.Text.Trim(), txtEmail.Text.Trim(), uniqueNo)

                End If

                ' A reply starting with "ERROR: " is shown in red. Any other reply, including an
                ' empty one, is treated as success and shown in green.
                If strStatus.StartsWith("ERROR: ") = True Then
                    ltrStatus.Text = strStatus
                    ltrStatus.ForeColor = Drawing.Color.Red
                Else
                    ltrStatus.Text = strStatus
                    ltrStatus.ForeColor = Drawing.Color.Green
                End If

                ' Releases the service proxy once the reply has been handled.
                If Not (objHM Is Nothing) Then
                    objHM.Dispose()
                    objHM = Nothing
                End If
            Else
                ltrStatus.Text = "Can not retrive the unique no. Please contact PelveNia !!"
                ltrStatus.ForeColor = Drawing.Color.Red
            End If
        Catch ex As Exception
            ltrStatus.Text = ex.Message
            ltrStatus.ForeColor = Drawing.Color.Red
        End Try
    End Sub

#End Region
#Region "Remove Client"
    ''' <summary>
    ''' Fills the client tree through Menu2 using the "Configure" and "Clients" arguments.
    ''' </summary>
    Private Sub BindRemoveClientTreeView()
        Dim objMenuClass As New Menu2()
        objMenuClass.Load("Configure", tvclients, "Clients")
    End Sub
    Protected Sub btnRemoveClient_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveClient.Click
        ' Nothing is deleted unless at least one client is ticked; an empty selection produces a
        ' prompt instead.
        Dim _arrList As ArrayList = GetCheckedClient()

        If _arrList.Count > 0 Then
            Dim deletedata As New clsDeleteClientData()

            ' After a successful delete the tree is rebuilt, so the removed clients disappear from
            ' the list.
            If deletedata.DeleteClients(_arrList) = True Then
                ltrStatus.Text = "Clients Deleted Successfully !!"
                ltrStatus.ForeColor = Drawing.Color.Green
                BindRemoveClientTreeView()
            Else
                ltrStatus.Text = "Error while deleting client data !!"
                ltrStatus.ForeColor = Drawing.Color.Red
            End If
        Else
            ltrStatus.Text = "Please select the client to remove !!"
            ltrStatus.ForeColor = Drawing.Color.Red


        End If
    End Sub
    ''' <summary>
    ''' Walks only the grandchildren of the first root node (root, then group, then client) and
    ''' collects the trimmed text of each checked one. Checked group or root nodes are ignored. The
    ''' tree must have at least one root node.
    ''' </summary>
    Private Function GetCheckedClient() As ArrayList
        Dim _client As New ArrayList()

        For Each node As RadTreeNode In tvclients.Nodes(0).Nodes
            For Each subNode As RadTreeNode In node.Nodes
                If subNode.Checked Then
                    _client.Add(subNode.Text.Trim())
                End If
            Next
        Next
        Return _client
    End Function
#End Region
#Region "Proxy Setting"
    ''' <summary>
    ''' Copies the proxy fields into ApplicationConfiguration and persists them. The port is kept as
    ''' text, and its number is checked only when a service call uses it.
    ''' </summary>
    Protected Sub btnSaveProxySettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveProxySettings.Click
        ApplicationConfiguration.ProxyServer = txtProxyServer.Text.Trim().ToString()
        ApplicationConfiguration.ProxyPort = txtProxyPort.Text.Trim().ToString()
        ApplicationConfiguration.ProxyAuthenticated = chkProxyAuthenticated.Checked
        ApplicationConfiguration.ProxyUserName = txtProxyUserName.Text.Trim().ToString()
        ApplicationConfiguration.ProxyPassword = txtProxyPassword.Text.Trim().ToString()
        If ApplicationConfiguration.SaveSettings() Then
            ' After a successful save the page moves to the Registration panel, where the saved
            ' proxy can be used to request keys.
            multiViewSiteConfiguration.ActiveViewIndex = ConfigurationType.Registration
        Else
            ltrStatus.Text = ApplicationConfiguration.ErrorMessage
            ltrStatus.ForeColor = Drawing.Color.Red
        End If

    End Sub

#End Region
End Class
