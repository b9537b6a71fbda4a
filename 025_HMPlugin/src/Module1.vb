' Checks the machine's running processes against a configured list of process names and reports
' matches to a host application. Settings and the last result live under a per-plugin registry
' key. ReadValues loads them, writing defaults back when any are missing; TimerStart arms
' CheckTimer so that TimerFire calls RunCheck. RunCheck lists processes through WMI, builds a
' message, then passes results to the host's notification and logging methods, which it finds by
' reflection in the entry assembly. CallerNamespace must be set before any host call, because each
' call builds its type name from it. Import and Export move the same settings to and from an XML
' element named after the plugin.
Imports System.Threading
Imports System.Globalization
Imports System.IO
Imports System.Xml
Imports System.Reflection
Imports Microsoft.Win32
Imports System.Management

Module Module1
    ''' <summary>
    ''' Manifest resource name that CheckIcon looks up; it must match the embedded resource's full
    ''' name exactly.
    ''' </summary>
    Private IconName As String = "HM_Plugin.CheckMalware16.gif"
    ''' <summary>
    ''' Used as the registry subkey under Check, the XML element name for import and export, the
    ''' module name passed to every host call, and the prefix of log lines.
    ''' </summary>
    Public _Name = "CheckMalwareProcess"
    ''' <summary>
    ''' Holds the trimmed name of the latest matching process; Log2DB sends it as the ProcName
    ''' detail field, so each database entry during a check carries the process matched just before
    ''' it.
    ''' </summary>
    Public ProcName As String = ""
    ''' <summary>
    ''' Compared with running process names after trimming and upper-casing both sides; Nothing
    ''' means there is no list, and the check then finds no matches.
    ''' </summary>
    Public MalwareProcesses() As String
    ''' <summary>
    ''' TimerStart and TimerStop change only its due time and period here; it must already hold a
    ''' Timer before either is called.
    ''' </summary>
    Friend CheckTimer As Threading.Timer
    ''' <summary>
    ''' Namespace prefix of the host's ProcessNotification and Logging types; Log, Notify, Log2DB
    ''' and LogRunCheckDateTime all build type names from it.
    ''' </summary>
    Friend CallerNamespace As String
    ''' <summary>
    ''' LastTime and LastResult describe the previous completed check; RunCheck updates them only
    ''' after notifying, so Notify passes the earlier values to the host alongside the new result.
    ''' </summary>
    Friend LastTime As Date
    ''' <summary>
    ''' Also drives the transition rules at the top of Log2DB.
    ''' </summary>
    Friend LastResult As Integer
    Friend Hostname As String
    ''' <summary>
    ''' When true, progress messages go to the host text log in addition to errors.
    ''' </summary>
    Friend _VerboseLogging As Boolean
    ''' <summary>
    ''' Set True at the end of ReadValues once loading has been attempted, even if some values fell
    ''' back to defaults.
    ''' </summary>
    Friend LoadedParameters As Boolean

    'Parameters
    Friend CheckSeconds As Integer
    ''' <summary>
    ''' These flags and CheckSeconds are read from the registry as strings and converted by
    ''' ReadValue's ByRef copy-back, so "True" becomes True and "600" becomes 600.
    ''' </summary>
    Friend CheckEnabled As Boolean
    Friend LoggingEnabled As Boolean
    Friend NotifyEnabled As Boolean
    Friend SMSNotifyEnable As Boolean

    'Common use
    Friend myDTFI As DateTimeFormatInfo

#Region "Interface"
    Public Function CheckIcon() As Image
        Try
            ' GetCallingAssembly resolves to the assembly of whichever method called CheckIcon,
            ' and the bitmap is built from that assembly's resource stream; on failure the error
            ' is logged and Nothing is returned.
            Dim iconStream As System.IO.Stream = System.Reflection.Assembly.GetCallingAssembly.GetManifestResourceStream(IconName)
            Dim myBitmap As New Bitmap(iconStream)
            Return myBitmap
        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Function


    Public Function GetLastStatus() As Integer
        Try
            Dim rvalue As String
            ' Reads the status that RunCheck stored as a REG_SZ string; 0 is returned when no
            ' status has been written yet, such as before the first check.
            If Not ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\GetLastStatus", rvalue) Then Return 0
            Return CInt(rvalue)
        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Function

    Public Function GetLastStatusDetails() As String
        Try
            Dim rvalue As String
            ' Returns the full message text of the latest check; a fixed explanatory sentence is
            ' returned when the value is absent.
            If Not ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\GetLastStatusDetails", rvalue) Then Return "The result details is null, maybe the check has never been started..."
            Return rvalue
        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Function

    Public Function GetLastCheckTime() As Date
        Try
            Dim rvalue As String
            ' Falls back to the current time when no check time has been stored.
            If Not ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\GetLastCheckTime", rvalue) Then Return Now
            ' Parsed with the same myDTFI that RunCheck uses to format the stored time; changing
            ' one without the other breaks the round trip, and the parse error is logged.
            Return DateTime.Parse(rvalue, myDTFI)
        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Function

    Public Sub GetHostname()
        Try
            ' Only sets the Hostname field; ReadValues calls it when no hostname is configured.
            Hostname = Environment.MachineName.ToString
        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Sub

    Public Function GetHostnameAlias()
        Dim rvalue As String = ""
        ' Read from the product root key rather than the plugin's Check subkey, so the alias is
        ' not specific to this plugin; the machine name is used when it is absent.
        If Not ReadValue("HKLM\SOFTWARE\PelveNia\HostName", rvalue) Then
            rvalue = Environment.MachineName.ToString
        End If
        Return rvalue
    End Function


    ' These are universally used functions that will be placing into all plugins
    'Notify handler
    Public Function Notify(ByVal Result As Integer, ByVal MessageString As String, Optional ByVal SMSNotify As Boolean = False)
        ' Resolves ProcessNotification in the entry assembly and calls one of its static public
        ' methods with seven arguments; with SMSNotify set, the SMS variant is chosen. Any
        ' failure, including a missing type or method, is caught and logged.
        Try
            'Calling ProcessNotificationEngine in Main Process namespace
            Dim AllTypes() As System.Type = System.Reflection.Assembly.GetEntryAssembly.GetTypes
            Dim MyBindFlags As BindingFlags
            Dim methodInfo As System.Reflection.MethodInfo
            MyBindFlags = BindingFlags.Static Or BindingFlags.Public
            Dim Obj As System.Type = System.Reflection.Assembly.GetEntryAssembly.GetType(CallerNamespace & ".ProcessNotification")
            If SMSNotify Then
                methodInfo = Obj.GetMethod("ProcessNotificationEngineSMS", MyBindFlags)
            Else
                methodInfo = Obj.GetMethod("ProcessNotificationEngine", MyBindFlags)
            End If
            ' The target is Nothing because the host method is static.
            Dim p1 As Object = Nothing

            ' Argument order and count must match the host method's parameters, since Invoke binds
            ' by position; LastResult and LastTime still hold the previous check here.
            Dim args(6) As Object
            args(0) = Hostname 'Hostname
            args(1) = _Name 'Module Name
            args(2) = Result 'Result
            args(3) = LastResult 'LastResult
            args(4) = LastTime 'LastTime
            args(5) = MessageString 'Formatted message
            args(6) = False 'It's simulation? No

            'Call the ProcessNotificationEngine procedure
            methodInfo.Invoke(p1, args)
        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Function

    Public Function Log2DB(ByVal Result As Integer, ByVal MessageString As String)
        Try
            ' Suppresses entries for a clean result unless it follows a failure: result 0 after
            ' LastResult 0 or 3 writes nothing.
            If Result = 0 And (LastResult = 0 Or LastResult = 3) Then Exit Function
            ' A clean result after LastResult 1 or 2 is recorded as 3; for example, a previous
            ' check that found a match (2) followed by a clean one gives an entry with result 3.
            If Result = 0 And (LastResult = 1 Or LastResult = 2) Then Result = 3
            'Calling Log2DB in Main Process namespace
            Dim AllTypes() As System.Type = System.Reflection.Assembly.GetEntryAssembly.GetTypes
            Dim MyBindFlags As BindingFlags
            Dim methodInfo As System.Reflection.MethodInfo
            MyBindFlags = BindingFlags.Static Or BindingFlags.Public
            Dim Obj As System.Type = System.Reflection.Assembly.GetEntryAssembly.GetType(CallerNamespace & ".Logging")
            methodInfo = Obj.GetMethod("Log2DB", MyBindFlags)
            Dim p1 As Object = Nothing
            ' Each row holds a field name, a field type and a value; one row is sent here, with
            ' its value taken from ProcName.
            Dim ParArray(0, 2) As String   'The array MUST be on 2 dimensions.

            ParArray(0, 0) = "ProcName" 'Field Name must be equal to a field name in the detail table (check field name in the xml definition file)
            ParArray(0, 1) = "String255" 'This is the field type. Since the field is a string, the type is "String255".
            ParArray(0, 2) = ProcName   'The text to insert in the detail table


            ' Five positional arguments for the host's static Log2DB method.
            Dim args(4) As Object
            args(0) = Hostname  'Hostname
            args(1) = _Name 'Module Name
            args(2) = Result   'Result
            args(3) = MessageString 'Formatted Message
            args(4) = ParArray  'The array containing additional fields the save in the detail table.
            '(it can be null if none are present)


            'Call the Log2DB procedure
            methodInfo.Invoke(p1, args)
        Catch ex As Exception
            Log(ex.ToString)
        End Try

    End Function


    Public Function LogRunCheckDateTime(ByVal Result As Integer)
        Try
            'Calling LogRunCheckDateTime in Main Process namespace
            Dim AllTypes() As System.Type = System.Reflection.Assembly.GetEntryAssembly.GetTypes
            Dim MyBindFlags As BindingFlags
            Dim methodInfo As System.Reflection.MethodInfo
            MyBindFlags = BindingFlags.Static Or BindingFlags.Public
            Dim Obj As System.Type = System.Reflection.Assembly.GetEntryAssembly.GetType(CallerNamespace & ".Logging")
            methodInfo = Obj.GetMethod("LogRunCheckDateTime", MyBindFlags)
            Dim p1 As Object = Nothing

            Dim args(3) As Object
            args(0) = Hostname  'Hostname
            args(1) = _Name 'Module Name
            args(2) = Result   'Result
            args(3) = Now.ToString(myDTFI)  'Check DateTime


            'Call the LogRunCheckDateTime procedure
            methodInfo.Invoke(p1, args)
        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Function


    'Logging handler
    Public Function Log(ByVal messagestring As String)
        'Calling Logging.TextFileLogging() in Main Process namespace
        Dim AllTypes() As System.Type = System.Reflection.Assembly.GetEntryAssembly.GetTypes
        Dim MyBindFlags As BindingFlags
        Dim methodInfo As System.Reflection.MethodInfo
        MyBindFlags = BindingFlags.Static Or BindingFlags.Public
        Dim Obj As System.Type = System.Reflection.Assembly.GetEntryAssembly.GetType(CallerNamespace & ".Logging")
        methodInfo = Obj.GetMethod("TextFileLogging", MyBindFlags)
        Dim p1 As Object = Nothing
        Dim args(0) As Object
        args(0) = "[" & _Name & "] " & messagestring
        methodInfo.Invoke(p1, args)
    End Function

#End Region

#Region "Timers"
    Public Sub TimerStart()
        Try
            ' Parameters are reloaded from the registry on every start, so registry edits take
            ' effect at the next start.
            ReadValues()
            ' Due time and period are both CheckSeconds in milliseconds, so the default 600
            ' seconds gives 600000; when checks are disabled the timer is left unchanged.
            If CheckEnabled Then CheckTimer.Change(CheckSeconds * 1000, CheckSeconds * 1000)
        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Sub
    Public Sub TimerStop()
        ' A value of -1 for both is Timeout.Infinite, which stops further callbacks without
        ' disposing the timer.
        CheckTimer.Change(-1, -1)
    End Sub
    ''' <summary>
    ''' Its single Object parameter matches the TimerCallback signature; the state object is
    ''' ignored.
    ''' </summary>
    Public Sub TimerFire(ByVal udtObject As Object)
        If _VerboseLogging Then Log("Run Check")
        ' Timer checks run with interactive False, so they notify and log to the database.
        RunCheck()
    End Sub

#End Region

#Region "Registry utilities"
    Public Function ReadValue(ByVal KeyName As String, ByRef KeyValue As String) As Boolean
        ReadValue = False
        Dim regs As Object
        Try
            ' Uses the Windows Script Host shell object through late binding; RegRead takes a full
            ' path with a hive abbreviation such as HKLM and a trailing value name.
            regs = CreateObject("Wscript.Shell")
            KeyValue = regs.RegRead(KeyName)
            ReadValue = True

        Catch
            ' Any failure, typically a missing value, returns False so that callers can substitute
            ' a default.
            Exit Function
        End Try
    End Function
    Public Function WriteStringValue(ByVal KeyName As String, ByVal KeyValue As String) As Boolean
        WriteStringValue = True
        Dim regs As Object
        Try
            regs = CreateObject("Wscript.Shell")
            ' Every value is written as REG_SZ, so numbers and booleans are stored as their string
            ' forms, e.g. True becomes "True".
            regs.RegWrite(KeyName, KeyValue, "REG_SZ")
        Catch ex As Exception
            WriteStringValue = False
            ' A failure returns False and is logged with the key name; callers here do not check
            ' the return value.
            Log("Failed to Write registry value: " & KeyName)
        End Try
    End Function
#End Region

#Region "Import/Export"
    Private Function SearchParameter(ByVal Doc As XmlDocument, ByVal ParameterName As String) As String
        Try
            Dim N As XmlNode
            ' The XPath selects the first element of that name under any element named after the
            ' plugin, e.g. //CheckMalwareProcess/CheckSeconds.
            N = Doc.SelectSingleNode("//" & _Name & "/" & ParameterName)
            Return N.InnerText
        Catch ex As Exception
            If _VerboseLogging Then Log("Error importing parameter:" & ParameterName)
            ' A missing node makes SelectSingleNode return Nothing and InnerText throw, so this
            ' sentinel marks a missing parameter; Import tests for this exact string.
            Return "**Error**"
        End Try
    End Function
    Private Function SearchParameterArray(ByVal Doc As XmlDocument, ByVal ParameterName As String) As String()
        Dim N As XmlNode
        Dim Nl As XmlNodeList
        Dim sResult As String = ""
        Dim aResult() As String
        Try
            ' Collects the text of every matching element joined with semicolons, then splits it
            ' back: elements "a" and "b" give "a;b;", trimmed to "a;b", then {"a", "b"}. Text that
            ' itself contains a semicolon is split further.
            Nl = Doc.SelectNodes("//" & _Name & "/" & ParameterName)
            For Each N In Nl
                sResult = sResult & N.InnerText & ";"
            Next
            If sResult <> "" Then
                sResult = sResult.Remove(sResult.Length - 1, 1)
                aResult = sResult.Split(";")
            Else
                ' No matches yield an empty array rather than Nothing.
                aResult = Array.CreateInstance(GetType(String), 0)
            End If


            Return aResult
        Catch ex As Exception
            If _VerboseLogging Then Log("Error importing parameter:" & ParameterName)
        End Try
    End Function

    ''' <summary>
    ''' The new element is created by the parent's owner document and appended as the last child;
    ''' with innerText Nothing it stays empty. Integer and Boolean arguments arrive converted to
    ''' strings.
    ''' </summary>
    Public Function CreateAppendElement(ByVal parentNode As XmlNode, ByVal name As String, Optional ByVal innerText As String = Nothing) As XmlElement
        Dim elem As XmlElement = parentNode.OwnerDocument.CreateElement(name)
        If innerText IsNot Nothing Then elem.InnerText = innerText
        parentNode.AppendChild(elem)
        Return elem
    End Function
