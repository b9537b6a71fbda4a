' Keeps a service add-on's configuration current by downloading a configuration file from a
' configured server on a timer and handing it to the host service's importer. Settings live as
' string values under a registry subkey named after _Name: ReadValues loads them and writes
' defaults back when any is missing, WriteValues saves them, and ImportConfig and Export move the
' same settings in and out of XML. TimerStart schedules CheckTimer from CheckSeconds, and each
' TimerFire runs RunCheck, which stores its outcome in LastResult and LastTime and in registry
' status values. All calls back into the host go through reflection on static methods of types in
' the entry assembly, found by prefixing CallerNamespace, so CallerNamespace must be set before
' logging, notifying or importing. CheckImportOnStart lets a forced download run once at service
' startup.
Imports System.IO
Imports System
Imports System.Xml
Imports AddOn.Reporting
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Threading
Imports System.Reflection

Module modImportConfiguration
#Region "AddOn Declarations"
    ''' <summary>
    ''' Not created here; TimerStart and TimerStop only reschedule it, so it must already exist, and
    ''' TimerFire has the TimerCallback signature it can be built with.
    ''' </summary>
    Friend CheckTimer As Threading.Timer
    ''' <summary>
    ''' Prefix for the host types, e.g. CallerNamespace &amp; ".Logging"; if it is wrong, GetType
    ''' returns Nothing and every reflected call fails.
    ''' </summary>
    Friend CallerNamespace As String
    Private IconName As String = "HM_Plugin.MSSQL.gif"
#End Region

#Region "PelveNia Declarations"
    ''' <summary>
    ''' Doubles as the registry subkey, the log prefix, the module name sent in notifications and
    ''' the root element name in Export.
    ''' </summary>
    Public _Name = "ImportConfiguration"
#End Region

#Region "Module Paramaters"
    ' Add here the Module Paramters that you want to save in Registry
    Public ConfigServer As String = ""
    Public DefaultConfiguration As String = ""
    ''' <summary>
    ''' When True, RunCheck asks the server for DefaultConfiguration by name instead of passing an
    ''' empty name.
    ''' </summary>
    Public ForceAtStartUp As Boolean = False
    Public HostNameAlias As String = ""
    Public HostNamePrefix As String = ""

#End Region

#Region "Module Engine Code"
    Friend LoadedParameters As Boolean
    Friend Hostname As String
    Friend CheckSeconds As Integer
    Friend CheckEnabled As Boolean
    ''' <summary>
    ''' Set by RunCheck and sent by Notify as the previous result and time.
    ''' </summary>
    Friend LastResult As Integer
    Friend LastTime As DateTime
    ''' <summary>
    ''' Format provider for the check time that RunCheck writes to the registry.
    ''' </summary>
    Friend myDTFI As System.Globalization.DateTimeFormatInfo

#End Region

#Region "Code to do the check, store results and control the Module"

