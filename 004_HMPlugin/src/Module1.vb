' Runs a periodic SQL Server connection check as a plug-in to a host application that it reaches
' only by reflection into the entry assembly's types ProcessNotification and Logging. TimerStart
' loads settings from the registry and arms CheckTimer; each tick calls TimerFire, then RunCheck,
' which connects, sends notifications, writes database logs and stores the latest result. The
' module-level fields are the shared state between the configuration paths (registry through
' ReadValues and WriteValues, XML through Import and Export) and the check itself. CallerNamespace
' must be set before anything that logs, because every host call is resolved from it.
Imports System.Xml

Module Module1
    ''' <summary>
    ''' Used as the registry subkey, the XML element name, the plug-in name passed to the host and
    ''' the prefix of every text log line.
    ''' </summary>
    Public _Name = "CheckMSSQL"

    ''' <summary>
    ''' Created outside this module; TimerStart and TimerStop only change its schedule, so it must
    ''' exist before either is called.
    ''' </summary>
    Friend CheckTimer As System.Threading.Timer

    ''' <summary>
    ''' Namespace prefix used to find the host types by name, for example CallerNamespace &amp;
    ''' ".Logging"; if it is wrong, GetType returns Nothing and the later GetMethod call throws.
    ''' </summary>
    Friend CallerNamespace As String
    Private IconName As String = "HM_Plugin.MSSQL.gif"

    ''' <summary>
    ''' Connection settings for the check; these initial values are the same defaults that
    ''' ReadValues restores when a registry value is missing.
    ''' </summary>
    Public DatabaseServer As String = "SQLServer"
    Public UseWindowsAuthentication As Boolean = False
    Public ConnectionTimeout As Integer = 15
    Public UserName As String = "User Name"
    Public Password As String = "Password"

    ''' <summary>
    ''' Time and result of the previous check, kept in memory only; RunCheck updates them after
    ''' notifying and logging, so Notify and Log2DB still see the earlier run.
    ''' </summary>
    Friend LastTime As DateTime
    Friend LastResult As Integer
    Friend Hostname As String
    ''' <summary>
    ''' Adds progress messages to the text log when set; nothing in this module assigns it.
    ''' </summary>
    Friend _VerboseLogging As Boolean
    ''' <summary>
    ''' Set once ReadValues has run through, even when some values fell back to defaults.
    ''' </summary>
    Friend LoadedParameters As Boolean
    Friend CheckSeconds As Integer
    Friend CheckEnabled As Boolean
    Friend LoggingEnabled As Boolean
    Friend NotifyEnabled As Boolean
    Friend SMSNotifyEnable As Boolean
    ''' <summary>
    ''' Used both to write GetLastCheckTime and to parse it back, so the stored text keeps a single
    ''' format.
    ''' </summary>
    Friend myDTFI As System.Globalization.DateTimeFormatInfo


    ''' <summary>
    ''' Builds the plug-in icon from the embedded resource named IconName in the calling assembly's
    ''' manifest; on failure it logs the error and returns Nothing.
    ''' </summary>
    Public Function CheckIcon() As System.Drawing.Image
        Try
            Dim stream As System.IO.Stream = System.Reflection.Assembly.GetCallingAssembly.GetManifestResourceStream(IconName)
            Dim WindowsIcon As System.Drawing.Bitmap = New System.Drawing.Bitmap(stream)
            Return WindowsIcon
        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Reads back the result code that RunCheck stored; returns 0 when the value has never been
    ''' written.
    ''' </summary>
    Public Function GetLastStatus() As Integer
        Try
            Dim KeyValue As String
            If ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\GetLastStatus", KeyValue) = False Then
                Return 0
            End If

            Return CInt(KeyValue)
        Catch ex As Exception
            Log(ex.ToString)

        End Try
    End Function
    ''' <summary>
    ''' Reads back the message text that RunCheck stored, or a fixed explanatory text when the check
    ''' has never stored one.
    ''' </summary>
    Public Function GetLastStatusDetails() As String
        Try
            Dim KeyValue As String
            If ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\GetLastStatusDetails", KeyValue) = False Then
                Return "The result details is null, maybe the check has never been started..."
            End If

            Return KeyValue
        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Function
    ''' <summary>
    ''' Falls back to the current time when no check time has been stored yet.
    ''' </summary>
    Public Function GetLastCheckTime() As DateTime
        Try
            Dim KeyValue As String
            If ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\GetLastCheckTime", KeyValue) = False Then
                Return Now
            End If
            ' Parses with the same myDTFI that RunCheck uses to write the value, so the day and
            ' month order match.
            Return DateTime.Parse(KeyValue, myDTFI)
        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Function

    Public Sub GetHostname()
        Try
            Hostname = System.Environment.MachineName.ToString()
        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' The alias comes from a key shared by all checks rather than this check's subkey; without it,
    ''' the machine name is returned.
    ''' </summary>
    Public Function GetHostnameAlias()
        Dim Alias_ As String = ""
        If ReadValue("HKLM\SOFTWARE\PelveNia\HostName", Alias_) = False Then
            Alias_ = (System.Environment.MachineName.ToString())
        End If
        Return Alias_
    End Function


    ''' <summary>
    ''' Calls the host's static ProcessNotificationEngine, or ProcessNotificationEngineSMS when
    ''' SMSNotify is True, passing the current and previous results so the host can compare them;
    ''' errors are only logged.
    ''' </summary>
    Public Function Notify(ByVal Result As Integer, ByVal MessageString As String, Optional ByVal SMSNotify As Boolean = False)
        Try
            Dim Types() As System.Type = System.Reflection.Assembly.GetEntryAssembly.GetTypes
            Dim flags As System.Reflection.BindingFlags = System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.Static
            ' The host type is looked up by full name in the entry assembly, not in this plug-in's
            ' assembly.
            Dim TargetType As System.Type = System.Reflection.Assembly.GetEntryAssembly.GetType(CallerNamespace & ".ProcessNotification")
            Dim ProcessNotification As System.Reflection.MethodInfo
            If SMSNotify Then
                ProcessNotification = TargetType.GetMethod("ProcessNotificationEngineSMS", flags)
            Else
                ProcessNotification = TargetType.GetMethod("ProcessNotificationEngine", flags)
            End If


            Dim UsedObject As Object = Nothing
            ' The seven arguments must match the host method's parameter order: host, check name,
            ' new result, last result, last time, message and a trailing False flag.
            Dim params() As Object = New Object() {}
            ReDim params(6)
            params(0) = Hostname
            params(1) = [_Name]
            params(2) = Result
            params(3) = LastResult
            params(4) = LastTime
            params(5) = MessageString
            params(6) = False
            ProcessNotification.Invoke(UsedObject, params)
        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Function


    ''' <summary>
    ''' Suppresses repeated success entries and marks a recovery. With LastResult 2 and Result 0,
    ''' the entry is logged as 3; on the next run Result 0 with LastResult 0 (RunCheck stores the
    ''' raw 0) exits without logging, as does Result 0 with LastResult 3. Non-zero results are
    ''' always logged.
    ''' </summary>
    Public Function Log2DB(ByVal Result As Integer, ByVal MessageString As String)
        Try
            'Exit if the last result is already logged
            If Result = 0 And (LastResult = 0 Or LastResult = 3) Then
                Exit Function
            ElseIf Result = 0 And (LastResult = 1 Or LastResult = 2) Then
                ' The changed value only affects the database entry, because Result is passed
                ' ByVal.
                Result = 3
            End If


            Dim Types() As System.Type = System.Reflection.Assembly.GetEntryAssembly.GetTypes
            Dim flags As System.Reflection.BindingFlags = System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.Static
            Dim TargetType As System.Type = System.Reflection.Assembly.GetEntryAssembly.GetType(CallerNamespace & ".Logging")
            Dim Log2DBDirect As System.Reflection.MethodInfo = TargetType.GetMethod("Log2DB", flags)

            Dim UsedObject As Object = Nothing

            ' Extra columns for the host database, one row per field in the order name, type and
            ' value; the names and types match the pairs that GetFieldsList reports.
            Dim FieldData(1, 2) As String
            FieldData(0, 0) = "DBServerName"
            FieldData(0, 1) = "String255"
            FieldData(0, 2) = DatabaseServer
            FieldData(1, 0) = "ConnectionTime"
            FieldData(1, 1) = "Number"
            FieldData(1, 2) = CStr(ConnectionTimeout)

            Dim params() As Object = New Object() {}

            ReDim params(4)
            params(0) = Hostname
            params(1) = [_Name]
            params(2) = Result
            params(3) = MessageString
            params(4) = FieldData
            Log2DBDirect.Invoke(UsedObject, params)
        Catch ex As Exception
            Log(ex.ToString)
        End Try

    End Function


    ''' <summary>
    ''' Passes the host the result and the current time as text formatted with myDTFI, so the host
    ''' records when the check last ran.
    ''' </summary>
    Public Function LogRunCheckDateTime(ByVal Result As Integer)
        Try
            Dim Types() As System.Type = System.Reflection.Assembly.GetEntryAssembly.GetTypes
            Dim flags As System.Reflection.BindingFlags = System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.Static
            Dim TargetType As System.Type = System.Reflection.Assembly.GetEntryAssembly.GetType(CallerNamespace & ".Logging")
            Dim LogRunCheckDateTimeDirect As System.Reflection.MethodInfo = TargetType.GetMethod("LogRunCheckDateTime", flags)

            Dim UsedObject As Object = Nothing
            Dim params() As Object = New Object() {}


            ReDim params(3)
            params(0) = Hostname
            params(1) = [_Name]
            params(2) = Result
            params(3) = Now.ToString(myDTFI)

            LogRunCheckDateTimeDirect.Invoke(UsedObject, params)
        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Function


    ''' <summary>
    ''' Writes one line to the host's TextFileLogging, prefixed with "[CheckMSSQL] ". There is no
    ''' handler here, so a failed host lookup raises to the caller.
    ''' </summary>
    Public Function Log(ByVal messagestring As String)
        Dim Types() As System.Type = System.Reflection.Assembly.GetEntryAssembly.GetTypes
        Dim flags As System.Reflection.BindingFlags = System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.Static
        Dim TargetType As System.Type = System.Reflection.Assembly.GetEntryAssembly.GetType(CallerNamespace & ".Logging")
        Dim logtextfile As System.Reflection.MethodInfo = TargetType.GetMethod("TextFileLogging", flags)

        Dim UsedObject As Object = Nothing
        Dim params() As Object = New Object() {}

        'Textfile logging call
        ReDim params(0)
        params(0) = "[" & [_Name] & "] " & messagestring
        logtextfile.Invoke(UsedObject, params)

    End Function

    ''' <summary>
    ''' Reloads settings before arming the timer, so changes in the registry apply on each start. If
    ''' the check is disabled, the timer is not changed.
    ''' </summary>
    Public Sub TimerStart()
        Try
            ReadValues()
            If CheckEnabled Then
                ' Due time and period are both in milliseconds, so CheckSeconds 60 gives a first
                ' tick after 60000 ms and then one every 60000 ms.
                CheckTimer.Change(CheckSeconds * 1000, CheckSeconds * 1000)
            End If

        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Sub

    Public Sub TimerStop()
        ' A due time and period of -1 (Timeout.Infinite) stop further ticks without disposing the
        ' timer.
        CheckTimer.Change(-1, -1)
    End Sub

    ''' <summary>
    ''' Timer callback; the state object is not used.
    ''' </summary>
    Public Sub TimerFire(ByVal udtObject As Object)
        If _VerboseLogging Then
            Log("Run Check")
        End If
        RunCheck()
    End Sub

    ''' <summary>
    ''' Reads a registry value through the WScript.Shell COM object and returns False on any error,
    ''' including a missing key. Callers pass Integer and Boolean fields as KeyValue, and VB
    ''' converts the text when it copies the value back after the call.
    ''' </summary>
    Function ReadValue(ByVal KeyName As String, ByRef KeyValue As String) As Boolean
        Dim WSHShell As Object
        ReadValue = False
        Try
            WSHShell = CreateObject("Wscript.Shell")
            KeyValue = WSHShell.RegRead(KeyName)
            ReadValue = True
        Catch
        End Try
    End Function

    ''' <summary>
    ''' Always stores REG_SZ text, so numbers and Booleans are saved as strings such as "60" or
    ''' "True" and converted again by ReadValue.
    ''' </summary>
    Function WriteStringValue(ByVal KeyName As String, ByVal KeyValue As String) As Boolean
        Dim WSHShell As Object
        WriteStringValue = True
        Try
            WSHShell = CreateObject("Wscript.Shell")
            WSHShell.RegWrite(KeyName, KeyValue, "REG_SZ")
        Catch
            WriteStringValue = False
            Log("Failed to Write registry value: " & KeyName)
        End Try
    End Function

    ''' <summary>
    ''' Finds the first element with this name under any CheckMSSQL element. A missing node makes cn
    ''' Nothing, and the resulting exception is turned into the "**Error**" marker that Import
    ''' checks for.
    ''' </summary>
    Private Function SearchParameter(ByVal Doc As XmlDocument, ByVal ParameterName As String) As String
        Try
            Dim cn As XmlNode
            cn = Doc.SelectSingleNode("//" & [_Name] & "/" & ParameterName)
            Return cn.InnerText
        Catch ex As Exception
            If _VerboseLogging Then
                Log("Error importing parameter:" & ParameterName)
            End If
            Return "**Error**"
        End Try
    End Function

    ''' <summary>
    ''' Collects the text of every matching element by joining the values with ";" and then
    ''' splitting. Nodes "a" and "b" give "a;b;", which is trimmed to "a;b" and becomes {"a", "b"}.
    ''' A value that itself contains ";" comes back as several items.
    ''' </summary>
    Private Function SearchParameterArray(ByVal Doc As XmlDocument, ByVal ParameterName As String) As String()
        Try
            Dim cn As XmlNode
            Dim cnl As XmlNodeList
            Dim StringTempBuffer As String = ""
            cnl = Doc.SelectNodes("//" & [_Name] & "/" & ParameterName)
            For Each cn In cnl
                StringTempBuffer = StringTempBuffer & cn.InnerText & ";"
            Next
            If StringTempBuffer <> "" Then
                StringTempBuffer = StringTempBuffer.Remove(StringTempBuffer.Length - 1, 1)
                SearchParameterArray = StringTempBuffer.Split(";"c)
            Else
                ' No matches give an empty array rather than Nothing.
                SearchParameterArray = Array.CreateInstance(GetType(String), 0)
            End If

        Catch ex As Exception
            If _VerboseLogging Then
                Log("Error importing parameter:" & ParameterName)
            End If
        End Try
    End Function

    ''' <summary>
    ''' Creates the element through the parent's OwnerDocument, because an element can only be
    ''' appended inside the document that created it.
    ''' </summary>
    Public Function CreateAppendElement(ByVal parentNode As XmlNode, ByVal name As String, Optional ByVal innerText As String = Nothing) As XmlElement
        Dim elem As XmlElement = parentNode.OwnerDocument.CreateElement(name)
        If Not innerText Is Nothing Then elem.InnerText = innerText
        parentNode.AppendChild(elem)
        Return elem
    End Function

    ''' <summary>
    ''' Loads every setting from this check's registry subkey. Each missing value is reset to its
    ''' default and clears LoadValue, so that the full set is written back once at the end and later
    ''' reads find every key.
    ''' </summary>
    Sub ReadValues()
        Try
            'If All Parameters Loaded then True
            Dim LoadValue As Boolean = True
            If _VerboseLogging Then
                Log("Reading Values")
            End If

            If ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & [_Name] & "\CheckSeconds", CheckSeconds) = False Then
                CheckSeconds = 60
                LoadValue = False
            End If
            If ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & [_Name] & "\CheckEnabled", CheckEnabled) = False Then
                CheckEnabled = False
                LoadValue = False
            End If
            If ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & [_Name] & "\LoggingEnabled", LoggingEnabled) = False Then
                LoggingEnabled = False
                LoadValue = False
            End If

            ' With no stored hostname, the machine name is used and then saved by WriteValues.
            If ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & [_Name] & "\Hostname", Hostname) = False Then
                GetHostname()
                LoadValue = False
            End If

            If ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & [_Name] & "\NotifyEnabled", NotifyEnabled) = False Then
                NotifyEnabled = False
                LoadValue = False
            End If
            If ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & [_Name] & "\SMSNotifyEnable", SMSNotifyEnable) = False Then
                SMSNotifyEnable = False
                LoadValue = False
            End If

            'My custom parameters
            If ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & [_Name] & "\DBServerName", DatabaseServer) = False Then
                DatabaseServer = "SQLServer"
                LoadValue = False
            End If

            If ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & [_Name] & "\UseWindowsAuthentication", UseWindowsAuthentication) = False Then
                UseWindowsAuthentication = False
                LoadValue = False
            End If

            If ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & [_Name] & "\ConnectionTimeout", ConnectionTimeout) = False Then
                ConnectionTimeout = 15
                LoadValue = False
            End If

            If ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & [_Name] & "\UserName", UserName) = False Then
                UserName = "User Name"
                LoadValue = False
            End If
            If ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & [_Name] & "\Password", Password) = False Then
                Password = "Password"
                LoadValue = False
            End If

            ' Writes all values, not only the missing ones, so any value read successfully is
            ' stored again unchanged.
            If Not LoadValue Then
                If _VerboseLogging Then
                    Log("Some parameters weren't readed correctly, I set it to the default values and saved")
                End If
                WriteValues()
            End If

            LoadedParameters = True
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Saves every setting to the registry as text. Failures are logged per value by
    ''' WriteStringValue and do not stop the remaining writes.
    ''' </summary>
    Sub WriteValues()
        Try
            If _VerboseLogging Then
                Log("Writing Values")
            End If
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & [_Name] & "\CheckSeconds", CheckSeconds)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & [_Name] & "\CheckEnabled", CheckEnabled)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & [_Name] & "\LoggingEnabled", LoggingEnabled)

            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & [_Name] & "\NotifyEnabled", NotifyEnabled)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & [_Name] & "\SMSNotifyEnable", SMSNotifyEnable)


            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & [_Name] & "\Hostname", Hostname)

            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & [_Name] & "\DBServerName", DatabaseServer)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & [_Name] & "\UseWindowsAuthentication", UseWindowsAuthentication)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & [_Name] & "\ConnectionTimeout", ConnectionTimeout)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & [_Name] & "\UserName", UserName)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & [_Name] & "\Password", Password)
        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Performs one connection test. An interactive call skips notifications and database logging
    ''' but still updates LastTime, LastResult and the stored status values that the GetLast*
    ''' functions read.
    ''' </summary>
    Sub RunCheck(Optional ByVal interactive As Boolean = False)
        Dim ChkRes As Integer
        Dim MsgStr As String = ""
        Try
            Dim Connection As CheckMSSQL.CMSSQL
            Connection = New CheckMSSQL.CMSSQL
            Dim Authentication As CheckMSSQL.AuthenticationMode


            ChkRes = 0

            If _VerboseLogging Then
                Log("Connecting To SQL Server: " & DatabaseServer)
            End If

            If UseWindowsAuthentication Then
                Authentication = CheckMSSQL.AuthenticationMode.WindowAuthentication
            Else
                Authentication = CheckMSSQL.AuthenticationMode.SqlServerAuthentication
            End If


            ' The result code comes from CMSSQL.Connect using the configured timeout and the
            ' chosen authentication mode.
            ChkRes = Connection.Connect(DatabaseServer, UserName, Password, Authentication, ConnectionTimeout)

            ' Only 2 counts as a failure for the message; every other code gets the success text.
            If ChkRes = 2 Then
                MsgStr = "Failed to Connect SQL Server: " & DatabaseServer
            Else
                MsgStr = "Connection Sucessful To SQLServer: " & DatabaseServer
            End If

            'its not an interactive call, perform logging and notifications
            If Not interactive Then

                ' SMS and regular notification are independent, so with both enabled the host is
                ' called twice with the same result.
                If SMSNotifyEnable Then
                    Notify(ChkRes, MsgStr, True)
                End If

                If NotifyEnabled Then
                    Notify(ChkRes, MsgStr)
                End If

                If LoggingEnabled Then
                    Log2DB(ChkRes, MsgStr)
                    LogRunCheckDateTime(ChkRes)
                End If
            End If

            ' Updated only after notifying and logging, because those calls compare against the
            ' previous run.
            LastTime = Now
            LastResult = ChkRes

            ' These three values are the ones that GetLastStatus, GetLastStatusDetails and
            ' GetLastCheckTime read back.
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & [_Name] & "\GetLastStatus", ChkRes)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & [_Name] & "\GetLastStatusDetails", MsgStr)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & [_Name] & "\GetLastCheckTime", Now.ToString(myDTFI))

        Catch ex As Exception
            ChkRes = 2
            MsgStr = "Error performing check"
            Log(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Loads settings from an XML file in two passes. The first pass checks that all eleven
    ''' parameters exist. Only when none is missing and Simulate is False does the second pass
    ''' assign them, so a file with a missing value changes nothing. Returns True when all
    ''' parameters were found.
    ''' </summary>
    Function Import(ByVal FileName As String, Optional ByVal Simulate As Boolean = False) As Boolean
        Try
            If _VerboseLogging Then
                Log("Starting Import")
            End If
            Dim Doc As New XmlDocument
            Dim Errors As Boolean = False
            Doc.Load(FileName)

            Dim ParamtersValue As String

            'if alla parameters are readed correctly then ErrInParameters = FALSE else TRUE
            ParamtersValue = SearchParameter(Doc, "CheckSeconds")
            If ParamtersValue = "**Error**" Then Errors = True
            ParamtersValue = SearchParameter(Doc, "CheckEnabled")
            If ParamtersValue = "**Error**" Then Errors = True
            ParamtersValue = SearchParameter(Doc, "LoggingEnabled")
            If ParamtersValue = "**Error**" Then Errors = True
            ParamtersValue = SearchParameter(Doc, "NotifyEnabled")
            If ParamtersValue = "**Error**" Then Errors = True
            ParamtersValue = SearchParameter(Doc, "SMSNotifyEnable")
            If ParamtersValue = "**Error**" Then Errors = True
            ParamtersValue = SearchParameter(Doc, "Hostname")
            If ParamtersValue = "**Error**" Then Errors = True

            'Custom parameters
            ParamtersValue = SearchParameter(Doc, "DatabaseServer")
            If ParamtersValue = "**Error**" Then Errors = True
            ParamtersValue = SearchParameter(Doc, "UseWindowsAuthentication")
            If ParamtersValue = "**Error**" Then Errors = True
            ParamtersValue = SearchParameter(Doc, "ConnectionTimeout")
            If ParamtersValue = "**Error**" Then Errors = True
            ParamtersValue = SearchParameter(Doc, "UserName")
            If ParamtersValue = "**Error**" Then Errors = True
            ParamtersValue = SearchParameter(Doc, "Password")
            If ParamtersValue = "**Error**" Then Errors = True

            ' Conversion errors here, such as CInt on non-numeric text, jump to the handler after
            ' the earlier fields have already been assigned.
            If Not Simulate And Not Errors Then
                CheckSeconds = CInt(SearchParameter(Doc, "CheckSeconds"))
                CheckEnabled = CBool(SearchParameter(Doc, "CheckEnabled"))
                LoggingEnabled = CBool(SearchParameter(Doc, "LoggingEnabled"))
                NotifyEnabled = CBool(SearchParameter(Doc, "NotifyEnabled"))
                SMSNotifyEnable = CBool(SearchParameter(Doc, "SMSNotifyEnable"))
                Hostname = SearchParameter(Doc, "Hostname")


                DatabaseServer = SearchParameter(Doc, "DatabaseServer")
                UseWindowsAuthentication = CBool(SearchParameter(Doc, "UseWindowsAuthentication"))
                ConnectionTimeout = CInt(SearchParameter(Doc, "ConnectionTimeout"))
                UserName = SearchParameter(Doc, "UserName")
                Password = SearchParameter(Doc, "Password")
            End If

            ' In Simulate mode this is the only effect, so it can be used to validate a file
            ' before applying it.
            Return Not Errors
        Catch ex As Exception
            ' Errors are shown in a message box in Simulate mode and written to the text log
            ' otherwise.
            If Simulate = False Then
                Log(ex.ToString)
            Else
                MsgBox(ex.ToString)
            End If
        End Try
    End Function

    ''' <summary>
    ''' Builds an element named after the check, with one child per setting, in the same element
    ''' names that Import searches for. The returned element belongs to a new XmlDocument, so a
    ''' caller must import it before appending it to another document.
    ''' </summary>
    Function Export() As XmlElement
        Try
            If _VerboseLogging Then
                Log("Starting Export")
            End If
            Dim Doc As New XmlDocument
            Dim Element As XmlElement = Doc.CreateElement([_Name])
            CreateAppendElement(Element, "CheckSeconds", CStr(CheckSeconds))
            ' CStr of a Boolean gives "True" or "False", which CBool in Import accepts.
            CreateAppendElement(Element, "CheckEnabled", CStr(CheckEnabled))
            CreateAppendElement(Element, "LoggingEnabled", CStr(LoggingEnabled))
            CreateAppendElement(Element, "Hostname", Hostname)
            CreateAppendElement(Element, "NotifyEnabled", CStr(NotifyEnabled))
            CreateAppendElement(Element, "SMSNotifyEnable", CStr(SMSNotifyEnable))

            CreateAppendElement(Element, "DatabaseServer", DatabaseServer)
            CreateAppendElement(Element, "UseWindowsAuthentication", CStr(UseWindowsAuthentication))
            CreateAppendElement(Element, "ConnectionTimeout", CStr(ConnectionTimeout))
            CreateAppendElement(Element, "UserName", UserName)
            CreateAppendElement(Element, "Password", Password)
            Export = Element

        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Reports the extra database columns as type and name pairs, the same fields that Log2DB fills
    ''' with values.
    ''' </summary>
    Function GetFieldsList() As String(,)
        Try
            GetFieldsList = (New String(,) {{"String255", "DBServerName"}, {"Number", "ConnectionTime"}})
        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Function
End Module