#End Region

#Region "CheckCode"
    Public Sub ReadValues()
        Try
            ' Stays True only if every value was found; any fallback makes WriteValues persist the
            ' full set, defaults included.
            Dim Siamo_A_Posto As Boolean = True
            If _VerboseLogging Then Log("Reading Values")
            If Not ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\CheckSeconds", CheckSeconds) Then
                ' Default interval of 600 seconds.
                CheckSeconds = 600
                Siamo_A_Posto = False
            End If
            If Not ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\CheckEnabled", CheckEnabled) Then
                CheckEnabled = False
                Siamo_A_Posto = False
            End If
            If Not ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\LoggingEnabled", LoggingEnabled) Then
                LoggingEnabled = False
                Siamo_A_Posto = False
            End If
            If Not ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\NotifyEnabled", NotifyEnabled) Then
                NotifyEnabled = False
                Siamo_A_Posto = False
            End If
            If Not ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\SMSNotifyEnable", SMSNotifyEnable) Then
                SMSNotifyEnable = False
                Siamo_A_Posto = False
            End If

            ' Without a stored hostname, the machine name is used and then written back by
            ' WriteValues.
            If Not ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\Hostname", Hostname) Then
                GetHostname()
                Siamo_A_Posto = False
            End If

            ' A missing plugin key counts as a failure; a missing MalwareProcesses value does not.
            If Not ReadMalewareProcesses() Then
                Siamo_A_Posto = False
            End If

            If Not Siamo_A_Posto Then
                If _VerboseLogging Then Log("Some parameters weren't readed correctly, I set it to the default values and saved")
                WriteValues()
            End If
            ' Any exception in this sub is swallowed without logging.
            LoadedParameters = True
        Catch ex As Exception

        End Try
    End Sub

    Public Function ReadMalewareProcesses() As Boolean
        Try
            Dim regKey As Microsoft.Win32.RegistryKey
            ' OpenSubKey returns Nothing when the key is absent, so the next line throws and the
            ' function returns False; an absent value instead leaves MalwareProcesses Nothing and
            ' returns True.
            regKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\PelveNia\Check\" & _Name)
            ' A multi-string registry value comes back as a String array.
            MalwareProcesses = regKey.GetValue("MalwareProcesses")
            regKey.Close()
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    Public Sub WriteValues()
        Try
            'v1.0.1
            If _VerboseLogging Then Log("Writing Values")
            ' Scalar settings go through WriteStringValue as strings; the process list, being an
            ' array, is written separately through the registry API.
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\CheckSeconds", CheckSeconds)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\CheckEnabled", CheckEnabled)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\LoggingEnabled", LoggingEnabled)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\NotifyEnabled", NotifyEnabled)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\SMSNotifyEnable", SMSNotifyEnable)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\Hostname", Hostname)
            If Not IsNothing(MalwareProcesses) Then
                Dim regKey As Microsoft.Win32.RegistryKey
                ' Opened writable; the subkey must already exist, because OpenSubKey does not
                ' create it. A String array passed to SetValue is stored as a multi-string value.
                regKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\PelveNia\Check\" & _Name, True)
                regKey.SetValue("MalwareProcesses", MalwareProcesses)
                regKey.Close()
            End If
        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' With interactive True, as for checks run from the GUI, matching and the registry status
    ''' update still happen, but no notifications or database entries are made.
    ''' </summary>
    Public Sub RunCheck(Optional ByVal interactive As Boolean = False)
        Dim MessageString As String
        Dim Result As Integer
        Try
            Dim aProc As ArrayList
            Dim sProc As String
            Dim iProc As Integer
            ' bFound is reset after each process so that one match does not mark the processes
            ' that follow.
            Dim bFound As Boolean = False
            Dim iTotale As Int16 = 0
            Dim tmpMessageString As String = ""
            Dim iTmpResult As Integer
            Result = 0
            'This code will be called for check in the thread and for check directly from the GUI

            '***Begin check***
            aProc = GetProcesses()

            If _VerboseLogging Then Log("Checking Malware Processes...")

            ' Iterates every process instance, so two running copies of a listed name count twice
            ' in iTotale and produce two message lines.
            For Each sProc In aProc
                If Not IsNothing(MalwareProcesses) Then
                    For iProc = 0 To MalwareProcesses.Length - 1
                        ' Both names are trimmed and upper-cased, so "Evil.exe " matches a list
                        ' entry "EVIL.EXE"; the inner loop stops at the first matching entry.
                        If MalwareProcesses(iProc).Trim.ToUpper = sProc.Trim.ToUpper.ToString Then
                            bFound = True
                            iTotale = iTotale + 1
                            iTmpResult = 2
                            ProcName = sProc.Trim
                            Exit For
                        End If
                    Next
                End If
                If bFound = True Then
                    tmpMessageString = "Process: " & sProc.ToString & " is Malware Process. " & vbCrLf
                    Result = iTmpResult
                    ' Makes one database entry per matched process, each carrying that process's
                    ' name through ProcName.
                    If Not interactive And LoggingEnabled Then Log2DB(Result, tmpMessageString)
                    ' Lines are separated by an extra line break, and each line already ends with
                    ' one.
                    If MessageString = "" Then
                        MessageString = MessageString & tmpMessageString
                    Else
                        MessageString = MessageString & vbCrLf & tmpMessageString
                    End If
                End If
                bFound = False

            Next

            ' The final result depends on the count alone: any match gives 2 and none gives 0,
            ' with a summary line appended to the message.
            If iTotale > 0 Then
                MessageString = MessageString & "Total Malware Process Detected: " & iTotale.ToString
                Result = 2
            Else
                MessageString = MessageString & "No Malware Detected"
                Result = 0
            End If

            If Not interactive Then
                ' SMS and normal notifications are independent; when both are enabled, both are
                ' sent, SMS first.
                If SMSNotifyEnable Then Notify(Result, MessageString, True)
                If NotifyEnabled Then Notify(Result, MessageString)
                ' Clean results reach the database only here, and only after a previous 1 or 2;
                ' Log2DB then records them as 3.
                If LoggingEnabled And Result = 0 And (LastResult = 1 Or LastResult = 2) Then Log2DB(Result, MessageString)
                If LoggingEnabled Then LogRunCheckDateTime(Result)
            End If


            '***End check***
            LastTime = Now() 'Save Current DateTime for next check
            ' Updated after notifying and logging, so those calls still see the previous result.
            LastResult = Result
            ' The stored status, details and time are what GetLastStatus, GetLastStatusDetails and
            ' GetLastCheckTime read back; they are written for interactive checks too.
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\GetLastStatus", Result)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\GetLastStatusDetails", MessageString)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\GetLastCheckTime", Now.ToString(myDTFI))

        Catch ex As Exception
            ' Any exception lands here, including iterating a Nothing process list after a WMI
            ' failure; the registry values and LastResult keep the previous check's values.
            Result = 2
            MessageString = "Error performing check"
            Log(ex.ToString)
        End Try
    End Sub

    Private Function ExecuteWMIQuery(ByVal wmiQuery As String) As System.Management.ManagementObjectCollection
        Try
            Dim oq As System.Management.ObjectQuery = New System.Management.ObjectQuery(wmiQuery)
            Dim mos As System.Management.ManagementObjectSearcher = New System.Management.ManagementObjectSearcher(oq)
            ' Returns the searcher's result collection; failures raised while building the query
            ' are logged and give Nothing.
            [ExecuteWMIQuery] = mos.Get

        Catch ex As Exception
            Log(ex.ToString)
            Return Nothing
        End Try
    End Function
    Private Function GetProcesses() As ArrayList
        ' Collects the Name property of each Win32_Process instance, which is the executable's
        ' file name, such as "notepad.exe".
        Dim queryCollection As System.Management.ManagementObjectCollection = ExecuteWMIQuery("SELECT * FROM Win32_Process")
        ' Returns Nothing, not an empty list, when the query failed.
        If queryCollection IsNot Nothing Then
            Dim tmpProcessList As ArrayList = New Collections.ArrayList
            For Each m As System.Management.ManagementObject In queryCollection
                tmpProcessList.Add(m.Item("Name").ToString)
            Next
            Return tmpProcessList
        Else : Return Nothing
        End If
    End Function