#Region "Methods to Report back to Service"

    ''' <summary>
    ''' Fallback used by ReadValues when no host name is stored in the registry.
    ''' </summary>
    Public Sub GetHostname()
        Try
            Hostname = System.Environment.MachineName.ToString
        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Calls ProcessNotificationEngine on the host with seven positional arguments: host name,
    ''' module name, new result, the result and time RunCheck last stored, message, and False; the
    ''' order must match the host method's parameters.
    ''' </summary>
    Public Function Notify(ByVal Result As Integer, ByVal MessageString As String)
        Try
            ' Code to Execute
            Dim oArType = System.Reflection.Assembly.GetEntryAssembly.GetTypes
            Dim bindFlags As BindingFlags = BindingFlags.Public Or BindingFlags.Static
            Dim MyType As Type = System.Reflection.Assembly.GetEntryAssembly.GetType(CallerNamespace & ".ProcessNotification")
            Dim Method As MethodInfo = MyType.GetMethod("ProcessNotificationEngine", bindFlags)

            Dim Params As Object
            Dim PassedObjects As Object = Nothing
            Params = New Object
            ReDim Params(6)
            Params(0) = Hostname
            Params(1) = _Name
            Params(2) = Result
            Params(3) = LastResult
            Params(4) = LastTime
            Params(5) = MessageString
            Params(6) = False

            Method.Invoke(PassedObjects, Params)

        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Forwards the host name, check name and data set to the host's Logging.LogActionResult.
    ''' </summary>
    Public Function LogActionResult(ByVal CheckName As String, ByVal dSet As DataSet)

        Try
            ' Code to Execute
            Dim oArType = System.Reflection.Assembly.GetEntryAssembly.GetTypes
            Dim bindFlags As BindingFlags = BindingFlags.Public Or BindingFlags.Static
            Dim MyType As Type = System.Reflection.Assembly.GetEntryAssembly.GetType(CallerNamespace & ".Logging")
            Dim Method As MethodInfo = MyType.GetMethod("LogActionResult", bindFlags)

            Dim Params As Object
            Dim PassedObjects As Object = Nothing
            Params = New Object
            ReDim Params(2)
            Params(0) = Hostname
            Params(1) = CheckName
            Params(2) = dSet

            Method.Invoke(PassedObjects, Params)
        Catch ex As Exception
            Log(ex.ToString)
        End Try

    End Function

    Public Function Log2DB(ByVal Result As Integer, ByVal MessageString As String)
        Try

        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' No Try here, so a failure to find or invoke the host logger reaches the caller, including
    ''' the Catch blocks that call Log. Example: "timeout" is logged as "[ImportConfiguration]
    ''' timeout".
    ''' </summary>
    Public Function Log(ByVal messagestring As String)
        Dim oArType = System.Reflection.Assembly.GetEntryAssembly.GetTypes
        Dim bindFlags As BindingFlags = BindingFlags.Public Or BindingFlags.Static
        Dim MyType As Type = System.Reflection.Assembly.GetEntryAssembly.GetType(CallerNamespace & ".Logging")
        Dim Method As MethodInfo = MyType.GetMethod("TextFileLogging", bindFlags)

        Dim Params As Object
        Dim PassedObjects As Object = Nothing
        Params = New Object
        ReDim Params(0)
        Params(0) = "[" & _Name & "] " & messagestring

        Method.Invoke(PassedObjects, Params)

    End Function

#End Region

#Region "Service Integration Functions"

    ''' <summary>
    ''' Passes the path of a downloaded configuration file to the host's
    ''' Importer.ImportConfiguration, which does the actual import.
    ''' </summary>
    Public Function ImportConfigInService(ByVal FileName As String)
        Try
            ' Code to Execute
            Dim oArType = System.Reflection.Assembly.GetEntryAssembly.GetTypes
            Dim bindFlags As BindingFlags = BindingFlags.Public Or BindingFlags.Static
            Dim MyType As Type = System.Reflection.Assembly.GetEntryAssembly.GetType(CallerNamespace & ".Importer")
            Dim Method As MethodInfo = MyType.GetMethod("ImportConfiguration", bindFlags)

            Dim Params As Object
            Dim PassedObjects As Object = Nothing
            Params = New Object
            ReDim Params(0)
            Params(0) = FileName

            Method.Invoke(PassedObjects, Params)
        Catch ex As Exception
            Log(ex.ToString)
        End Try

    End Function

#End Region

#Region "Timer Control Code"

    ''' <summary>
    ''' Re-reads the registry first so the current CheckSeconds and CheckEnabled are used. Due time
    ''' and period are equal, so with the default 300 the first check runs after 300000 ms, not
    ''' immediately. When disabled, the timer's schedule is left unchanged.
    ''' </summary>
    Public Sub TimerStart()
        Try
            ReadValues()
            If CheckEnabled = True Then
                CheckTimer.Change((CheckSeconds * 1000), (CheckSeconds * 1000))
            End If

        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Sub

    Public Sub TimerStop()
        ' -1 is Timeout.Infinite for both the due time and the period, which stops callbacks
        ' without disposing the timer, so TimerStart can restart it.
        CheckTimer.Change(-1, -1)
    End Sub

    ''' <summary>
    ''' The state argument is ignored; the check runs on the timer's thread-pool thread.
    ''' </summary>
    Public Sub TimerFire(ByVal udtObject As Object)

        RunCheck()
    End Sub

#End Region

