' Copies a stored plugin configuration onto the clients checked in a Telerik tree view. The query
' string names the source: a named configuration for one plugin, a named configuration for all
' plugins, or another client's settings for one plugin. On the button click the page reads that
' source and gathers the checked client names. It then deletes their matching ClientConfig rows,
' inserts copies from ConfigType or ClientConfig, rewrites each copy's Hostname parameter and
' queues ClientUpdate rows. The steps share the Configtype, Configname, Clientname, Pluginname and
' Clients fields, which live for one request only, so each handler fills them again.
Imports System.Drawing
Imports Telerik.WebControls

Public Class AssignConfiguration
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected WithEvents btnAssign As Global.System.Web.UI.WebControls.Button
    Protected WithEvents tvclients As Global.Telerik.WebControls.RadTreeView
    Protected WithEvents statusLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents AjaxPanelSave As Global.Telerik.WebControls.RadAjaxPanel
    Protected WithEvents Image2 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents LoadingPanel1 As Global.Telerik.WebControls.AjaxLoadingPanel
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    Private nodeToCheck As String
    ''' <summary>
    ''' Filled by GET_nodesToChange with the text of each checked client node; stays Nothing when no
    ''' node is checked.
    ''' </summary>
    Private Clients As String() 'clients array
    Private Configname As String 'Configuration Name
    Private Configtype As String 'configuration Type
    Private Clientname As String 'Client Name
    Private Pluginname As String 'Plugin Name
    Private Const CONFIGURATION As String = "Configuration" 'ConfigType sent by Configure.aspx
    Private Const CONFIGALL As String = "ConfigAll"
    ''' <summary>
    ''' Runs every SQL statement the page builds, through ExecuteNonQuery or GetCount.
    ''' </summary>
    Dim oDB As New clsDBTransaction

    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, Global.ASP.global_asax)
        End Get
    End Property

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not Page.IsPostBack Then
            'Load the tree
            Dim Menu As New Menu2()
            ' Fills tvclients; GET_nodesToChange later reads client names from the nodes two
            ' levels below the tree's first root.
            Menu.Load("Configure", Me.tvclients, "Clients")

            ' Fields start empty on every request, so the source is read here and again in
            ' btnAssign_Click.
            Call GET_ConfigurationData()
            If Configtype = "Clients" Then
                Dim oRoot As Telerik.WebControls.RadTreeNode
                oRoot = tvclients.FindNodeByText(Clientname)
                If Not (oRoot Is Nothing) Then
                    ' When copying from one client, that client cannot be picked as a target:
                    ' DELETE_Data would first remove the very rows that CHANGE_Values then copies
                    ' from it.
                    oRoot.Checkable = False
                End If
            End If

        End If

    End Sub
    '----------------------------------------------------------------------------------------------
    Protected Sub btnAssign_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAssign.Click
        ' Order matters: the source must be known before queries are built and the targets before
        ' anything is deleted. The old rows must be gone before the copies are inserted, so the
        ' copies replace them rather than add to them. If no client is checked, Clients is
        ' Nothing, the first For Each throws, and the error text is shown.
        Try
            Call GET_ConfigurationData()
            Call GET_nodesToChange()
            Call DELETE_Data()
            Call CHANGE_Values()
            statusLabel.Text = "Configuration successfully assigned !!"
            statusLabel.ForeColor = Color.Green
        Catch ex As Exception
            statusLabel.Text = "Error in assigning the configuration !!"
            statusLabel.ForeColor = Color.Red
        End Try
    End Sub
    '-------------------------------------------------
    Public Sub GET_ConfigurationData()
        ' A missing query string key gives Nothing, so an unknown or absent ConfigType leaves the
        ' other fields unset.
        Configtype = Request.QueryString("ConfigType")
        If Configtype = CONFIGURATION Then
            Configname = Request.QueryString("ConfigName")
            Pluginname = Request.QueryString("Pluginname")
        ElseIf Configtype = "Clients" Then
            Clientname = Request.QueryString("ClientName")
            Pluginname = Request.QueryString("Pluginname")
        ElseIf Configtype = CONFIGALL Then
            Configname = Request.QueryString("ConfigName")
        End If
    End Sub
    '----------------------------Function to delete the configuration data for the checked machines
    Public Sub DELETE_Data()
        Dim Query As String
        Dim Client As String
        For Each Client In Clients
            ' ConfigAll replaces a host's whole configuration, so all of its rows go; the other
            ' types remove only the named plugin's rows.
            If (Configtype = CONFIGALL) Then
                ' Converting to varchar(100) lets the column be compared with a string literal;
                ' only its first 100 characters take part.
                Query = "Delete from ClientConfig Where Convert(varchar(100),HostName)='" & SqlText(CType(Client.Trim(), String)) & "'"
            Else
                Query = "Delete from ClientConfig Where Convert(varchar(100),HostName)='" & SqlText(CType(Client.Trim(), String)) & "' AND Convert(varchar(100),PlugName)='" & SqlText(Pluginname) & "'"
            End If

            oDB.ExecuteNonQuery(Query)
        Next

    End Sub
    '----------------------------Function to change, for the selected clients, the config names and plugin names
    Public Sub CHANGE_Values()
        Dim Client As String
        Dim Query As String = ""
        For Each Client In Clients

            'Insert to clientconfig Values from ConfigType or Client
            If (Configtype = CONFIGALL) Then
                ' ConfigAll copies every plugin row of the named configuration, skipping rows with
                ' an empty PlugName; each copy takes the target client as its first column.
                Query = "INSERT INTO ClientConfig SELECT '" & SqlText(Client) & "',PlugName,Parameter,Value " & " FROM ConfigType WHERE Convert(varchar(100),ConfigName)='" & SqlText(Configname) & "' AND Convert(varchar(100),PlugName)<>''"
            ElseIf Configtype = "Clients" Then
                ' Copies the source client's own rows for one plugin, which is why Page_Load keeps
                ' Clientname from being checked.
                Query = "INSERT INTO ClientConfig SELECT '" & SqlText(Client) & "',PlugName,Parameter,Value " & " FROM Clientconfig WHERE Convert(varchar(100),HostName)='" & SqlText(Clientname) & "' AND Convert(varchar(100),PlugName)='" & SqlText(Pluginname) & "'"
            ElseIf Configtype = CONFIGURATION Then
                Query = "INSERT INTO ClientConfig SELECT '" & SqlText(Client) & "',PlugName,Parameter,Value " & " FROM ConfigType WHERE  Convert(varchar(100),ConfigName)='" & SqlText(Configname) & "' and Convert(varchar(100),PlugName)='" & SqlText(Pluginname) & "'"
            End If

            oDB.ExecuteNonQuery(Query)

            'Update Client Config to set the Hostname value
            Query = "Update ClientConfig Set Value='" & SqlText(Client) & "' Where Convert(varchar(100),HostName)='" & SqlText(Client) & "' AND Convert(varchar(100),Parameter) ='Hostname'"
            ' Copied rows carry the source's Hostname value, so this rewrites it to the target's
            ' name; for example, rows copied from client A onto client B get Value 'B'.
            oDB.ExecuteNonQuery(Query)

            ' Queues this host, with the plugin or plugins that changed, in ClientUpdate.
            InsertClientUpdate(Me.Configtype, Client, Me.Pluginname, Me.Configname)

        Next
    End Sub
    '------------------------For Pluginname and Configname of the checked nodes
    Public Sub GET_nodesToChange()
        Dim ParentNode As Telerik.WebControls.RadTreeNode 'Parent Node
        Dim child As Telerik.WebControls.RadTreeNode 'child
        Dim SubChild As Telerik.WebControls.RadTreeNode 'SubChild

        Dim root As Telerik.WebControls.RadTreeNode = tvclients.Nodes(0)
        For Each ParentNode In root.Nodes
            For Each SubChild In ParentNode.Nodes
                If SubChild.Checked Then
                    If Clients Is Nothing Then
                        ReDim Clients(0)
                    Else
                        ' The array grows by one slot per checked node: with two names stored,
                        ' ReDim Preserve Clients(2) gives three slots, and the next line fills
                        ' index 2.
                        ReDim Preserve Clients(Clients.Length)
                    End If
                    Clients(Clients.Length - 1) = SubChild.Text
                End If
            Next
        Next


    End Sub
    ''' <summary>
    ''' Builds all ClientUpdate statements for one host into a single batch and runs it with one
    ''' ExecuteNonQuery call.
    ''' </summary>
    Private Sub InsertClientUpdate(ByVal Configtype As String, ByVal ClientName As String, ByVal PlugName As String, ByVal ConfigurationName As String)
        Dim dtPluginNames As DataTable

        Dim Query As New System.Text.StringBuilder
        Dim oRow As DataRow

        If Configtype <> CONFIGALL Then
            ' For a single plugin, delete-then-insert leaves exactly one row for this host and
            ' plugin.
            Query.Append(" DELETE FROM ClientUpdate WHERE Convert(varchar(100),HostName)='" & SqlText(ClientName) & "' AND Convert(varchar(100),PluginName)='" & SqlText(PlugName) & "';" & vbCrLf)

            Query.Append(" INSERT INTO ClientUpdate(HostName,PluginName) VALUES('" & SqlText(ClientName) & "','" & SqlText(PlugName) & "')")
        Else
            ' ConfigAll clears every row for the host, then queues the fixed built-in plugin names
            ' followed by each name read from Plugins.xml.
            Query.Append("DELETE FROM ClientUpdate WHERE Convert(varchar(100),HostName)='" & SqlText(ClientName) & "'; ")
            Query.Append("INSERT INTO ClientUpdate(HostName,PluginName) VALUES('" & SqlText(ClientName) & "','NotificationRules'); " & vbCrLf)
            Query.Append("INSERT INTO ClientUpdate(HostName,PluginName) VALUES('" & SqlText(ClientName) & "','NotificationEMail'); " & vbCrLf)
            Query.Append("INSERT INTO ClientUpdate(HostName,PluginName) VALUES('" & SqlText(ClientName) & "','NotificationSMS'); " & vbCrLf)
            Query.Append("INSERT INTO ClientUpdate(HostName,PluginName) VALUES('" & SqlText(ClientName) & "','NotificationNETSEND'); " & vbCrLf)
            Query.Append("INSERT INTO ClientUpdate(HostName,PluginName) VALUES('" & SqlText(ClientName) & "','NotificationScript'); " & vbCrLf)
            Query.Append("INSERT INTO ClientUpdate(HostName,PluginName) VALUES('" & SqlText(ClientName) & "','AssetMgmt'); " & vbCrLf)
            Query.Append("INSERT INTO ClientUpdate(HostName,PluginName) VALUES('" & SqlText(ClientName) & "','VNC'); " & vbCrLf)
            Query.Append("INSERT INTO ClientUpdate(HostName,PluginName) VALUES('" & SqlText(ClientName) & "','ImportConfiguration'); " & vbCrLf)


            dtPluginNames = clsPluginData.GetPluginNameFromFile(Server.MapPath("~/App_Data/Plugins.xml"))
            ' When the file yields no table, only the built-in names are queued.
            If Not dtPluginNames Is Nothing Then
                For Each oRow In dtPluginNames.Rows
                    Query.Append("INSERT INTO ClientUpdate(HostName,PluginName) VALUES('" & SqlText(ClientName) & "','" & oRow("PluginName") & "'); " & vbCrLf)
                Next
            End If
        End If


        'Execute the query into the database
        If Query.ToString <> "" Then
            oDB.ExecuteNonQuery(Query.ToString)
        End If
    End Sub


    Private Function CheckConfiguration(ByVal Configtype As String, ByVal Configname As String, ByVal Clientname As String, ByVal Pluginname As String) As Boolean
        Dim bCheckConfig As Boolean = False
        Dim Query As String = ""
        Dim Query1 As String = ""
        Dim Query2 As String = ""
        Dim RecordCount As Integer = 0


        ' Uses the same three source kinds as CHANGE_Values; for an unknown type the query stays
        ' empty, no count is run, and False is returned.
        If Configtype = CONFIGURATION Then
            Query1 = " Select Count(*) As RecordCount From ConfigType"
            Query2 = "  Where Convert(varchar(64),ConfigType.ConfigName)='" & SqlText(Configname) & "' And Convert(varchar(64),ConfigType.PlugName)='" & SqlText(Pluginname) & "'"
        ElseIf Configtype = "Clients" Then
            Query1 = " Select Count(*) As RecordCount From ClientConfig"
            Query2 = "  Where Convert(varchar(64),ClientConfig.HostName)='" & SqlText(Clientname) & "' And Convert(varchar(64),ClientConfig.PlugName)='" & SqlText(Pluginname) & "'"
        ElseIf Configtype = CONFIGALL Then
            Query1 = " Select Count(*) As RecordCount From ConfigType"
            Query2 = "  Where Convert(varchar(64),ConfigType.ConfigName)='" & SqlText(Configname) & "'"
        End If

        Query = Query1 & Query2

        If Query <> "" Then
            RecordCount = oDB.GetCount(Query)
            If RecordCount > 1 Then
                bCheckConfig = True
            End If
        End If
        Return bCheckConfig

    End Function

    'Doubles the quotes of a value placed inside a SQL string literal
    Private Function SqlText(ByVal value As String) As String
        ' Nothing is passed through unchanged, and when concatenated into a query it adds no text.
        ' Otherwise each quote is doubled, so a'b becomes a''b inside the literal.
        If value Is Nothing Then
            Return value
        End If
        Return value.Replace("'", "''")
    End Function

End Class
