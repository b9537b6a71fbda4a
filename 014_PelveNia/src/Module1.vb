' Holds the service's shared state along with the registry and XML helpers the rest of the program
' calls. Registry reads go through a late-bound WScript.Shell object using full HKLM\... paths.
' Existence checks and deletions use Microsoft.Win32.Registry with paths relative to
' HKEY_LOCAL_MACHINE. ReadConfigServer and ReadProxyParameters supply the settings the worker uses
' to build its logging web-service client and proxy. A plugin-load failure event from the plugin
' engine ends the process. Most helpers turn exceptions into False or a sentinel string instead of
' throwing.
Imports PluginMGMT
Imports PelveNia.Common

Module Module1


    ''' <summary>
    ''' Declared WithEvents so ErrorLoadingPlugin can handle its pluginNotAdded event; the worker
    ''' assigns it before calling LoadPlugins.
    ''' </summary>
    Public WithEvents PluginMgmtObj As PluginEngine = Nothing
    Public WithEvents objHMLogger As HMLogger.Service
    Public objImportConfig As AddOn.ImportConfiguration = Nothing
    Public objAssetMgmt As AddOn.AssetMgmt = Nothing
    ''' <summary>
    ''' Set by the worker from ReadConfigServer; the local of the same name inside ReadConfigServer
    ''' shadows this field, so reading the registry does not update it by itself.
    ''' </summary>
    Public ConfigServer As String = ""
    Public m_HostName As String
    Public Version As String
    ''' <summary>
    ''' These proxy settings keep their initial values unless ReadProxyParameters finds the matching
    ''' registry value; the worker builds a proxy only when both address and port are non-blank.
    ''' </summary>
    Public _ProxyAuthenticated As Boolean = False
    Public _ProxyAddress As String = ""
    Public _ProxyPort As String = ""
    Public _ProxyUser As String = ""
    Public _ProxyPassword As String = ""
    ''' <summary>
    ''' The worker sets this False before importing configuration and True right after CheckImport.
    ''' </summary>
    Public DoReset As Boolean = False

    Private Sub ErrorLoadingPlugin(ByVal oPath As String, ByVal oType As String) Handles PluginMgmtObj.pluginNotAdded
        ' End terminates the whole process after logging event 207, so a single plugin that fails
        ' to load stops the service.
        EventLogging("Failed to load Plugin" & vbCrLf & "path:" & oPath, "Medium", 207)
        End
    End Sub
    Public Sub ReadProxyParameters()
        ' Each empty If means a missing or unreadable value is tolerated and the field keeps its
        ' previous value; the Boolean field is passed to a String ByRef parameter and converted
        ' when copied back.
        If Not ReadValue("HKLM\SOFTWARE\PelveNia\CheckForUpdate\ProxyAuthenticated", _ProxyAuthenticated) Then

        End If
        If Not ReadValue("HKLM\SOFTWARE\PelveNia\CheckForUpdate\ProxyAddress", _ProxyAddress) Then

        End If
        If Not ReadValue("HKLM\SOFTWARE\PelveNia\CheckForUpdate\ProxyPort", _ProxyPort) Then

        End If
        If Not ReadValue("HKLM\SOFTWARE\PelveNia\CheckForUpdate\ProxyUser", _ProxyUser) Then

        End If
        If Not ReadValue("HKLM\SOFTWARE\PelveNia\CheckForUpdate\ProxyPassword", _ProxyPassword) Then

        End If
    End Sub
    Public Function ReadConfigServer() As String
        Dim ConfigServer As String
        ' Returns an empty string when the value is missing; SetupLoggerService treats that as no
        ' server and disables logging.
        If Not ReadValue("HKLM\SOFTWARE\PelveNia\AddOn\ImportConfiguration\ConfigServer", ConfigServer) Then
            Return ""
        End If
        Return ConfigServer
    End Function

    Public Function ReadValue(ByVal KeyName As String, ByRef KeyValue As String) As Boolean
        Dim WShellObject As Object
        Dim ReturnValue As Boolean = False
        Try
            ' RegRead takes the hive prefix in the path (HKLM\...), unlike the Registry-class
            ' helpers below; any failure, including a missing value, leaves KeyValue untouched and
            ' returns False.
            WShellObject = CreateObject("Wscript.Shell")
            KeyValue = WShellObject.RegRead(KeyName)
            ReturnValue = True
        Catch WriteException As Exception
        End Try
        Return ReturnValue
    End Function

    Public Function WriteStringValue(ByVal KeyName As String, ByVal KeyValue As String) As Boolean
        Dim WShellObject As Object
        Dim ReturnValue As Boolean = True
        Try
            WShellObject = CreateObject("Wscript.Shell")
            ' Always stored as REG_SZ; on failure the key name goes to the text log and False is
            ' returned.
            WShellObject.RegWrite(KeyName, KeyValue, "REG_SZ")
        Catch WriteException As Exception
            ReturnValue = False
            TextFileLogging("Failed to Write registry value: " & KeyName)
        End Try
        Return ReturnValue
    End Function

    Public Function DeleteRecursive(ByVal KeyName As String) As Boolean
        ' KeyName here is relative to HKEY_LOCAL_MACHINE with no HKLM prefix; the result is False
        ' both when the key does not exist and when deleting the tree throws.
        Dim obj As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine
        Try
            DeleteRecursive = ExistKey(KeyName)
            If DeleteRecursive Then
                obj.DeleteSubKeyTree(KeyName)
            End If
        Catch ex As Exception
            DeleteRecursive = False
        End Try
    End Function

    Public Function ExistKey(ByVal KeyName As String) As Boolean
        Dim RegObject As Microsoft.Win32.RegistryKey
        Dim ReturnValue As Boolean = True
        Try
            ' Opened read-only just to test presence; OpenSubKey returns Nothing for an absent
            ' key, and an exception such as denied access is also reported as absent.
            RegObject = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(KeyName, False)
            If RegObject Is Nothing Then ReturnValue = False
        Catch DeleteException As Exception
            ReturnValue = False
        End Try
        Return ReturnValue
    End Function

    Public Function DeleteValue(ByVal KeyName As String) As Boolean
        Dim RegObject As Microsoft.Win32.RegistryKey
        Dim ReturnValue As Boolean = True
        Try
            ' The same string names both the subkey to open and the value deleted inside it; if
            ' the key cannot be opened, RegObject is Nothing and the call throws, giving False.
            ' Passing False means a missing value is not an error.
            RegObject = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(KeyName, True)
            RegObject.DeleteValue(KeyName, False)
        Catch DeleteException As Exception
            ReturnValue = False
        End Try
        Return ReturnValue
    End Function

    ''' <summary>
    ''' KeyName is relative to SOFTWARE\PelveNia\Check. If that parent key is absent, nothing
    ''' is deleted and the result is still True.
    ''' </summary>
    Public Function DeletePluginKey(ByVal KeyName As String) As Boolean
        Dim RegObject As Microsoft.Win32.RegistryKey = Nothing
        Dim ReturnValue As Boolean = True
        Try
            RegObject = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\PelveNia\Check\", True)
            If Not RegObject Is Nothing Then
                ' DeleteSubKeyTree removes KeyName with all its children and throws, giving False,
                ' if KeyName is absent under the parent.
                RegObject.DeleteSubKeyTree(KeyName)
            End If
        Catch DeleteException As Exception
            ReturnValue = False
        Finally
            ' Closed in Finally so the writable handle is released even when the delete throws.
            If Not RegObject Is Nothing Then
                RegObject.Close()
            End If
        End Try
        Return ReturnValue
    End Function

    Public Function DeleteKey(ByVal KeyPath As String, ByVal KeyName As String) As Boolean
        Dim RegObject As Microsoft.Win32.RegistryKey
        Dim ReturnValue As Boolean = True
        Try
            RegObject = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(KeyPath, True)
            ' DeleteSubKey throws if KeyName still has subkeys or is missing, and a missing
            ' KeyPath leaves RegObject Nothing; each case returns False.
            RegObject.DeleteSubKey(KeyName)
        Catch DeleteException As Exception
            ReturnValue = False
        End Try
        Return ReturnValue
    End Function

    '########################################################################################
    ' Generic functions for searching XML documents

    Public Function SearchParameter(ByVal Doc As System.Xml.XmlDocument, ByVal ParameterName As String) As String
        Dim SingleNode As System.Xml.XmlNode
        Try
            ' The "//" prefix matches the first element with this name at any depth; no match
            ' leaves SingleNode Nothing, so InnerText throws and the sentinel "**Error**" is
            ' returned, which callers must test for.
            SingleNode = Doc.SelectSingleNode("//" & ParameterName)
            Return SingleNode.InnerText
        Catch Err As Exception
            Return "**Error**"
        End Try
    End Function

    Public Function SearchParameter(ByVal Doc As System.Xml.XmlDocument, ByVal NodeName As String, ByVal ParameterName As String) As String
        Dim SingleNode As System.Xml.XmlNode
        Try
            ' Example: NodeName "Mail" and ParameterName "Server" give the XPath "//Mail/Server",
            ' the first Server child of any Mail element.
            SingleNode = Doc.SelectSingleNode("//" & NodeName & "/" & ParameterName)
            Return SingleNode.InnerText
        Catch Err As Exception
            Return "**Error**"
        End Try
    End Function

    '#######################################################################################

    Function CreateAppendElement(ByVal parentNode As System.Xml.XmlNode, ByVal name As String, Optional ByVal innerText As String = Nothing) As System.Xml.XmlElement
        ' The element is created from the parent's owning document so it can be appended there;
        ' passing no innerText leaves it without a text node.
        Dim elem As System.Xml.XmlElement = parentNode.OwnerDocument.CreateElement(name)
        If (innerText IsNot Nothing) Then
            elem.InnerText = innerText
        End If
        parentNode.AppendChild(elem)
        Return elem
    End Function

End Module