#Region "Registry Functions"

    ''' <summary>
    ''' Returns True only when RegRead succeeds; a missing value raises, yielding False with
    ''' KeyValue left as passed. Callers also pass Integer and Boolean fields, which VB converts
    ''' back from the string on return, so stored text such as "300" or "True" must parse to that
    ''' type.
    ''' </summary>
    Public Function ReadValue(ByVal KeyName As String, ByRef KeyValue As String) As Boolean
        ReadValue = False
        Try
            Dim oShell As System.Object = CreateObject("Wscript.Shell")
            KeyValue = oShell.RegRead(KeyName)
            ReadValue = True
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Always writes REG_SZ, so numbers and booleans are stored as their CStr text, e.g. "300" or
    ''' "True". Returns False and logs the key when the write fails.
    ''' </summary>
    Public Function WriteStringValue(ByVal KeyName As String, ByVal KeyValue As String) As Boolean
        WriteStringValue = True
        Try
            Dim oShell As System.Object = CreateObject("Wscript.Shell")
            oShell.RegWrite(KeyName, KeyValue, "REG_SZ")
        Catch ex As Exception
            WriteStringValue = False
            Log("Failed to Write registry value: " & KeyName)
        End Try
    End Function

    ''' <summary>
    ''' Returns False on failure without logging.
    ''' </summary>
    Public Function deleteValue(ByVal KeyName As String) As Boolean
        deleteValue = True
        Try
            Dim oShell As System.Object = CreateObject("Wscript.Shell")
            oShell.RegDelete(KeyName)
        Catch ex As Exception
            deleteValue = False
        End Try
    End Function

#End Region

#Region "XML Config Reader"

    ''' <summary>
    ''' "//" matches the first element with that name anywhere in the document. A missing element
    ''' leaves ThisNode Nothing, and the resulting exception becomes the "**Error**" sentinel that
    ''' ImportConfig tests for; an empty element returns "" instead.
    ''' </summary>
    Public Function SearchParameter(ByVal Doc As XmlDocument, ByVal ParameterName As String) As String
        Try
            Dim ThisNode As XmlNode = Doc.SelectSingleNode("//" & ParameterName)
            SearchParameter = ThisNode.InnerText
        Catch ex As Exception
            SearchParameter = "**Error**"
        End Try
    End Function

    ''' <summary>
    ''' Restricts the match to a ParameterName child of a NodeName element; on failure it returns
    ''' Nothing rather than the sentinel.
    ''' </summary>
    Public Function SearchParameter(ByVal Doc As XmlDocument, ByVal NodeName As String, ByVal ParameterName As String) As String
        Try
            Dim ThisNode As XmlNode = Doc.SelectSingleNode("//" & NodeName & "/" & ParameterName)
            SearchParameter = ThisNode.InnerText
        Catch ex As Exception
        End Try
    End Function

#End Region

#Region "XML Serialization for Exporting"

    ''' <summary>
    ''' The element is created through the parent's owner document, since AppendChild rejects nodes
    ''' from another document. Passing Nothing leaves its text unset.
    ''' </summary>
    Public Function CreateAppendElement(ByVal parentNode As XmlNode, ByVal name As String, Optional ByVal innerText As String = Nothing) As XmlElement
        Dim el As XmlElement = parentNode.OwnerDocument.CreateElement(name)
        If innerText IsNot Nothing Then el.InnerText = innerText
        parentNode.AppendChild(el)
        Return el
    End Function

#End Region

