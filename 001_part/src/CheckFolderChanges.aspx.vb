' Configuration page for a folder-change checking plugin. On the first request, Page_Load fetches
' the stored parameter rows through clsPlugins.GetData. ReadValues copies those rows into the
' page's fields, and SetValues pushes the fields into the checkboxes and list boxes. The Add and
' Remove buttons edit the folder and pattern lists on the server between postbacks. On save,
' RetrieveValues copies the controls back into the fields and rejects an empty folder list;
' WriteValues then deletes the stored rows and writes every field again. A new page instance
' serves each request, so the fields are only filled for the request that sets them, and the
' hidden inputs carry the configuration type and name across postbacks.
Imports System.IO
Imports System.Data.SqlClient

Public Class Plugins_CheckFolderChanges
    Inherits System.Web.UI.Page

    Protected WithEvents PluginName As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtHostName As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents DivHostName As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents Image1 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents tabSelectFolders As Global.Telerik.WebControls.Tab
    Protected WithEvents tabFilePatterns As Global.Telerik.WebControls.Tab
    Protected WithEvents TrackedChanges As Global.Telerik.WebControls.Tab
    Protected WithEvents tabConfigure As Global.Telerik.WebControls.RadTabStrip
    Protected WithEvents TextBox1 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents btnAdd As Global.System.Web.UI.WebControls.Button
    Protected WithEvents lstFolders As Global.System.Web.UI.WebControls.ListBox
    Protected WithEvents btnRemove As Global.System.Web.UI.WebControls.Button
    Protected WithEvents chkIncludeSubFolders As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents SelectFoldersPage As Global.Telerik.WebControls.PageView
    Protected WithEvents TextBox2 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents btnAddPattern As Global.System.Web.UI.WebControls.Button
    Protected WithEvents lstPattern As Global.System.Web.UI.WebControls.ListBox
    Protected WithEvents btnRemovePattern As Global.System.Web.UI.WebControls.Button
    Protected WithEvents btnRemoveAll As Global.System.Web.UI.WebControls.Button
    Protected WithEvents FilePatternsPage As Global.Telerik.WebControls.PageView
    Protected WithEvents chkAttributes As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkCreationTime As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkFolderName As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkFileName As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkLastAccess As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkLastWrite As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkSecuritySettings As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkSize As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents TrackedChangesPage As Global.Telerik.WebControls.PageView
    Protected WithEvents multiPageConfigure As Global.Telerik.WebControls.RadMultiPage
    Protected WithEvents chkEnabled As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkLoggingEnabled As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents CheckBox4 As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkSMSNotify As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents btnSave As Global.System.Web.UI.WebControls.Button
    Protected WithEvents btnAssignTo As Global.System.Web.UI.WebControls.Button
    Protected WithEvents statusLabel As Global.System.Web.UI.WebControls.Label
    Protected WithEvents hdnConfigType As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hdnConfigName As Global.System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents PluginAjaxManager As Global.Telerik.WebControls.RadAjaxManager
    Protected WithEvents Image2 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents LoadingPanel1 As Global.Telerik.WebControls.AjaxLoadingPanel
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    ''' <summary>
    ''' Comes from the stored "Hostname" row or, failing that, the Client query value; on save it is
    ''' taken from txtHostName and becomes the key passed to DeleteValue and WriteValue.
    ''' </summary>
    Friend Hostname As String
    ''' <summary>
    ''' Set to True at the end of ReadValues; it stays False if an exception is thrown before that
    ''' point.
    ''' </summary>
    Friend LoadedParameters As Boolean
    ''' <summary>
    ''' Defaults to 60 when no stored row exists; no control on this page sets it, so only
    ''' ReadValues fills it.
    ''' </summary>
    Friend CheckSeconds As Integer
    Friend CheckEnabled As Boolean
    Friend LoggingEnabled As Boolean
    ''' <summary>
    ''' Plugin key passed to every DeleteValue, WriteValue and InsertIntoClientUpdate call.
    ''' </summary>
    Public _Name As String = "CheckFolderChanges"
    Friend myDTFI As Globalization.DateTimeFormatInfo
    Friend NotifyEnabled As Boolean
    Friend SMSNotifyEnable As Boolean
    ''' <summary>
    ''' Holds the rows returned by GetData; the list readers filter its first table on the Parameter
    ''' column and read the Value column.
    ''' </summary>
    Friend dSet As DataSet

    ''' <summary>
    ''' Entries are stored with ":\" doubled by ValidatePath, and SetValues undoes that for display.
    ''' </summary>
    Public FoldersArray() As String
    ''' <summary>
    ''' On save this holds a single "*" when the pattern list box is empty.
    ''' </summary>
    Public FilePatternsArray() As String

    ''' <summary>
    ''' Each FileCheck flag mirrors one checkbox and is saved as its own parameter row.
    ''' </summary>
    Public FileCheckAttributes As Boolean
    Public FileCheckCreationTime As Boolean
    Public FileCheckDirectoryName As Boolean
    Public FileCheckFileName As Boolean
    Public FileCheckLastAccess As Boolean
    Public FileCheckLastWrite As Boolean
    Public FileCheckSecurity As Boolean
    Public FileCheckSize As Boolean
    Public FileCheckIncludeSubdirectories As Boolean


    Public FileSystemWatchersArray() As System.IO.FileSystemWatcher
    Private ChangeTypeString As String = ""
    Private PathString As String = ""

    ''' <summary>
    ''' Loads only on the first request; postbacks keep control state in view state, and reloading
    ''' would overwrite the user's edits and append duplicate list items through SetValues.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not IsPostBack Then
            Dim ConfigType As String = Request.QueryString("ConfigType")
            Dim Group As String
            Dim client As String
            Dim pluginNameValue As String = Request.QueryString("Pluginname")
            Dim configname As String


            ' "Clients" loads per-client data keyed by Group and Client and shows the host name
            ' box. Any other type, including a missing one, loads a named configuration keyed by
            ' ConfigName, which is kept in the hidden field for later postbacks.
            If ConfigType = "Clients" Then
                Group = Request.QueryString("Group")
                client = Request.QueryString("Client")
                pluginNameValue = Request.QueryString("Pluginname")
                dSet = clsPlugins.GetData(ConfigType, pluginNameValue, Group, client, "")
                DivHostName.Visible = True
            Else
                configname = Request.QueryString("ConfigName")
                pluginNameValue = Request.QueryString("Pluginname")
                hdnConfigName.Value = configname

                dSet = clsPlugins.GetData(ConfigType, pluginNameValue, "", "", configname)
                DivHostName.Visible = False
            End If
            hdnConfigType.Value = ConfigType
            ' Encoded for display in the label; btnAssignTo_Click decodes it back before putting
            ' it into the redirect URL.
            PluginName.Text = Server.HtmlEncode(pluginNameValue)

            ' ReadValues must fill the fields from dSet before SetValues copies them into the
            ' controls.
            ReadValues()
            SetValues()
        End If

    End Sub

    ''' <summary>
    ''' When validation fails, RetrieveValues has already written the message text, so only the
    ''' colour is set here; any exception's message is shown in red instead.
    ''' </summary>
    Protected Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click

        Try
            If RetrieveValues() Then 'validate all inputs 
                WriteValues(hdnConfigType.Value)

                ' Only client configurations are queued through InsertIntoClientUpdate, keyed by
                ' the host name taken from the text box.
                If hdnConfigType.Value = "Clients" Then
                    clsPlugins.InsertIntoClientUpdate(Hostname, _Name)
                End If

                statusLabel.Text = "Configuration saved successfully !!"
                statusLabel.ForeColor = Drawing.Color.Green
            Else
                'Validation Error message is done.
                statusLabel.ForeColor = Drawing.Color.Red
            End If
        Catch ex As Exception
            statusLabel.Text = ex.Message
            statusLabel.ForeColor = Drawing.Color.Red
        End Try
    End Sub

    ''' <summary>
    ''' Empty input is ignored, but duplicates are accepted and the text is not trimmed here;
    ''' RetrieveValues trims folder paths on save.
    ''' </summary>
    Protected Sub btnAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        If TextBox1.Text <> "" Then
            lstFolders.Items.Add(TextBox1.Text)
            TextBox1.Text = ""
        End If
    End Sub

    Protected Sub btnAddPattern_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAddPattern.Click
        If TextBox2.Text <> "" Then
            lstPattern.Items.Add(TextBox2.Text)
            TextBox2.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Copies the removed text back into the text box so it can be edited and added again;
    ''' SelectedIndex is -1 when nothing is selected.
    ''' </summary>
    Protected Sub btnRemove_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRemove.Click

        Dim selected As Integer
        selected = lstFolders.SelectedIndex
        If selected <> -1 Then
            TextBox1.Text = lstFolders.Items(selected).Text
            lstFolders.Items.RemoveAt(selected)
        End If

    End Sub

    Protected Sub btnRemovePattern_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRemovePattern.Click

        Dim selected As Integer
        selected = lstPattern.SelectedIndex
        If selected <> -1 Then
            TextBox2.Text = lstPattern.Items(selected).Text
            lstPattern.Items.RemoveAt(selected)
        End If

    End Sub


    ''' <summary>
    ''' A client configuration passes the host name from the text box, and other types pass the
    ''' hidden configuration name. The plugin name is HTML-decoded because Page_Load encoded it into
    ''' the label.
    ''' </summary>
    Protected Sub btnAssignTo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAssignTo.Click

        If hdnConfigType.Value = "Clients" Then
            Response.Redirect("~/Config/AssignConfiguration.aspx?ConfigType=" & _
           hdnConfigType.Value & "&ClientName=" & txtHostName.Text & _
           "&Pluginname=" & Server.HtmlDecode(PluginName.Text))
        Else
            Response.Redirect("~/Config/AssignConfiguration.aspx?ConfigType=" & _
            hdnConfigType.Value & "&ConfigName=" & hdnConfigName.Value & _
            "&Pluginname=" & Server.HtmlDecode(PluginName.Text))
        End If
    End Sub

    ''' <summary>
    ''' When clsPlugins.ReadValue returns False, the field gets a default: 60 for CheckSeconds, the
    ''' Client query value for Hostname, and False for every flag. An exception is swallowed, and
    ''' fields read before it keep their values.
    ''' </summary>
    Sub ReadValues()
        Dim bolCheckOK As Boolean
        Try

            bolCheckOK = True

            If Not clsPlugins.ReadValue("CheckSeconds", CheckSeconds, dSet) Then
                CheckSeconds = 60
                bolCheckOK = False
            End If
            If Not clsPlugins.ReadValue("CheckEnabled", CheckEnabled, dSet) Then
                CheckEnabled = False
                bolCheckOK = False
            End If
            If Not clsPlugins.ReadValue("LoggingEnabled", LoggingEnabled, dSet) Then
                LoggingEnabled = False
                bolCheckOK = False
            End If
            ' For named configurations the Client query key is normally absent, so
            ' Request.QueryString yields Nothing here.
            If Not clsPlugins.ReadValue("Hostname", Hostname, dSet) Then
                Hostname = Request.QueryString("Client")
                bolCheckOK = False
            End If
            If Not clsPlugins.ReadValue("NotifyEnabled", NotifyEnabled, dSet) Then
                NotifyEnabled = False
                bolCheckOK = False
            End If
            If Not clsPlugins.ReadValue("SMSNotifyEnable", SMSNotifyEnable, dSet) Then
                SMSNotifyEnable = False
                bolCheckOK = False
            End If
            If Not clsPlugins.ReadValue("FileCheckIncludeSubdirectories", FileCheckIncludeSubdirectories, dSet) Then
                FileCheckIncludeSubdirectories = False
                bolCheckOK = False
            End If
            If Not clsPlugins.ReadValue("FileCheckAttributes", FileCheckAttributes, dSet) Then
                FileCheckAttributes = False
                bolCheckOK = False
            End If
            If Not clsPlugins.ReadValue("FileCheckCreationTime", FileCheckCreationTime, dSet) Then
                FileCheckCreationTime = False
                bolCheckOK = False
            End If
            If Not clsPlugins.ReadValue("FileCheckDirectoryName", FileCheckDirectoryName, dSet) Then
                FileCheckDirectoryName = False
                bolCheckOK = False
            End If
            If Not clsPlugins.ReadValue("FileCheckFileName", FileCheckFileName, dSet) Then
                FileCheckFileName = False
                bolCheckOK = False
            End If
            If Not clsPlugins.ReadValue("FileCheckLastAccess", FileCheckLastAccess, dSet) Then
                FileCheckLastAccess = False
                bolCheckOK = False
            End If
            If Not clsPlugins.ReadValue("FileCheckLastWrite", FileCheckLastWrite, dSet) Then
                FileCheckLastWrite = False
                bolCheckOK = False
            End If
            If Not clsPlugins.ReadValue("FileCheckSecurity", FileCheckSecurity, dSet) Then
                FileCheckSecurity = False
                bolCheckOK = False
            End If
            If Not clsPlugins.ReadValue("FileCheckSize", FileCheckSize, dSet) Then
                FileCheckSize = False
                bolCheckOK = False
            End If

            ' Both list readers reuse the same DefaultView, each replacing the other's RowFilter,
            ' so they must run one after the other and not interleave.
            If Not ReadFoldersList() Then
                bolCheckOK = False
            End If

            If Not ReadPatternsList() Then
                bolCheckOK = False
            End If

            LoadedParameters = True
        Catch exx As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Grows FoldersArray by one slot per matching row. The first row does ReDim (0), giving length
    ''' 1, and each later row does ReDim Preserve (Length), adding one slot; the value goes into the
    ''' last slot, so three rows give lengths 1, 2 and 3. With no rows the array stays Nothing,
    ''' which SetValues checks for.
    ''' </summary>
    Function ReadFoldersList() As Boolean
        Dim oDr As DataRowView
        Dim tmpDv As DataView

        Try

            ' DefaultView is the table's shared view, so the filter set here stays on it until
            ' ReadPatternsList replaces it.
            tmpDv = dSet.Tables(0).DefaultView
            With tmpDv
                .RowFilter = "Parameter = 'FoldersArray'"
                .Sort = "Parameter"
            End With

            For Each oDr In tmpDv
                If FoldersArray Is Nothing Then
                    ReDim FoldersArray(0)
                Else
                    ReDim Preserve FoldersArray(FoldersArray.Length)
                End If
                FoldersArray(FoldersArray.Length - 1) = oDr("Value")
            Next
            ReadFoldersList = True

        Catch ex As Exception
            ' Any failure, such as dSet being Nothing or the table lacking the columns, reports
            ' False to ReadValues.
            ReadFoldersList = False
        End Try
    End Function

    ''' <summary>
    ''' Builds FilePatternsArray from the "FilePatternsArray" rows with the same one-slot-per-row
    ''' growth as ReadFoldersList, leaving it Nothing when no row matches; an exception yields
    ''' False.
    ''' </summary>
    Function ReadPatternsList() As Boolean
        Dim oDr As DataRowView
        Dim tmpDv As DataView

        Try

            tmpDv = dSet.Tables(0).DefaultView
            With tmpDv
                .RowFilter = "Parameter = 'FilePatternsArray'"
                .Sort = "Parameter"
            End With

            For Each oDr In tmpDv
                If FilePatternsArray Is Nothing Then
                    ReDim FilePatternsArray(0)
                Else
                    ReDim Preserve FilePatternsArray(FilePatternsArray.Length)
                End If
                FilePatternsArray(FilePatternsArray.Length - 1) = oDr("Value")
            Next

        Catch ex As Exception
            ReadPatternsList = False
        End Try
    End Function


    ''' <summary>
    ''' The last argument of every call is empty for client configurations and the hidden
    ''' configuration name otherwise. Each folder and pattern is written as a separate row under the
    ''' same parameter name, which is the shape ReadFoldersList and ReadPatternsList reassemble.
    ''' </summary>
    Sub WriteValues(ByVal ConfigType As String)

        Try
            ' delete all existing values for this host and crid
            clsPlugins.DeleteValue(Hostname, _Name, ConfigType, CStr(IIf(ConfigType = "Clients", "", hdnConfigName.Value)))


            ' The delete above must come first, because list entries are written as repeated rows;
            ' without it, earlier folders and patterns would accumulate alongside the new ones.
            clsPlugins.WriteValue(Hostname, _Name, "CheckSeconds", CheckSeconds, ConfigType, CStr(IIf(ConfigType = "Clients", "", hdnConfigName.Value)))
            clsPlugins.WriteValue(Hostname, _Name, "CheckEnabled", CheckEnabled, ConfigType, CStr(IIf(ConfigType = "Clients", "", hdnConfigName.Value)))
            clsPlugins.WriteValue(Hostname, _Name, "LoggingEnabled", LoggingEnabled, ConfigType, CStr(IIf(ConfigType = "Clients", "", hdnConfigName.Value)))
            clsPlugins.WriteValue(Hostname, _Name, "Hostname", Hostname, ConfigType, CStr(IIf(ConfigType = "Clients", "", hdnConfigName.Value)))
            clsPlugins.WriteValue(Hostname, _Name, "NotifyEnabled", NotifyEnabled, ConfigType, CStr(IIf(ConfigType = "Clients", "", hdnConfigName.Value)))
            clsPlugins.WriteValue(Hostname, _Name, "SMSNotifyEnable", SMSNotifyEnable, ConfigType, CStr(IIf(ConfigType = "Clients", "", hdnConfigName.Value)))

            clsPlugins.WriteValue(Hostname, _Name, "FileCheckAttributes", FileCheckAttributes, ConfigType, CStr(IIf(ConfigType = "Clients", "", hdnConfigName.Value)))
            clsPlugins.WriteValue(Hostname, _Name, "FileCheckCreationTime", FileCheckCreationTime, ConfigType, CStr(IIf(ConfigType = "Clients", "", hdnConfigName.Value)))
            clsPlugins.WriteValue(Hostname, _Name, "FileCheckDirectoryName", FileCheckDirectoryName, ConfigType, CStr(IIf(ConfigType = "Clients", "", hdnConfigName.Value)))
            clsPlugins.WriteValue(Hostname, _Name, "FileCheckFileName", FileCheckFileName, ConfigType, CStr(IIf(ConfigType = "Clients", "", hdnConfigName.Value)))
            clsPlugins.WriteValue(Hostname, _Name, "FileCheckLastAccess", FileCheckLastAccess, ConfigType, CStr(IIf(ConfigType = "Clients", "", hdnConfigName.Value)))
            clsPlugins.WriteValue(Hostname, _Name, "FileCheckLastWrite", FileCheckLastWrite, ConfigType, CStr(IIf(ConfigType = "Clients", "", hdnConfigName.Value)))
            clsPlugins.WriteValue(Hostname, _Name, "FileCheckSecurity", FileCheckSecurity, ConfigType, CStr(IIf(ConfigType = "Clients", "", hdnConfigName.Value)))
            clsPlugins.WriteValue(Hostname, _Name, "FileCheckSize", FileCheckSize, ConfigType, CStr(IIf(ConfigType = "Clients", "", hdnConfigName.Value)))
            clsPlugins.WriteValue(Hostname, _Name, "FileCheckIncludeSubdirectories", FileCheckIncludeSubdirectories, ConfigType, CStr(IIf(ConfigType = "Clients", "", hdnConfigName.Value)))


            Dim Item As String
            Dim ItemCount As Integer
            ItemCount = 0

            ' RetrieveValues has filled this array with at least one entry, because an empty
            ' folder list is rejected before WriteValues runs.
            For Each Item In FoldersArray
                clsPlugins.WriteValue(Hostname, _Name, "FoldersArray", Item, ConfigType, CStr(IIf(ConfigType = "Clients", "", hdnConfigName.Value)))
            Next

            Dim Pattern As String

            ' Holds at least the "*" entry that RetrieveValues supplies for an empty pattern list.
            For Each Pattern In FilePatternsArray
                clsPlugins.WriteValue(Hostname, _Name, "FilePatternsArray", Pattern, ConfigType, CStr(IIf(ConfigType = "Clients", "", hdnConfigName.Value)))
            Next


        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Copies every control into the matching field. It returns False with a status message when no
    ''' folder is listed, returns False on any exception, and returns True otherwise.
    ''' </summary>
    Private Function RetrieveValues() As Boolean

        Try
            Hostname = txtHostName.Text
            CheckEnabled = chkEnabled.Checked
            LoggingEnabled = chkLoggingEnabled.Checked
            NotifyEnabled = CheckBox4.Checked
            SMSNotifyEnable = chkSMSNotify.Checked

            ' CheckEnabled is cleared and the message is left for btnSave_Click to colour red;
            ' nothing is written in this case.
            If lstFolders.Items.Count = 0 Then
                CheckEnabled = False
                statusLabel.Text = "Check can not be enable you have to set atleast on folder to check !!"
                Return False
            End If

            Dim X As Integer
            X = lstFolders.Items.Count
            Dim validPath As String
            validPath = ""
            ' Walks from the last item to the first and writes each at its own index, so the array
            ' order matches the list box. For example, with 2 items, index 1 is filled first and
            ' then index 0.
            ReDim FoldersArray(X - 1)

            While X > 0
                ' Each path is trimmed before its drive separator is doubled.
                validPath = ValidatePath(CType(lstFolders.Items(X - 1).Text.Trim.ToString, String))
                FoldersArray(X - 1) = validPath
                X = X - 1
            End While

            X = lstPattern.Items.Count
            ' An empty pattern list is saved as "*", so after a reload the pattern list box shows
            ' "*".
            If X = 0 Then
                ReDim FilePatternsArray(0)
                FilePatternsArray(0) = "*"
            Else
                ReDim FilePatternsArray(X - 1)
                Do While X > 0
                    FilePatternsArray(X - 1) = lstPattern.Items(X - 1).Text
                    X = X - 1
                Loop
            End If

            FileCheckAttributes = chkAttributes.Checked
            FileCheckCreationTime = chkCreationTime.Checked
            FileCheckDirectoryName = chkFolderName.Checked
            FileCheckFileName = chkFileName.Checked
            FileCheckLastAccess = chkLastAccess.Checked
            FileCheckLastWrite = chkLastWrite.Checked
            FileCheckSecurity = chkSecuritySettings.Checked
            FileCheckSize = chkSize.Checked
            FileCheckIncludeSubdirectories = chkIncludeSubFolders.Checked

            Return True

        Catch ex As Exception
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Doubles the backslash after a drive colon only for strings longer than 3 characters.
    ''' "C:\Logs" (7 characters) becomes "C:\\Logs", while "C:\" (3 characters) is returned
    ''' unchanged. Other backslashes are left alone, and SetValues applies the reverse replacement
    ''' when loading.
    ''' </summary>
    Private Function ValidatePath(ByVal PathString As String) As String
        If PathString.Length > 3 Then
            PathString = PathString.Replace(":\", ":\\")
        End If
        Return PathString
    End Function

    ''' <summary>
    ''' Runs only on the first load. The list boxes are appended to, not cleared, so a second call
    ''' would duplicate their items; exceptions are swallowed and the remaining controls are left
    ''' unset.
    ''' </summary>
    Private Sub SetValues()

        Try

            chkEnabled.Checked = CheckEnabled
            chkLoggingEnabled.Checked = LoggingEnabled

            txtHostName.Text = Hostname
            CheckBox4.Checked = NotifyEnabled
            chkSMSNotify.Checked = SMSNotifyEnable

            Dim item As String
            If FoldersArray IsNot Nothing Then
                For Each item In FoldersArray
                    ' Reverses ValidatePath for display, so a stored "D:\\Data" is shown as
                    ' "D:\Data".
                    item = item.Replace(":\\", ":\")
                    lstFolders.Items.Add(item)
                Next
            End If
            If FilePatternsArray IsNot Nothing Then
                For Each item In FilePatternsArray
                    lstPattern.Items.Add(item)
                Next
            End If


            ' Each tracked-change checkbox takes the flag that ReadValues loaded, and a missing
            ' stored row leaves it unchecked.
            chkAttributes.Checked = FileCheckAttributes
            chkCreationTime.Checked = FileCheckCreationTime
            chkFolderName.Checked = FileCheckDirectoryName
            chkFileName.Checked = FileCheckFileName
            chkLastAccess.Checked = FileCheckLastAccess
            chkLastWrite.Checked = FileCheckLastWrite
            chkSecuritySettings.Checked = FileCheckSecurity
            chkSize.Checked = FileCheckSize
            chkIncludeSubFolders.Checked = FileCheckIncludeSubdirectories

        Catch ex As Exception
        End Try

    End Sub


End Class
