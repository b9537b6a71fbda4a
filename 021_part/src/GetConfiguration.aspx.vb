' Builds an XML configuration file for the host named in the query string, saves it under the
' client config folder and sends it back as a download. The plugin list comes from one of three
' tables: pending updates for a known host, the host's saved config, or a named template for a new
' host. IsUpdated checks that list to decide which sections to write. After writing, the code
' either clears the host's pending update rows or replaces its saved config with the template. The
' writer must be closed before DownloadFile reads the file's length.
Imports System.IO
Imports System.Xml

Public Class GetConfiguration
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        '----------Just Validation-------------
        Dim HostName, ConfigName As String
        HostName = Request.QueryString("HostName")
        ConfigName = Request.QueryString("ConfigurationName")

        ' Without a HostName nothing is queried or written, and the page renders its normal
        ' output.
        If HostName Is Nothing Then
            Exit Sub
        End If
        'check if the Updates are there
        Dim fileWriter As XmlTextWriter = Nothing
        Dim ResultSet As DataSet = Nothing
        Dim expParams As clsExportParameters = Nothing
        Dim clsDBTransaction As New clsDBTransaction
        Dim SQLStr As String = ""
        Dim tPath As String
        Try
            ' Turning Nothing into "" lets ConfigName serve as a simple flag from here on: empty
            ' means export pending updates, non-empty means apply a template.
            If ConfigName Is Nothing Then
                ConfigName = ""
            End If

            ' Example: ConfigurationName=X for a host that already has ClientConfig rows.
            ' ConfigName is cleared, and ResultSet keeps the host's own plugin names. Those are
            ' exported and then deleted from ClientUpdate, and the template is not reloaded.
            If ConfigName <> "" Then
                ResultSet = clsDBTransaction.GetData("Select Distinct Convert(varchar(100),PlugName) As PluginName From ClientConfig Where Convert(varchar(50),Hostname)='" & SqlText(HostName) & "'", "UpdatedPlugins")
                If Not ResultSet Is Nothing Then
                    If ResultSet.Tables("UpdatedPlugins").Rows.Count > 0 Then
                        'Existing For Client
                        ConfigName = ""
                    Else
                        'New Client
                        ResultSet = clsDBTransaction.GetData("Select Distinct Convert(varchar(100),PlugName) As PluginName From ConfigType Where Convert(varchar(100),ConfigName)='" & SqlText(ConfigName) & "'", "UpdatedPlugins")
                    End If
                Else
                    ' When the ClientConfig lookup returns Nothing, the host is treated as new and
                    ' the template's plugins are used.
                    ResultSet = clsDBTransaction.GetData("Select Distinct Convert(varchar(100),PlugName) As PluginName From ConfigType Where Convert(varchar(100),ConfigName)='" & SqlText(ConfigName) & "'", "UpdatedPlugins")
                End If
            Else
                ' Every branch names its column PluginName, so IsUpdated and the delete loop can
                ' read it the same way.
                ResultSet = clsDBTransaction.GetData("Select PluginName From ClientUpdate Where Convert(varchar(50),Hostname)='" & SqlText(HostName) & "'", "UpdatedPlugins")
            End If
            If Not ResultSet Is Nothing Then
                If ResultSet.Tables("UpdatedPlugins").Rows.Count > 0 Then
                    expParams = New clsExportParameters
                    expParams.HostName = HostName                  'No need

                    expParams.LoadExportData(HostName, ConfigName)

                    ''?Work around for Greedy Mode
                    Dim basePath As String = Path.GetFullPath(Server.MapPath(ApplicationConfiguration.ClientConfigPath.ToString)).TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar
                    ' GetFullPath resolves any ".." in HostName, and basePath ends with a
                    ' separator, so a folder whose name only starts with the base name cannot
                    ' match. If the check fails, the method exits without writing or sending
                    ' anything.
                    tPath = Path.GetFullPath(Path.Combine(basePath, HostName & ".XML"))
                    If Not tPath.StartsWith(basePath, StringComparison.OrdinalIgnoreCase) Then
                        Exit Sub
                    End If
                    ' ASCIIEncoding.UTF8 is the shared UTF-8 encoding reached through the derived
                    ' class, so the file is UTF-8, not ASCII.
                    fileWriter = New System.Xml.XmlTextWriter(tPath, System.Text.ASCIIEncoding.UTF8)
                    fileWriter.Formatting = Formatting.Indented
                    fileWriter.Indentation = 2
                    fileWriter.IndentChar = Convert.ToChar(32)
                    ' True writes standalone="yes" in the XML declaration.
                    fileWriter.WriteStartDocument(True)
                    fileWriter.WriteComment("Heathmonitor Web Interface - Export Parameters File (" & Now & ")")
                    fileWriter.WriteStartElement("Configuration")

                    ' A section is written only if its plugin name appears in ResultSet. The order
                    ' of these calls sets the order of elements inside Configuration.
                    If IsUpdated("NotificationRules", ResultSet) = True Then expParams.Notification("NotificationRules").WriteTo(fileWriter)
                    If IsUpdated("NotificationEMail", ResultSet) = True Then expParams.Notification("NotificationEMail").WriteTo(fileWriter)
                    If IsUpdated("NotificationSMS", ResultSet) = True Then expParams.Notification("NotificationSMS").WriteTo(fileWriter)
                    If IsUpdated("NotificationNETSEND", ResultSet) = True Then expParams.Notification("NotificationNETSEND").WriteTo(fileWriter)
                    If IsUpdated("NotificationScript", ResultSet) = True Then expParams.Notification("NotificationScript").WriteTo(fileWriter)

                    'Code to Handle Checks
                    fileWriter.WriteStartElement("Checks")
                    ' Checks receives the plugin list and the writer directly and writes between
                    ' the Checks open and close calls.
                    expParams.Checks(ResultSet, fileWriter)
                    fileWriter.WriteEndElement()

                    If IsUpdated("AssetMgmt", ResultSet) = True Then expParams.AddOn("AssetMgmt").WriteTo(fileWriter)
                    If IsUpdated("VNC", ResultSet) = True Then expParams.AddOn("VNC").WriteTo(fileWriter)
                    If IsUpdated("ImportConfiguration", ResultSet) = True Then expParams.AddOn("ImportConfiguration").WriteTo(fileWriter)

                    If IsUpdated("Action", ResultSet) Then expParams.Actions("Action").WriteTo(fileWriter)

                    fileWriter.WriteEndElement()
                    fileWriter.WriteEndDocument()
                    ' Closing flushes the file so the Content-Length sent by DownloadFile matches
                    ' its full size.
                    fileWriter.Close()

                    If ConfigName = "" AndAlso ResultSet.Tables(0).Rows.Count > 0 Then
                        For Each dRow As DataRow In ResultSet.Tables(0).Rows
                            ' One DELETE is built per exported plugin, and the batch is sent in a
                            ' single call.
                            SQLStr = SQLStr & "DELETE FROM ClientUpdate Where Convert(Varchar(100),HostName)='" & SqlText(HostName) & "' AND Convert(Varchar(100),PluginName)='" & SqlText(dRow("PluginName").ToString) & "';" & vbCrLf
                        Next
                        clsDBTransaction.ExecuteNonQuery(SQLStr)
                    End If
                    ''Reload The Configs
                    If ConfigName <> "" Then
                        'Remove Existing Configs
                        SQLStr = "DELETE FROM ClientConfig WHERE CONVERT(VARCHAR(100),HostName)='" & SqlText(HostName) & "';   " & vbCrLf
                        ' The host's old config and pending updates are removed before the
                        ' template rows are copied in under its name.
                        SQLStr = SQLStr & "DELETE FROM ClientUpdate WHERE CONVERT(VARCHAR(100),HostName)='" & SqlText(HostName) & "';  " & vbCrLf
                        'Add The New From Standard
                        SQLStr = SQLStr & "INSERT INTO ClientConfig SELECT '" & SqlText(HostName) & "',PlugName,Parameter,Value  FROM ConfigType WHERE Convert(varchar(100),ConfigName)='" & SqlText(ConfigName) & "'"
                        clsDBTransaction.ExecuteNonQuery(SQLStr)
                        'Update The Customer HostName
                        SQLStr = "Update ClientConfig Set Value='" & SqlText(HostName) & "' Where Convert(varchar(100),HostName)='" & SqlText(HostName) & "' AND Convert(varchar(100),Parameter) ='Hostname'"
                        ' The template's Hostname parameter is overwritten with the host's own
                        ' name.
                        clsDBTransaction.ExecuteNonQuery(SQLStr)
                    End If

                    ' DownloadFile ends the response, so nothing after this runs.
                    Me.DownloadFile(tPath)
                Else
                    'No need to update the Client
                    Me.Response.Write("")
                    ' An empty body tells the client there is nothing to update.
                    Me.Response.End()
                End If
            End If
        Catch tex As Threading.ThreadAbortException
        Catch ex As Exception
            ' The exception text is sent to the client. The writer is closed so the partly written
            ' file is not left open.
            Response.Write(ex.ToString)
            If Not fileWriter Is Nothing Then
                fileWriter.Close()
            End If
            Me.Response.Write("")
            Me.Response.End()
        End Try
    End Sub

    'Function to Check for Update For the Specific Plugin
    '-----------------------------------------------------------------------------------------------------

    Private Function IsUpdated(ByVal PluginName As String, ByVal dSet As DataSet) As Boolean
        ' Stays False if the name is absent or the scan throws, for example when the DataSet has
        ' no tables.
        Dim CInterface As Boolean = False
        Try
            For Each dRow As DataRow In dSet.Tables(0).Rows
                ' Exact match only, so case and spacing in the stored names must match the
                ' literals passed in.
                If dRow("PluginName") = PluginName Then
                    CInterface = True
                    Exit For
                End If
            Next

        Catch ex As Exception
        End Try

        Return CInterface
    End Function
    '-----------------------------------------------------------------------------------------------------

    Public Sub DownloadFile(ByVal FilePath As String)

        Dim fInfo As FileInfo = New FileInfo(FilePath)
        ' Clear drops any output buffered so far, leaving the file as the whole body.
        Response.Clear()
        Response.AddHeader("Content-Disposition", "attachment; filename=" & fInfo.Name)
        Response.AddHeader("Content-Length", fInfo.Length.ToString())
        Response.ContentType = "application/octet-stream"
        Response.WriteFile(fInfo.FullName)
        ' Response.End raises ThreadAbortException, which the empty handler in Page_Load keeps
        ' from reaching the general handler.
        Response.End()

    End Sub

    Private Shared Function SqlText(ByVal value As String) As String
        ' Doubles each single quote so the value fits inside a '...' SQL literal, for example
        ' O'Neil becomes O''Neil.
        Return Replace(value, "'", "''")
    End Function

End Class