#Region "Module Paramater Read and Write"

    ''' <summary>
    ''' Each missing value gets a default and clears ValueOK, and one WriteValues call then stores
    ''' the full set so later reads succeed. ConfigServer must be read before CheckEnabled, whose
    ''' default depends on it: with a server set and no CheckEnabled value, checking is enabled.
    ''' Hostname comes from a key outside the module subkey, falls back to the machine name and is
    ''' not written back.
    ''' </summary>
    Public Sub ReadValues()
        Try
            Dim ValueOK As Boolean = True

            If Not ReadValue("HKLM\SOFTWARE\PelveNia\AddOn\" & _Name & "\CheckSeconds", CheckSeconds) Then
                CheckSeconds = 300
                ValueOK = False
            End If
            If Not ReadValue("HKLM\SOFTWARE\PelveNia\AddOn\" & _Name & "\HostNameAlias", HostNameAlias) Then
                HostNameAlias = ""
                ValueOK = False
            End If

            If Not ReadValue("HKLM\SOFTWARE\PelveNia\AddOn\" & _Name & "\HostNamePrefix", HostNamePrefix) Then
                HostNamePrefix = ""
                ValueOK = False
            End If

            If Not ReadValue("HKLM\SOFTWARE\PelveNia\HostName", Hostname) Then
                GetHostname()
                ValueOK = False
            End If
            If Not ReadValue("HKLM\SOFTWARE\PelveNia\AddOn\" & _Name & "\ConfigServer", ConfigServer) Then
                ConfigServer = ""
                ValueOK = False
            End If
            If Not ReadValue("HKLM\SOFTWARE\PelveNia\AddOn\" & _Name & "\CheckEnabled", CheckEnabled) Then
                If ConfigServer <> "" Then
                    CheckEnabled = True
                Else
                    CheckEnabled = False
                End If

                ValueOK = False
            End If
            If Not ReadValue("HKLM\SOFTWARE\PelveNia\AddOn\" & _Name & "\ForceAtStartup", ForceAtStartUp) Then
                ForceAtStartUp = False
                ValueOK = False
            End If
            If Not ReadValue("HKLM\SOFTWARE\PelveNia\AddOn\" & _Name & "\DefaultConfiguration", DefaultConfiguration) Then
                DefaultConfiguration = ""
                ValueOK = False
            End If

            If ValueOK = False Then
                WriteValues()
            End If

            LoadedParameters = True
        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Each WriteStringValue logs its own failure and returns, so one failed key does not stop the
    ''' rest from being written.
    ''' </summary>
    Public Sub WriteValues()
        Try
            WriteStringValue("HKLM\SOFTWARE\PelveNia\AddOn\" & _Name & "\CheckSeconds", CStr(CheckSeconds))
            WriteStringValue("HKLM\SOFTWARE\PelveNia\AddOn\" & _Name & "\CheckEnabled", CStr(CheckEnabled))
            WriteStringValue("HKLM\SOFTWARE\PelveNia\AddOn\" & _Name & "\HostNameAlias", HostNameAlias)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\AddOn\" & _Name & "\HostNamePrefix", HostNamePrefix)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\AddOn\" & _Name & "\ConfigServer", ConfigServer)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\AddOn\" & _Name & "\ForceAtStartup", CStr(ForceAtStartUp))
            WriteStringValue("HKLM\SOFTWARE\PelveNia\AddOn\" & _Name & "\DefaultConfiguration", DefaultConfiguration)

        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Sub

#End Region

#Region "Check Code"

    ''' <summary>
    ''' Without a server the check fails with "URL Missing". Otherwise the importer downloads,
    ''' passing DefaultConfiguration only when ForceAtStartUp is set.
    ''' </summary>
    Public Sub RunCheck(Optional ByVal interactive As Boolean = False)
        Dim CheckLastResult As Integer
        Dim CheckLastStatusDetails As String = Nothing
        Dim ci As clsConfigImporter
        Dim ConfigurationFile As String

        Try
            If ConfigServer <> "" Then
                ConfigurationFile = ""
                ci = New clsConfigImporter
                If ForceAtStartUp = True Then
                    ConfigurationFile = ci.DownLoadConfiguration(ConfigServer, DefaultConfiguration, "")
                Else
                    ConfigurationFile = ci.DownLoadConfiguration(ConfigServer, "", "")
                End If


                ' An empty return means the download failed; "NoUpdate" counts as success with
                ' nothing to import; any other value is treated as a file path and imported.
                If ConfigurationFile <> "" Then
                    If ConfigurationFile <> "NoUpdate" Then
                        ImportConfigInService(ConfigurationFile)
                    End If
                    CheckLastResult = lastResults.CheckPerformedSuccessfully
                Else
                    CheckLastResult = lastResults.CheckFailed
                    CheckLastStatusDetails = "Error while downloading Configuration File."
                    Log(CheckLastStatusDetails)
                End If
            Else
                CheckLastResult = lastResults.CheckFailed
                CheckLastStatusDetails = "URL Missing"
                Log(CheckLastStatusDetails)
            End If

            ' The outcome is kept both in memory for Notify and in three registry status values.
            LastResult = CheckLastResult
            LastTime = Now()

            WriteStringValue("HKLM\SOFTWARE\PelveNia\AddOn\" & _Name & "\GetLastStatus", CStr(CheckLastResult))
            WriteStringValue("HKLM\SOFTWARE\PelveNia\AddOn\" & _Name & "\GetLastStatusDetails", CheckLastStatusDetails)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\AddOn\" & _Name & "\GetLastCheckTime", Now().ToString(myDTFI))

        Catch ex As Exception
            CheckLastResult = lastResults.CheckFailed
            CheckLastStatusDetails = "Error while downloading Configuration File."
            Log(ex.ToString)
        End Try
    End Sub

#End Region

#Region "Import Functions"
    ''' <summary>
    ''' First checks that all five parameters exist, then applies them only when Simulate is False
    ''' and none are missing, so Simulate=True only validates. Applied values change only the
    ''' fields; the registry changes only when WriteValues runs. Text that CInt or CBool cannot
    ''' convert, e.g. "abc", throws after earlier fields were already set; the error is shown in a
    ''' message box and the function returns False.
    ''' </summary>
    Public Function ImportConfig(ByVal FileName As String, Optional ByVal Simulate As Boolean = False) As Boolean
        Dim ValueText As String
        Try
            Dim ConfigDocument As XmlDocument = New XmlDocument
            Dim InvalidConfig As Boolean

            ConfigDocument.Load(FileName)

            InvalidConfig = False

            ' Each lookup only flags absence; the value itself is read again in the apply step
            ' below.
            ValueText = SearchParameter(ConfigDocument, "CheckSeconds")
            If ValueText = "**Error**" Then
                InvalidConfig = True
            End If

            ValueText = SearchParameter(ConfigDocument, "CheckEnabled")
            If ValueText = "**Error**" Then
                InvalidConfig = True
            End If

            ValueText = SearchParameter(ConfigDocument, "ConfigServer")
            If ValueText = "**Error**" Then
                InvalidConfig = True
            End If

            ValueText = SearchParameter(ConfigDocument, "ForceAtStartup")
            If ValueText = "**Error**" Then
                InvalidConfig = True
            End If

            ValueText = SearchParameter(ConfigDocument, "DefaultConfiguration")
            If ValueText = "**Error**" Then
                InvalidConfig = True
            End If


            If Not Simulate And Not InvalidConfig Then
                CheckSeconds = CInt(SearchParameter(ConfigDocument, "CheckSeconds"))

                CheckEnabled = CBool(SearchParameter(ConfigDocument, "CheckEnabled"))

                ' An empty ConfigServer element keeps the current server, while an empty
                ' DefaultConfiguration does replace the current name.
                ValueText = SearchParameter(ConfigDocument, "ConfigServer")
                If ValueText <> "" Then
                    ConfigServer = ValueText
                End If

                ForceAtStartUp = CBool(SearchParameter(ConfigDocument, "ForceAtStartup"))

                DefaultConfiguration = SearchParameter(ConfigDocument, "DefaultConfiguration")

            End If



            ImportConfig = Not InvalidConfig
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

    End Function