#End Region


    ''' <summary>
    ''' Runs in two passes: the first checks that every expected element exists, and the second,
    ''' only if all exist and Simulate is False, converts and applies them. The return value reports
    ''' whether all were found.
    ''' </summary>
    Public Function Import(ByVal FileName As String, Optional ByVal Simulate As Boolean = False) As Boolean
        'Simulate = True --> perform this operation only for verify the ability to load the configuration
        'Simulate = False --> apply loaded configuration
        Try
            If _VerboseLogging Then Log("Starting Import")
            Dim Doc As XmlDocument = New XmlDocument
            Doc.Load(FileName)
            Dim bNoGood As Boolean = False
            Dim Result As String
            Dim TotalMalwareProcess As Integer
            Result = SearchParameter(Doc, "CheckSeconds")
            If Result = "**Error**" Then bNoGood = True
            Result = SearchParameter(Doc, "CheckEnabled")
            If Result = "**Error**" Then bNoGood = True
            Result = SearchParameter(Doc, "NotifyEnabled")
            If Result = "**Error**" Then bNoGood = True
            Result = SearchParameter(Doc, "SMSNotifyEnable")
            If Result = "**Error**" Then bNoGood = True
            Result = SearchParameter(Doc, "LoggingEnabled")
            If Result = "**Error**" Then bNoGood = True
            Result = SearchParameter(Doc, "Hostname")
            If Result = "**Error**" Then bNoGood = True
            Result = SearchParameter(Doc, "NumOfMalwareProcess")
            ' The count must be numeric; a non-numeric value makes CInt throw, and the Catch then
            ' returns False.
            If Result = "**Error**" Then bNoGood = True Else TotalMalwareProcess = CInt(Result)
            ' Entries are numbered from zero and read downwards, so a count of 3 checks Malware_2,
            ' Malware_1 and Malware_0.
            While TotalMalwareProcess > 0
                Result = SearchParameter(Doc, "Malware_" & CStr(TotalMalwareProcess - 1))
                If Result = "**Error**" Then bNoGood = True
                TotalMalwareProcess = TotalMalwareProcess - 1
            End While
            If Not Simulate And Not bNoGood Then

                ' Values are converted only in this apply pass; the first pass checks presence,
                ' not format.
                CheckSeconds = CInt(SearchParameter(Doc, "CheckSeconds"))
                CheckEnabled = CBool(SearchParameter(Doc, "CheckEnabled"))
                LoggingEnabled = CBool(SearchParameter(Doc, "LoggingEnabled"))
                NotifyEnabled = CBool(SearchParameter(Doc, "NotifyEnabled"))
                SMSNotifyEnable = CBool(SearchParameter(Doc, "SMSNotifyEnable"))
                Hostname = SearchParameter(Doc, "Hostname")
                TotalMalwareProcess = CInt(SearchParameter(Doc, "NumOfMalwareProcess"))
                ' With a count of 0, the existing process list is left unchanged.
                If TotalMalwareProcess > 0 Then
                    ' The array is sized to the count and filled from the highest index down.
                    ReDim MalwareProcesses(TotalMalwareProcess - 1)
                    While TotalMalwareProcess > 0
                        MalwareProcesses(TotalMalwareProcess - 1) = SearchParameter(Doc, "Malware_" & CStr(TotalMalwareProcess - 1))
                        TotalMalwareProcess = TotalMalwareProcess - 1
                    End While
                End If
            End If
            Return Not bNoGood
        Catch ex As Exception
            ' In simulation the error is shown in a message box, otherwise it is logged; either
            ' way the function then returns False.
            If Not Simulate Then
                Log(ex.ToString)
            Else
                MsgBox(ex.ToString)
            End If

        End Try
    End Function

    Public Function Export() As XmlElement
        Try
            If _VerboseLogging Then Log("Starting Export")
            Dim xDoc As XmlDocument = New XmlDocument
            ' The element is created by a new document and returned without being attached to it,
            ' so a caller must import it before adding it to another document.
            Dim xPlugin As XmlElement = xDoc.CreateElement(_Name)

            ' Numbers and booleans become their string forms, such as "600" and "True", which
            ' Import converts back with CInt and CBool.
            CreateAppendElement(xPlugin, "CheckSeconds", CheckSeconds)
            CreateAppendElement(xPlugin, "CheckEnabled", CheckEnabled)
            CreateAppendElement(xPlugin, "LoggingEnabled", LoggingEnabled)
            CreateAppendElement(xPlugin, "NotifyEnabled", NotifyEnabled)
            CreateAppendElement(xPlugin, "SMSNotifyEnable", SMSNotifyEnable)
            CreateAppendElement(xPlugin, "Hostname", Hostname)
            Dim iTotale As Integer
            If Not IsNothing(MalwareProcesses) Then
                iTotale = MalwareProcesses.Length
                ' Writes the count, then Malware_{n-1} down to Malware_0, the layout Import
                ' expects; with no list, the count is written as 0.
                CreateAppendElement(xPlugin, "NumOfMalwareProcess", iTotale)
                While iTotale > 0
                    CreateAppendElement(xPlugin, "Malware_" & CStr(iTotale - 1), MalwareProcesses(iTotale - 1))
                    iTotale = iTotale - 1
                End While
            Else
                CreateAppendElement(xPlugin, "NumOfMalwareProcess", 0)
            End If

            Return xPlugin
        Catch ex As Exception
            ' On failure a message box shows the error and Nothing is returned.
            MsgBox(ex.ToString)
        End Try
    End Function

    Public Function GetFieldsList() As String(,)
        Try
            ' Describes the one detail field this plugin sends through Log2DB; each row here holds
            ' the field type followed by the field name, the reverse of the name-then-type order
            ' in Log2DB's ParArray.
            Dim Result(0, 1) As String
            Result(0, 0) = "String255"
            Result(0, 1) = "ProcName"
            Return Result
        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Function

End Module
