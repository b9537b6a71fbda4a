' Runs a scheduled keyword check over backup log files and connects it to a host application
' through reflection. A thread timer calls TimerFire, which runs RunCheck only at the configured
' hour and minute. RunCheck passes the log folder and keywords to cNTBackup, reports the result
' through Notify, Log2DB and LogRunCheckDateTime, and stores status values in the registry for the
' GetLast functions. Settings are module fields shared by every method: ReadValues loads them from
' the registry, WriteValues saves them, and Import and Export move them to and from XML. Every
' host call resolves a type under CallerNamespace in the entry assembly, so CallerNamespace must
' be set before any logging or notifying.
Imports Microsoft.Win32
Imports System.Drawing
Imports System.IO
Imports System.Xml

Module Module1
    ''' <summary>
    ''' Manifest resource name loaded by CheckIcon; it must match the embedded resource exactly,
    ''' including case.
    ''' </summary>
    Dim IconName As String = "HM_Plugin.NTBACKUP.gif"

    'The following parameters CAN changed by user, and is saved in the registry
    'CheckSeconds - The check interval frequency in seconds
    'CheckEnabled - Specify if the check is enabled
    'LoggingEnabled - Specify if the logging of the check status is enabled
    'CheckHour - hour when check run
    'CheckMinutes - minute when check run...
    'Path - the path to the NTBackup log files
    'SearchArray() - The keywords to search in the NTBackup log files
    'Those parameters are readed from the registry during application init, and saved to the registry when the are modified during run time


    'The Timer to run checks
    Friend CheckTimer As Threading.Timer
    ''' <summary>
    ''' Check name reused as the registry subkey under the check root, as the XML element name in
    ''' Import and Export, and as the prefix of every log line.
    ''' </summary>
    Public _Name = "CheckNTBackup"
    'Declare The namespace calling the Notify subroutine
    Friend CallerNamespace As String

    'Timer parameters
    Friend LastTime As DateTime
    ''' <summary>
    ''' Result of the previous RunCheck. Notify receives it as the prior result, and Log2DB compares
    ''' against it to suppress repeated OK entries.
    ''' </summary>
    Friend LastResult As Integer

    ''' <summary>
    ''' Filled from the registry by ReadValues, or from the machine name by GetHostname when that
    ''' value is missing; sent as the first argument of every host call.
    ''' </summary>
    Friend Hostname As String
    ''' <summary>
    ''' When set, adds progress lines to the text log in TimerFire, ReadValues, WriteValues,
    ''' RunCheck, Import, Export and the XML parameter lookups.
    ''' </summary>
    Friend _VerboseLogging As Boolean

    'Check if the parameters are readed from the registry at least one time
    Friend LoadedParameters As Boolean

    '*************************************************************
    'Check Paramenters read from registry or imported from XML file
    '*************************************************************
    Friend CheckSeconds As Integer
    ''' <summary>
    ''' When False, TimerStart leaves the timer stopped, so no scheduled check runs.
    ''' </summary>
    Friend CheckEnabled As Boolean
    ''' <summary>
    ''' Enables both Log2DB and LogRunCheckDateTime after a non-interactive check.
    ''' </summary>
    Friend LoggingEnabled As Boolean
    ''' <summary>
    ''' Enables the standard notification after a non-interactive check.
    ''' </summary>
    Friend NotifyEnabled As Boolean
    ''' <summary>
    ''' Enables the SMS notification, which RunCheck sends before the standard one.
    ''' </summary>
    Friend SMSNotifyEnable As Boolean

    '*************************************************************
    'Additional Check Paramenters read from registry or imported from XML file
    '*************************************************************

    'This parameter has the path for NTBackup logfiles
    ' Under Mono SystemDirectory is empty, and GetPathRoot("") throws; with the separator the root is "/".
    Public Path As String = System.IO.Path.GetPathRoot(Environment.SystemDirectory & System.IO.Path.DirectorySeparatorChar).ToString & "Documents and Settings\Administrator\Local Settings\Application Data\Microsoft\Windows NT\NTBackup\data"


    ''' <summary>
    ''' Used to format the last check time when it is written to the registry and to parse it again
    ''' in GetLastCheckTime, so both sides agree on the format.
    ''' </summary>
    Friend myDTFI As System.Globalization.DateTimeFormatInfo

    'Set the hour when must do the CHECK
    Public CheckHour As Integer = 2

    'CheckMinutes - minute when check run...
    Public CheckMinutes As Integer = 0

    'Reading SearchArray...
    Public SearchArray() As String

    ''' <summary>
    ''' Extra value sent to the host database logger as the LogPath field. RunCheck clears it before
    ''' each run.
    ''' </summary>
    Public LogPath As String = ""

    ''' <summary>
    ''' Returns Nothing after logging the exception if the resource is missing or is not a valid
    ''' image.
    ''' </summary>
    Public Function CheckIcon() As Image
        Try
            'Caution: The Icon name is case sensitive and is the Assembly name that include the icon (project properties)
            'followed by the icon name (Solution Explorer)
            Dim iconStream As Stream = System.Reflection.Assembly.GetCallingAssembly.GetManifestResourceStream(IconName)
            ' GetCallingAssembly is the assembly that called CheckIcon, so the resource must be
            ' embedded in that assembly.
            Dim localIcon As New Bitmap(iconStream)
            CheckIcon = localIcon
        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Reads the status that RunCheck stores after each run. It returns 0 when the value has never
    ''' been written.
    ''' </summary>
    Public Function GetLastStatus() As Integer
        Try

            Dim LastStatusValue As String

            If Not ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\GetLastStatus", LastStatusValue) = True Then
                GetLastStatus = 0
                Exit Function
            End If

            ' A stored value that is not numeric makes CInt throw; the exception is logged and the
            ' function returns its default of 0.
            GetLastStatus = CInt(LastStatusValue)
        Catch ex As Exception
            Log(ex.ToString)
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Returns the details text of the last run, or a fixed explanatory message when no run has
    ''' stored one yet.
    ''' </summary>
    Public Function GetLastStatusDetails() As String
        Try

            Dim LastStatusDetails As String

            If Not ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\GetLastStatusDetails", LastStatusDetails) = True Then
                GetLastStatusDetails = "The result details is null, maybe the check has never been started..."
                Exit Function
            End If

            GetLastStatusDetails = LastStatusDetails
        Catch ex As Exception
            Log(ex.ToString)
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Falls back to the current time when no check has stored a time. A parse failure is logged
    ''' and leaves the default DateTime.
    ''' </summary>
    Public Function GetLastCheckTime() As DateTime
        Try

            Dim LastCheckTime As String

            If Not ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\GetLastCheckTime", LastCheckTime) = True Then
                GetLastCheckTime = Now()
                Exit Function
            End If

            ' Parses with the same format info that RunCheck used to write the value, so the round
            ' trip keeps day and month in the same order.
            GetLastCheckTime = DateTime.Parse(LastCheckTime, myDTFI)

        Catch ex As Exception
            Log(ex.ToString)
        Finally

        End Try
    End Function

    Public Sub GetHostname()
        Try
            Hostname = Environment.MachineName.ToString
        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Reads a machine-wide alias from the root key, not from the per-check key, and falls back to
    ''' the machine name when it is absent.
    ''' </summary>
    Public Function GetHostnameAlias()
        Dim KeyValue As String = ""
        If Not ReadValue("HKLM\SOFTWARE\PelveNia\HostName", KeyValue) Then
            KeyValue = Environment.MachineName.ToString
        End If
        Return (KeyValue)
    End Function

    ''' <summary>
    ''' Calls the host's ProcessNotificationEngine, or ProcessNotificationEngineSMS when SMSNotify
    ''' is set. Both are public static methods on CallerNamespace.ProcessNotification in the entry
    ''' assembly.
    ''' </summary>
    Public Function Notify(ByVal Result As Integer, ByVal MessageString As String, Optional ByVal SMSNotify As Boolean = False)
        Try
            Dim MyType As Type() = Reflection.Assembly.GetEntryAssembly.GetTypes
            Dim Flags As Reflection.BindingFlags = (Reflection.BindingFlags.Public Or Reflection.BindingFlags.Static)
            Dim TypeToInvoke As Type = Reflection.Assembly.GetEntryAssembly.GetType(CallerNamespace & ".ProcessNotification")
            Dim MethodToInvoke As Reflection.MethodInfo
            If SMSNotify Then
                MethodToInvoke = TypeToInvoke.GetMethod("ProcessNotificationEngineSMS", Flags)
            Else
                MethodToInvoke = TypeToInvoke.GetMethod("ProcessNotificationEngine", Flags)
            End If
            Dim InstanceOfType As Object = Nothing
            Dim Parameter As Object

            Parameter = New Object

            ' The seven arguments are host, check name, new result, previous result, previous
            ' time, message, and False. RunCheck calls this before updating LastResult and
            ' LastTime, so the handler sees the prior run's values.
            Parameter = New Object(6) {}
            Parameter(0) = Hostname
            Parameter(1) = _Name
            Parameter(2) = Result
            Parameter(3) = LastResult
            Parameter(4) = LastTime
            Parameter(5) = MessageString
            Parameter(6) = False

            ' A Nothing instance is valid because the target method is static.
            MethodToInvoke.Invoke(InstanceOfType, Parameter)

        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Forwards a result to the host's Logging.Log2DB, but drops an OK result that follows another
    ''' OK result. Example: LastResult 2 and Result 0 is sent as 3, and the next 0 (after LastResult
    ''' 0) is skipped. Any non-zero result, Unknown included, is always sent.
    ''' </summary>
    Public Function Log2DB(ByVal Result As Integer, ByVal MessageString As String)
        Try
            'Log only if Result change
            If Result = 0 And (LastResult = 0 Or LastResult = 3) Then Exit Function
            'If the check failed (result is 0), but the last time the check dont failed
            'Log only the first instance
            If Result = 0 And (LastResult = 1 Or LastResult = 2) Then
                ' 3 marks the first OK after a warning or critical result, so the database keeps
                ' one recovery entry instead of one row per OK run.
                Result = 3
            End If

            Dim MyType As Type() = Reflection.Assembly.GetEntryAssembly.GetTypes
            Dim Flags As Reflection.BindingFlags = (Reflection.BindingFlags.Public Or Reflection.BindingFlags.Static)
            Dim TypeToInvoke As Type = Reflection.Assembly.GetEntryAssembly.GetType(CallerNamespace & ".Logging")
            Dim MethodToInvoke As Reflection.MethodInfo
            MethodToInvoke = TypeToInvoke.GetMethod("Log2DB", Flags)
            Dim InstanceOfType As Object = Nothing

            'ADDED: Fields for Log to DB Action
            Dim LogFieldsAdded(0, 2) As String
            ' The row holds field name, field type and value. This is the LogPath field that
            ' GetFieldsList declares to the host.
            LogFieldsAdded(0, 0) = "LogPath"
            LogFieldsAdded(0, 1) = "String255"
            LogFieldsAdded(0, 2) = IIf(IsNothing(LogPath), "", LogPath)

            'ADDED: LogFieldsAdded
            Dim Parameter As Object
            Parameter = New Object
            Parameter = New Object(4) {}
            Parameter(0) = Hostname
            Parameter(1) = _Name
            Parameter(2) = Result
            Parameter(3) = MessageString
            ' The two-dimensional array is passed as one argument, after host, check name, result
            ' and message.
            Parameter(4) = LogFieldsAdded

            MethodToInvoke.Invoke(InstanceOfType, Parameter)
        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Sends host, check name, result and the current time, formatted with myDTFI, to the host's
    ''' Logging.LogRunCheckDateTime.
    ''' </summary>
    Public Function LogRunCheckDateTime(ByVal Result As Integer)
        Try
            Dim MyType As Type() = Reflection.Assembly.GetEntryAssembly.GetTypes
            Dim Flags As Reflection.BindingFlags = (Reflection.BindingFlags.Public Or Reflection.BindingFlags.Static)
            Dim TypeToInvoke As Type = Reflection.Assembly.GetEntryAssembly.GetType(CallerNamespace & ".Logging")
            Dim MethodToInvoke As Reflection.MethodInfo
            MethodToInvoke = TypeToInvoke.GetMethod("LogRunCheckDateTime", Flags)
            Dim InstanceOfType As Object = Nothing

            Dim Parameter As Object
            Parameter = New Object
            Parameter = New Object(3) {}
            Parameter(0) = Hostname
            Parameter(1) = _Name
            Parameter(2) = Result
            Parameter(3) = Now.ToString(myDTFI)

            MethodToInvoke.Invoke(InstanceOfType, Parameter)
        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Writes one line through the host's static Logging.TextFileLogging, prefixed with the check
    ''' name in brackets. It has no handler of its own, so a reflection failure propagates to the
    ''' caller.
    ''' </summary>
    Public Function Log(ByVal messagestring As String)
        Dim MyType As Type() = Reflection.Assembly.GetEntryAssembly.GetTypes
        Dim Flags As Reflection.BindingFlags = (Reflection.BindingFlags.Public Or Reflection.BindingFlags.Static)
        Dim TypeToInvoke As Type = Reflection.Assembly.GetEntryAssembly.GetType(CallerNamespace & ".Logging")
        Dim MethodToInvoke As Reflection.MethodInfo
        MethodToInvoke = TypeToInvoke.GetMethod("TextFileLogging", Flags)
        Dim InstanceOfType As Object = Nothing
        Dim Parameter As Object
        Parameter = New Object
        Parameter = New Object(0) {}
        Parameter(0) = "[" & _Name & "] " & messagestring
        MethodToInvoke.Invoke(InstanceOfType, Parameter)
    End Function

    ''' <summary>
    ''' Reloads the settings and then arms the timer. With CheckSeconds 60, the first tick comes
    ''' after 60 000 ms and then every 60 000 ms. If the check is disabled, the timer is left as it
    ''' was.
    ''' </summary>
    Public Sub TimerStart()
        Try
            'Load the chek parameters before start the timer
            ReadValues()

            If CheckEnabled Then
                'Start the Timer from now, and fire every CheckSeconds
                CheckTimer.Change(CheckSeconds * 1000, CheckSeconds * 1000)
            End If
        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' A period and due time of -1 (Infinite) disarm the timer without disposing it, so TimerStart
    ''' can arm it again.
    ''' </summary>
    Public Sub TimerStop()
        'Stop firing the timer
        CheckTimer.Change(-1, -1)
    End Sub

    ''' <summary>
    ''' Timer callback. Each tick compares the wall clock with CheckHour and CheckMinutes; with the
    ''' defaults 2 and 0, only ticks that land inside 02:00 to 02:00:59 run the check. A tick
    ''' interval of 60 seconds or less is needed to land inside that minute every day.
    ''' </summary>
    Public Sub TimerFire(ByVal udtObject As Object)
        If _VerboseLogging Then Log("Run Check")
        If Now.Hour = CheckHour And Now().Minute = CheckMinutes Then
            RunCheck()
        End If
    End Sub

    ''' <summary>
    ''' Reads a registry value through the late-bound Wscript.Shell object, using a full path whose
    ''' last segment is the value name. On any failure it returns False and leaves KeyValue
    ''' unchanged. Callers pass Integer and Boolean fields ByRef, and VB converts the String back
    ''' into them on return.
    ''' </summary>
    Public Function ReadValue(ByVal KeyName As String, ByRef KeyValue As String) As Boolean
        ReadValue = False
        Try
            Dim WshShell As Object = CreateObject("Wscript.Shell")
            KeyValue = WshShell.RegRead(KeyName)
            ReadValue = True
        Catch
            Exit Function
        End Try
    End Function

    ''' <summary>
    ''' Writes every value as REG_SZ, so numbers and booleans are stored as text such as "60" or
    ''' "True". The function returns False and logs the key when the write fails.
    ''' </summary>
    Public Function WriteStringValue(ByVal KeyName As String, ByVal KeyValue As String) As Boolean
        WriteStringValue = True
        Try
            Dim WshShell As Object = CreateObject("Wscript.Shell")
            WshShell.RegWrite(KeyName, KeyValue, "REG_SZ")
        Catch
            WriteStringValue = False
            Log("Failed to Write registry value: " & KeyName)
            Exit Function
        End Try
    End Function

    ''' <summary>
    ''' The XPath matches the first ParameterName child of any element named after the check, at any
    ''' depth. A missing node throws on InnerText and comes back as the "**Error**" sentinel, so a
    ''' real value spelled that way also counts as missing.
    ''' </summary>
    Private Function SearchParameter(ByVal Doc As XmlDocument, ByVal ParameterName As String) As String
        Try
            Dim node As XmlNode = Doc.SelectSingleNode("//" & _Name & "/" & ParameterName)
            SearchParameter = node.InnerText
        Catch ex As Exception
            If _VerboseLogging Then
                Log("Error importing parameter:" & ParameterName)
            End If
            SearchParameter = "**Error**"
        End Try
    End Function

    ''' <summary>
    ''' Joins the text of every matching node with ";" and splits it again, returning an empty array
    ''' when nothing matches. A value that contains ";" is therefore split into several entries.
    ''' </summary>
    Private Function SearchParameterArray(ByVal Doc As XmlDocument, ByVal ParameterName As String) As String()
        Dim node As XmlNode
        Dim NodeList As XmlNodeList
        Dim nodevalues As String

        Try
            nodevalues = ""

            NodeList = Doc.SelectNodes("//" & _Name & "/" & ParameterName)

            For Each node In NodeList
                nodevalues = nodevalues & node.InnerText & ";"
            Next
            If nodevalues <> "" Then
                nodevalues = nodevalues.Remove(nodevalues.Length - 1, 1) 'remove last ";"
                SearchParameterArray = nodevalues.Split(";")
            Else
                SearchParameterArray = Array.CreateInstance(GetType(String), 0)
            End If
        Catch ex As Exception
            If _VerboseLogging Then
                Log("Error importing parameter:" & ParameterName)
            End If
        End Try
    End Function

    ''' <summary>
    ''' Creates the element in the parent's own document, sets its text only when innerText is
    ''' given, and appends it as the parent's last child.
    ''' </summary>
    Public Function CreateAppendElement(ByVal parentNode As XmlNode, ByVal name As String, Optional ByVal innerText As String = Nothing) As XmlElement
        Dim elem As XmlElement = parentNode.OwnerDocument.CreateElement(name)
        If innerText IsNot Nothing Then
            elem.InnerText = innerText
        End If
        parentNode.AppendChild(elem)
        Return elem
    End Function

    ''' <summary>
    ''' Each value missing from the registry gets its default and clears ReadSucceded. One miss
    ''' causes WriteValues to save all current values, so the next load finds a complete set. An
    ''' exception here is swallowed and LoadedParameters stays False.
    ''' </summary>
    Public Sub ReadValues()
        'Used in the load sub
        'If the parameters doesn`t exist, the default value will be used and saved in the registry
        Dim ReadSucceded As Boolean
        Try
            'Assume that all read operation complete succesfully
            ReadSucceded = True

            '************************
            'Read checks main values
            '************************
            If _VerboseLogging Then Log("Reading Values")
            ' The Integer and Boolean fields are filled through ReadValue's String parameter, so
            ' text such as "60" or "True" is converted on return.
            If Not ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\CheckSeconds", CheckSeconds) Then CheckSeconds = 60 : ReadSucceded = False
            If Not ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\CheckEnabled", CheckEnabled) Then CheckEnabled = False : ReadSucceded = False
            If Not ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\LoggingEnabled", LoggingEnabled) Then LoggingEnabled = False : ReadSucceded = False
            If Not ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\NotifyEnabled", NotifyEnabled) Then NotifyEnabled = False : ReadSucceded = False
            If Not ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\SMSNotifyEnable", SMSNotifyEnable) Then SMSNotifyEnable = False : ReadSucceded = False

            '************************
            'Read check parameters
            '************************
            If Not ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\Hostname", Hostname) Then GetHostname() : ReadSucceded = False
            ' Same default as the field initializer: the system drive root, for example "C:\" from
            ' "C:\Windows\system32\", followed by the fixed log folder path.
            If Not ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\Path", Path) Then Path = System.IO.Path.GetPathRoot(Environment.SystemDirectory & System.IO.Path.DirectorySeparatorChar).ToString & "Documents and Settings\Administrator\Local Settings\Application Data\Microsoft\Windows NT\NTBackup\data" : ReadSucceded = False
            If Not ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\CheckHour", CheckHour) Then CheckHour = 2 : ReadSucceded = False
            If Not ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\CheckMinutes", CheckMinutes) Then CheckMinutes = 0 : ReadSucceded = False
            If Not ReadSearchArray() Then
                'Create a Default Searcharray, if there`s any error reading the parameters
                ReDim SearchArray(2)
                SearchArray(0) = "Error"
                SearchArray(1) = "Critical"
                SearchArray(2) = "Unable"
                ReadSucceded = False
            End If


            If Not ReadSucceded Then
                If _VerboseLogging Then Log("Some parameters weren't readed correctly, I set it to the default values and saved")
                WriteValues()
            End If

            LoadedParameters = True
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Returns False when the key cannot be opened, because OpenSubKey then returns Nothing and the
    ''' GetValue call throws. If the key exists but the value does not, SearchArray becomes Nothing
    ''' and the function still returns True.
    ''' </summary>
    Public Function ReadSearchArray() As Boolean
        Try
            'Add search array parameter
            Dim myRegistry As RegistryKey
            myRegistry = Registry.LocalMachine.OpenSubKey("SOFTWARE\PelveNia\Check\" & _Name)
            ' A String() result comes from a multi-string registry value, which is how WriteValues
            ' stores the array.
            SearchArray = CType(myRegistry.GetValue("SearchArray"), String())
            myRegistry.Close()
            ReadSearchArray = True
        Catch ex As Exception
            ReadSearchArray = False
        End Try
    End Function

    ''' <summary>
    ''' Saves every setting under the check key. Write failures for single values are only logged by
    ''' WriteStringValue, so the rest of the values are still written.
    ''' </summary>
    Public Sub WriteValues()
        Try
            If _VerboseLogging Then Log("Writing Values")
            '************************
            'Write checks main values
            '************************
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\CheckSeconds", CheckSeconds)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\CheckEnabled", CheckEnabled)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\LoggingEnabled", LoggingEnabled)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\NotifyEnabled", NotifyEnabled)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\SMSNotifyEnable", SMSNotifyEnable)

            '************************
            'Write check parameters
            '************************
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\Hostname", Hostname)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\Path", Path)

            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\CheckHour", CheckHour)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\CheckMinutes", CheckMinutes)


            'Add search array parameter
            If Not IsNothing(SearchArray) Then
                Dim myRegistry As RegistryKey
                ' Opening the key writable is needed for SetValue. A String() array is stored as a
                ' multi-string value, which ReadSearchArray reads back.
                myRegistry = Registry.LocalMachine.OpenSubKey("SOFTWARE\PelveNia\Check\" & _Name, True)
                myRegistry.SetValue("SearchArray", SearchArray)
                myRegistry.Close()
            End If

        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' An interactive run skips notifications and database logging. It still updates LastResult,
    ''' LastTime and the registry status that the GetLast functions read.
    ''' </summary>
    Public Sub RunCheck(Optional ByVal interactive As Boolean = False)
        Dim CheckResult As Integer
        Dim CheckResultDetails As String = ""

        Try
            'Run the Check

            LogPath = ""
            If _VerboseLogging Then Log("Checking Keyword in Backup Log Path: " & Path)
            If Path <> "" Then
                If Directory.Exists(Path) Then
                    Dim objcNTBackup As CheckNTBackup.cNTBackup = New CheckNTBackup.cNTBackup
                    ' cNTBackup returns the status code and fills CheckResultDetails through its
                    ' third argument.
                    CheckResult = objcNTBackup.CheckNTBackup(Path, SearchArray, CheckResultDetails)
                Else
                    ' A missing folder or an empty path is reported as Unknown (-1) with a reason,
                    ' and the backup logs are not scanned.
                    CheckResult = CheckStatus.Unknown
                    CheckResultDetails = "Path for NTBackup is not exist: " & Path
                End If
            Else
                CheckResult = CheckStatus.Unknown
                CheckResultDetails = "Path for NTBackup is not specified"
            End If

            If Not interactive Then

                ' The notifications run before LastResult and LastTime are updated below, because
                ' Notify and Log2DB need the previous run's values.
                If SMSNotifyEnable Then Notify(CheckResult, CheckResultDetails, True)
                If NotifyEnabled Then Notify(CheckResult, CheckResultDetails)
                If LoggingEnabled Then
                    Log2DB(CheckResult, CheckResultDetails)
                    LogRunCheckDateTime(CheckResult)
                End If

            End If

            LastTime = Now
            LastResult = CheckResult

            ' These three values are what GetLastStatus, GetLastStatusDetails and GetLastCheckTime
            ' read back.
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\GetLastStatus", CheckResult)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\GetLastStatusDetails", CheckResultDetails)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\GetLastCheckTime", Now.ToString(myDTFI))


        Catch ex As Exception
            CheckResult = CheckStatus.Unknown
            CheckResultDetails = "Error performing check"
            Log(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Validates in two passes. The first pass only checks that every parameter and each Keyword_0
    ''' to Keyword_(KeywordCount-1) exists. The second pass, run only when nothing was missing and
    ''' Simulate is off, converts the values and assigns them. It returns True only when validation
    ''' passed; an exception leaves the default False.
    ''' </summary>
    Public Function Import(ByVal FileName As String, Optional ByVal Simulate As Boolean = False) As Boolean
        Try
            If _VerboseLogging Then Log("Starting Import")
            Dim doc As XmlDocument = New XmlDocument
            ' With no resolver, Load does not fetch external DTDs or entities named in the file.
            doc.XmlResolver = Nothing
            doc.Load(FileName)

            Dim ImportError As Boolean = False

            Dim readed As String

            readed = SearchParameter(doc, "CheckSeconds")
            If readed = "**Error**" Then
                ImportError = True
            End If

            readed = SearchParameter(doc, "CheckEnabled")
            If readed = "**Error**" Then
                ImportError = True
            End If

            readed = SearchParameter(doc, "NotifyEnabled")
            If readed = "**Error**" Then
                ImportError = True
            End If

            readed = SearchParameter(doc, "SMSNotifyEnable")
            If readed = "**Error**" Then
                ImportError = True
            End If

            readed = SearchParameter(doc, "LoggingEnabled")
            If readed = "**Error**" Then
                ImportError = True
            End If

            readed = SearchParameter(doc, "Hostname")
            If readed = "**Error**" Then
                ImportError = True
            End If

            readed = SearchParameter(doc, "Path")
            If readed = "**Error**" Then
                ImportError = True
            End If

            readed = SearchParameter(doc, "CheckHour")
            If readed = "**Error**" Then
                ImportError = True
            End If

            readed = SearchParameter(doc, "CheckMinutes")
            If readed = "**Error**" Then
                ImportError = True
            End If

            Dim iKeywordCount As Integer
            readed = SearchParameter(doc, "KeywordCount")
            If readed = "**Error**" Then
                ImportError = True
            Else
                ' A non-numeric count makes CInt throw, which goes to the Catch and makes Import
                ' return False.
                iKeywordCount = CInt(readed)
            End If
            While iKeywordCount > 0
                ' Keywords are checked from the highest index down. With a count of 2, Keyword_1
                ' and then Keyword_0 must exist.
                readed = SearchParameter(doc, "Keyword_" & CStr(iKeywordCount - 1))
                If readed = "**Error**" Then
                    ImportError = True
                End If
                iKeywordCount = iKeywordCount - 1
            End While


            If Not Simulate And Not ImportError Then
                ' Conversions happen only here, so a value that exists but is not a valid number
                ' or boolean throws after earlier fields have already been assigned.
                CheckSeconds = CInt(SearchParameter(doc, "CheckSeconds"))
                CheckEnabled = CBool(SearchParameter(doc, "CheckEnabled"))
                LoggingEnabled = CBool(SearchParameter(doc, "LoggingEnabled"))
                NotifyEnabled = CBool(SearchParameter(doc, "NotifyEnabled"))
                SMSNotifyEnable = CBool(SearchParameter(doc, "SMSNotifyEnable"))
                Hostname = SearchParameter(doc, "Hostname")
                Path = SearchParameter(doc, "Path")
                CheckHour = CInt(SearchParameter(doc, "CheckHour"))
                CheckMinutes = CInt(SearchParameter(doc, "CheckMinutes"))


                Dim iKeywordCount2 As Integer
                iKeywordCount2 = CInt(SearchParameter(doc, "KeywordCount"))
                ' A KeywordCount of 0 leaves SearchArray unchanged from before the import.
                If iKeywordCount2 > 0 Then
                    ReDim SearchArray(iKeywordCount2 - 1)
                    While iKeywordCount2 > 0
                        SearchArray(iKeywordCount2 - 1) = SearchParameter(doc, "Keyword_" & CStr(iKeywordCount2 - 1))
                        iKeywordCount2 = iKeywordCount2 - 1
                    End While
                End If


            End If


            Import = Not (ImportError)
        Catch ex As Exception
            If Not Simulate Then
                Log(ex.ToString)
            Else
                ' In simulation, errors are shown to the user instead of being written to the log.
                MsgBox(ex.ToString)
            End If
        End Try
    End Function

    ''' <summary>
    ''' Builds one element named after the check, with a child per setting, in the format Import
    ''' reads. The element belongs to a new XmlDocument, so a caller inserting it into another
    ''' document has to import the node first. Errors are shown in a message box and return Nothing.
    ''' </summary>
    Public Function Export() As XmlElement
        Try
            If _VerboseLogging Then Log("Starting Export")
            Dim doc As XmlDocument = New XmlDocument
            Dim el As XmlElement = doc.CreateElement(_Name)
            ' Numbers and booleans become text through implicit conversion, for example "60" and
            ' "True", which CInt and CBool in Import accept.
            CreateAppendElement(el, "CheckSeconds", CheckSeconds)
            CreateAppendElement(el, "CheckEnabled", CheckEnabled)
            CreateAppendElement(el, "LoggingEnabled", LoggingEnabled)
            CreateAppendElement(el, "Hostname", Hostname)
            CreateAppendElement(el, "NotifyEnabled", NotifyEnabled)
            CreateAppendElement(el, "SMSNotifyEnable", SMSNotifyEnable)
            CreateAppendElement(el, "Path", Path)
            CreateAppendElement(el, "CheckHour", CheckHour)
            CreateAppendElement(el, "CheckMinutes", CheckMinutes)


            If Not IsNothing(SearchArray) Then
                ' Writes KeywordCount and then the keywords in descending index order; Import
                ' locates each keyword by name, so the order does not matter.
                Dim iKeywordCount As Integer = (SearchArray.Length)
                CreateAppendElement(el, "KeywordCount", CStr(iKeywordCount))
                While iKeywordCount > 0
                    CreateAppendElement(el, "Keyword_" & CStr(iKeywordCount - 1), SearchArray(iKeywordCount - 1))
                    iKeywordCount = iKeywordCount - 1
                End While
            Else
                ' With no keyword array, the count is 0, and Import then leaves the existing
                ' keywords in place.
                CreateAppendElement(el, "KeywordCount", CStr(0))
            End If

            Export = el

        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Function

    Public Function GetFieldsList() As String(,)
        'Return the list of field used for logging to the database
        'Each row will specify a field type and name
        'please use the following names
        'String255 = General String field of 255 characters
        'MemoField = General Memo field of 0xffffh characters
        'Integer = Numeric Integer field
        Try
            ' One row per extra database field, holding type and then name. It declares the
            ' LogPath column whose value Log2DB sends.
            Dim LogFieldsAdd(0, 1) As String
            LogFieldsAdd(0, 0) = "String255"
            LogFieldsAdd(0, 1) = "LogPath"

            GetFieldsList = LogFieldsAdd
        Catch ex As Exception
            Log(ex.ToString)
        End Try

    End Function

    ' Status codes of a check: 0 OK, 1 warning, 2 critical (as cNTBackup returns them); Unknown when
    ' the log folder is missing or the check fails.
    Enum CheckStatus
        OK = 0
        Warning = 1
        Critical = 2
        ''' <summary>
        ''' Negative, so the repeat filter in Log2DB, which only matches 0, never suppresses it.
        ''' </summary>
        Unknown = -1
    End Enum
End Module