#End Region

#Region "Export Function"
    ''' <summary>
    ''' Writes the five settings under the same element names that ImportConfig looks for, so the
    ''' output can be imported again. The root is owned by a new document but never appended to it,
    ''' so a caller must import it with ImportNode before adding it to another document.
    ''' </summary>
    Public Function Export() As XmlElement
        Try
            Dim ConfigDocument As XmlDocument = New XmlDocument
            Dim RootElement As XmlElement = ConfigDocument.CreateElement(_Name)
            CreateAppendElement(RootElement, "CheckSeconds", CStr(CheckSeconds))
            CreateAppendElement(RootElement, "CheckEnabled", CStr(CheckEnabled))
            CreateAppendElement(RootElement, "ConfigServer", ConfigServer)
            CreateAppendElement(RootElement, "ForceAtStartup", CStr(ForceAtStartUp))
            CreateAppendElement(RootElement, "DefaultConfiguration", DefaultConfiguration)

            Export = RootElement
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Function
#End Region

#Region "CheckNow Code"

    ''' <summary>
    ''' Returns True on every path that finishes, telling the service to go on with other
    ''' configuration XML; it returns False only when an exception is caught. The forced download
    ''' runs only when a server is set and ForceAtStartUp is on.
    ''' </summary>
    Public Function CheckImportOnStart() As Boolean
        CheckImportOnStart = False
        Try
            ReadValues()

            If ConfigServer = "" Then
                ' If no configuration server is specified then signal service not to look any further for XML
                CheckImportOnStart = True
                Exit Function
            End If

            If ForceAtStartUp = False Then
                ' If No startup check then signal service not to look any further for XML
                CheckImportOnStart = True
                Exit Function
            End If


            If ForceAtStartUp = True Then
                RunCheck()

                ' Disable "ForceAtStartup" Setting if it was Enabled (I want to be at Startup only the first time, this is intented to be a ONE TIME ONLY check)
                WriteStringValue("HKEY_LOCAL_MACHINE\SOFTWARE\PelveNia\AddOn\" & _Name & "\ForceAtStartup", CStr(False))
                ' Cleared both in the registry and in memory, so later timer checks pass an empty
                ' configuration name and the next startup skips the forced download.
                ForceAtStartUp = False

                ' Signal the Service to look for other ImportConfig XML files
                CheckImportOnStart = True
            End If

        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Function

#End Region

#End Region

End Module
