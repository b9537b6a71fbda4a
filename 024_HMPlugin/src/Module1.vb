' Pings a configured list of hosts on a timer and reports the outcome to the application that
' loaded the module. Settings live under a registry key named after _Name. ReadValues loads them
' and writes defaults back when any are absent, while Import and Export move them to and from XML.
' TimerStart arms CheckTimer so that TimerFire runs RunCheck, which calls CheckHost for each entry
' of HostsArray, builds one status and a details text, then reaches back into the entry assembly
' by reflection, through types under CallerNamespace, for text logs, database rows and
' notifications. CallerNamespace must be set before any logging call, and LastResult and LastTime
' carry state from one run to the next.
#Const USE_PSCHEDULER = True
Imports System.Net.Sockets

Module Module1
    ''' <summary>
    ''' Serves as the registry subkey, the XML element name in Import and Export, and the tag in
    ''' every log line, so changing it moves where all settings are stored.
    ''' </summary>
    Public _Name = "CheckPing"                              'Name used for registry access
    ''' <summary>
    ''' Must match the manifest resource name exactly, or CheckIcon gets no stream and returns
    ''' Nothing.
    ''' </summary>
    Dim IconName As String = "HM_Plugin.ping.ico"
    ''' <summary>
    ''' RunCheck assigns it just before each Log2DB call, because Log2DB sends this module field as
    ''' its extra column rather than taking it as an argument.
    ''' </summary>
    Dim PingDestination As String
#If USE_PSCHEDULER Then
    ''' <summary>
    ''' TimerStart and TimerStop only change its schedule, so it must already exist before either is
    ''' called; TimerFire's single Object parameter fits the Threading.Timer callback shape.
    ''' </summary>
    Friend CheckTimer As System.Threading.Timer
#End If
    ''' <summary>
    ''' Every reflective call builds a type name from it, so if it is unset even Log throws.
    ''' </summary>
    Friend CallerNamespace As String                        'The child namespace that invoked this module
    Friend LastTime As DateTime                             'The time of the latest check
    ''' <summary>
    ''' Holds 0, 1 or 2 from the previous RunCheck. It is updated only at the end of RunCheck, so
    ''' Notify and Log2DB compare the new result against the prior run.
    ''' </summary>
    Friend LastResult As Integer                            'The result for the latest check
    Friend Hostname As String                               'Holds the name of the machine running this istance
    Friend _VerboseLogging As Boolean                       'If TRUE enable verbose logging about this module
    ''' <summary>
    ''' Set only when ReadValues finishes without an exception.
    ''' </summary>
    Friend LoadedParameters As Boolean

#Region "CheckParameters"
    ''' <summary>
    ''' Starts with one empty slot. ReadHostList, the localhost default in ReadValues, and Import
    ''' each replace the whole array.
    ''' </summary>
    Public HostsArray(0) As String
    Friend CheckSeconds As Integer                          'Every CheckSeconds seconds the check is performed
    Friend CheckEnabled As Boolean                          'If TRUE enable scheduled check
    Friend LoggingEnabled As Boolean                        'When TRUE log results to Windows EventLog
    Friend NotifyEnabled As Boolean                         'When TRUE sends an email if the latest result is critical
    Friend SMSNotifyEnable As Boolean                       'When TRUE sends an SMS if the latest result is critical
#End Region
    ''' <summary>
    ''' Used both to format GetLastCheckTime when writing it and to parse it back, so the two sides
    ''' stay in the same format.
    ''' </summary>
    Friend myDTFI As System.Globalization.DateTimeFormatInfo  'DateTimeFormatInfo use to read and write date on registry as string

#Region "Initialize this Resource Monitor"
    ''' <summary>
    ''' GetCallingAssembly is the assembly of the code that calls CheckIcon, so the icon resource
    ''' must be embedded there. Any failure is logged and yields Nothing.
    ''' </summary>
    Public Function CheckIcon() As Image
        Try
            Dim MyStream As System.IO.Stream
            MyStream = System.Reflection.Assembly.GetCallingAssembly().GetManifestResourceStream(IconName)
            Dim MyBitmap As New Bitmap(MyStream)
            Return MyBitmap
        Catch ex As Exception
            Log(ex.ToString)
            Return Nothing
        End Try
    End Function

    Public Function GetLastStatus() As Integer
        Try
            Dim ResultString As String
            ' These values are written by RunCheck. A missing value means no check has been stored
            ' yet and reports 0, while a non-numeric value makes CInt throw into the Catch.
            If Not ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\GetLastStatus", ResultString) Then Return 0
            Return CInt(ResultString)
        Catch ex As Exception
            Log(ex.ToString)
            Return Nothing
        End Try
    End Function
    Public Function GetLastStatusDetails() As String
        Try
            Dim ResultString As String
            If Not ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\GetLastStatusDetails", ResultString) Then Return "The result details is null, maybe the check has never been started..."
            Return ResultString
        Catch ex As Exception
            Log(ex.ToString)
            Return Nothing
        End Try
    End Function

    Public Function GetLastCheckTime() As DateTime
        Try
            Dim ResultString As String
            ' A missing timestamp reports the current time instead of failing.
            If Not ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\GetLastCheckTime", ResultString) Then Return Now
            Return Date.Parse(ResultString, myDTFI)
        Catch ex As Exception
            Log(ex.ToString)
            Return Nothing
        End Try
    End Function

    Public Sub GetHostname()
        Try
            Module1.Hostname = System.Environment.MachineName.ToString
        Catch ex As Exception
            Module1.Hostname = System.Environment.MachineName
            Log(ex.ToString)
        End Try
    End Sub

#End Region

#Region "Logging and Messaging Functions"

    ''' <summary>
    ''' Resolves CallerNamespace.ProcessNotification in the entry assembly and invokes its static
    ''' SMS or mail engine with seven positional arguments: hostname, name, new result, previous
    ''' result, previous time, message and False. The argument count and order must match that
    ''' method's signature, or Invoke throws into the Catch.
    ''' </summary>
    Public Function Notify(ByVal Result As Integer, ByVal MessageString As String, Optional ByVal SMSNotify As Boolean = False)
        Try
            Dim ParameterTypes() As Type = System.Reflection.Assembly.GetEntryAssembly.GetTypes()
            Dim BindingFlags As System.Reflection.BindingFlags = System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.Static
            Dim classType As Type = System.Reflection.Assembly.GetEntryAssembly.GetType(CallerNamespace & ".ProcessNotification")
            Dim LogMethod As System.Reflection.MethodInfo
            If SMSNotify Then
                LogMethod = classType.GetMethod("ProcessNotificationEngineSMS", BindingFlags)
            Else
                LogMethod = classType.GetMethod("ProcessNotificationEngine", BindingFlags)
            End If

            ' The target is Nothing because the methods are looked up as Static, and Invoke
            ' ignores the target for static methods.
            Dim ClassObject As Object = Nothing
            Dim LogParameters(6) As Object
            LogParameters(0) = Hostname
            LogParameters(1) = _Name
            LogParameters(2) = Result
            LogParameters(3) = LastResult
            LogParameters(4) = LastTime
            LogParameters(5) = MessageString

            LogParameters(6) = False

            LogMethod.Invoke(ClassObject, LogParameters)
        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Function
    ''' <summary>
    ''' Calls Logging.Log2DB in the entry assembly with hostname, name, result, message and a
    ''' one-row extra-field table, after filtering out repeated OK results.
    ''' </summary>
    Public Function Log2DB(ByVal Result As Integer, ByVal MessageString As String)
        Try
            ' For example, Result 0 after LastResult 0 or 3 records nothing, Result 0 after
            ' LastResult 2 is recorded as 3, and any nonzero Result always passes.
            If Result = 0 And (LastResult = 0 Or LastResult = 3) Then Exit Function
            If Result = 0 And (LastResult = 1 Or LastResult = 2) Then Result = 3
            Dim ParameterTypes() As Type = System.Reflection.Assembly.GetEntryAssembly.GetTypes()
            Dim BindingFlags As System.Reflection.BindingFlags = System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.Static
            Dim classType As Type = System.Reflection.Assembly.GetEntryAssembly.GetType(CallerNamespace & ".Logging")
            Dim LogMethod As System.Reflection.MethodInfo = classType.GetMethod("Log2DB", BindingFlags)

            Dim ClassObject As Object = Nothing


            ' One row with three columns (field name, type tag, value), describing the same field
            ' that GetFieldsList advertises.
            Dim ExtraField(0, 2) As String

            ExtraField(0, 0) = "PingDestination"
            ExtraField(0, 1) = "String255"
            ExtraField(0, 2) = PingDestination

            Dim LogParameters(4) As Object
            LogParameters(0) = Hostname
            LogParameters(1) = _Name
            LogParameters(2) = Result
            LogParameters(3) = MessageString
            LogParameters(4) = ExtraField

            LogMethod.Invoke(ClassObject, LogParameters)
        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Records the time of each non-interactive run, formatted with myDTFI, through
    ''' Logging.LogRunCheckDateTime.
    ''' </summary>
    Public Function LogRunCheckDateTime(ByVal Result As Integer)
        Try
            Dim ParameterTypes() As Type = System.Reflection.Assembly.GetEntryAssembly.GetTypes()
            Dim BindingFlags As System.Reflection.BindingFlags = System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.Static
            Dim classType As Type = System.Reflection.Assembly.GetEntryAssembly.GetType(CallerNamespace & ".Logging")
            Dim LogMethod As System.Reflection.MethodInfo = classType.GetMethod("LogRunCheckDateTime", BindingFlags)

            Dim ClassObject As Object = Nothing
            Dim LogParameters(3) As Object
            LogParameters(0) = Hostname
            LogParameters(1) = _Name
            LogParameters(2) = Result
            LogParameters(3) = Now.ToString(myDTFI)

            LogMethod.Invoke(ClassObject, LogParameters)
        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Has no Try, unlike the other methods. If CallerNamespace or the Logging type cannot be
    ''' resolved, the exception propagates out of the Catch blocks that call Log.
    ''' </summary>
    Public Function Log(ByVal messagestring As String)
        Dim ParameterTypes() As Type = System.Reflection.Assembly.GetEntryAssembly.GetTypes()
        Dim BindingFlags As System.Reflection.BindingFlags = System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.Static
        Dim classType As Type = System.Reflection.Assembly.GetEntryAssembly.GetType(CallerNamespace & ".Logging")
        Dim LogMethod As System.Reflection.MethodInfo = classType.GetMethod("TextFileLogging", BindingFlags)

        Dim ClassObject As Object = Nothing
        Dim LogParameters(0) As Object
        LogParameters(0) = "[" & _Name & "] " & messagestring

        LogMethod.Invoke(ClassObject, LogParameters)
    End Function

#End Region

#Region "ResourceMonitor Timer Functions"

#If USE_PSCHEDULER Then
    ''' <summary>
    ''' Reloads settings first so an edited CheckSeconds takes effect. For example, 600 gives a
    ''' first fire after 600000 ms and then every 600000 ms. When CheckEnabled is False the timer's
    ''' schedule is left unchanged.
    ''' </summary>
    Public Sub TimerStart()
        Try
            ReadValues()
            If CheckEnabled = True Then
                CheckTimer.Change(CheckSeconds * 1000, CheckSeconds * 1000)
            End If
        Catch ex As Exception
            Log(ex.ToString)
        End Try

    End Sub

    Public Sub TimerStop()
        ' -1 is Timeout.Infinite for both the due time and the period, so no further callbacks are
        ' scheduled.
        CheckTimer.Change(-1, -1)
    End Sub

    ''' <summary>
    ''' Runs on a thread-pool thread. If a check lasts longer than the period, another callback can
    ''' start while the first is still running, and both share the module fields.
    ''' </summary>
    Public Sub TimerFire(ByVal udtObject As Object)
        If _VerboseLogging Then Log("Run Check")
        Call RunCheck()
    End Sub
#End If

#End Region

#Region "ResourceMonitor Parameters Functions"
    ''' <summary>
    ''' Reads through the WScript.Shell COM object, where the path uses the HKLM abbreviation and
    ''' the text after the last backslash is the value name. Any failure returns False and leaves
    ''' KeyValue as it was. Callers pass Integer and Boolean fields to this ByRef String, so VB
    ''' copies them in and converts the string back on return.
    ''' </summary>
    Public Function ReadValue(ByVal KeyName As String, ByRef KeyValue As String) As Boolean
        ReadValue = False
        Try
            Dim WshShell As Object
            WshShell = CreateObject("Wscript.Shell")
            KeyValue = WshShell.RegRead(KeyName)
            ReadValue = True
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Everything is stored as REG_SZ, so numbers and booleans become text such as "600" or "True",
    ''' which ReadValue later converts back.
    ''' </summary>
    Public Function WriteStringValue(ByVal KeyName As String, ByVal KeyValue As String) As Boolean
        Dim WshShell As Object
        WriteStringValue = True
        Try
            WshShell = CreateObject("Wscript.Shell")
            WshShell.RegWrite(KeyName, KeyValue, "REG_SZ")
        Catch ex As Exception
            WriteStringValue = False
            Log("Failed to Write registry value: " & KeyName)
        End Try
    End Function

    'Use to look for a specific parameter inside the memory copy of xml
    Private Function SearchParameter(ByVal Doc As System.Xml.XmlDocument, ByVal ParameterName As String) As String
        ' XPath "//" finds the first element named ParameterName under any _Name element. A
        ' missing node gives Nothing, InnerText throws, and the "**Error**" sentinel that Import
        ' tests for is returned.
        Try
            Dim MyNode As System.Xml.XmlNode = Doc.SelectSingleNode("//" & _Name & "/" & ParameterName)
            Return (MyNode.InnerText)
        Catch ex As Exception
            If _VerboseLogging Then Log("Error importing parameter:" & ParameterName)
            Return "**Error**"
        End Try
    End Function
    'Use to look for multiple parameters (Array Case) inside the memory copy of xml
    Private Function SearchParameterArray(ByVal Doc As System.Xml.XmlDocument, ByVal ParameterName As String) As String()
        Try
            Dim MyNode As System.Xml.XmlNode
            Dim MyNodes As System.Xml.XmlNodeList
            Dim ReturnString As String = ""

            ' The matches are joined with ";" and then split, so a value that itself contains a
            ' semicolon comes back as several entries.
            MyNodes = Doc.SelectNodes("//" & _Name & "/" & ParameterName)
            For Each MyNode In MyNodes
                ReturnString &= MyNode.InnerText & ";"
            Next
            ' No matches gives a zero-length array rather than one empty string.
            If ReturnString <> "" Then
                ReturnString = ReturnString.Remove(ReturnString.Length - 1, 1)
                Return ReturnString.Split(";")
            Else
                Return (Array.CreateInstance(GetType(String), 0))
            End If
        Catch ex As Exception
            If _VerboseLogging Then Log("Error importing parameter:" & ParameterName)
        End Try
    End Function

    ''' <summary>
    ''' The element is created by the parent's own document so that AppendChild accepts it. When
    ''' innerText is omitted the element stays empty. Returning the element allows children to be
    ''' nested under it.
    ''' </summary>
    Public Function CreateAppendElement(ByVal parentNode As Xml.XmlNode, ByVal name As String, Optional ByVal innerText As String = Nothing) As Xml.XmlElement
        Dim elem As Xml.XmlElement = parentNode.OwnerDocument.CreateElement(name)
        If Not innerText Is Nothing Then elem.InnerText = innerText
        parentNode.AppendChild(elem)
        Return elem
    End Function

    ''' <summary>
    ''' Loads each setting from the registry. A missing one gets a default: CheckSeconds 600, the
    ''' flags False, Hostname from the machine, and hosts set to localhost. If any default was used,
    ''' WriteValues saves the full set so the next read finds every value.
    ''' </summary>
    Public Sub ReadValues()
        Try
            ' True means nothing was missing. Any default below clears it, and that is what
            ' triggers the write-back.
            Dim MissingValue As Boolean = True
            If _VerboseLogging Then Log("Reading Values")

            'Loading CheckSeconds
            If Not ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\CheckSeconds", CheckSeconds) Then
                CheckSeconds = 600
                MissingValue = False
            End If
            'Loading CheckEnabled
            If Not ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\CheckEnabled", CheckEnabled) Then
                CheckEnabled = False
                MissingValue = False
            End If
            'Loading LoggingEnabled
            If Not ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\LoggingEnabled", LoggingEnabled) Then
                LoggingEnabled = False
                MissingValue = False
            End If
            'Loading NotifyEnabled
            If Not ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\NotifyEnabled", NotifyEnabled) Then
                NotifyEnabled = False
                MissingValue = False
            End If
            'Loading SMSNotifyEnable
            If Not ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\SMSNotifyEnable", SMSNotifyEnable) Then
                SMSNotifyEnable = False
                MissingValue = False
            End If
            'Loading Computer Name
            If Not ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\Hostname", Hostname) Then
                ' Fills Hostname from Environment.MachineName.
                GetHostname()
                MissingValue = False
            End If

            'Loading Hosts to ping
            If Not ReadHostList() Then
                ReDim HostsArray(0)
                HostsArray(0) = "localhost"
                MissingValue = False
            End If

            If Not MissingValue Then
                If _VerboseLogging Then Log("Some parameters weren't readed correctly, I set it to the default values and saved")
                WriteValues()
            End If
            LoadedParameters = True
        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the multi-string value directly with Microsoft.Win32. When the key is absent,
    ''' OpenSubKey returns Nothing and GetValue throws. The empty Catch then lets the function
    ''' return its default of False.
    ''' </summary>
    Public Function ReadHostList() As Boolean                     'Load the list of hosts
        Try
            Dim Key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\PelveNia\Check\" & _Name)
            HostsArray = Key.GetValue("HostsArray")
            Key.Close()
            Return True
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Writes the scalar settings as strings through WScript.Shell, then writes HostsArray as a
    ''' String() with RegistryKey.SetValue, which stores a multi-string that ReadHostList reads
    ''' back.
    ''' </summary>
    Public Sub WriteValues()
        Try
            If _VerboseLogging Then Log("Writing Values")
            ' Writing CheckSeconds
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\CheckSeconds", CheckSeconds)
            'Writing CheckEnabled
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\CheckEnabled", CheckEnabled)
            'Writing NotifyEnabled
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\NotifyEnabled", NotifyEnabled)
            'Writing SMSNotifyEnable
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\SMSNotifyEnable", SMSNotifyEnable)
            'Writing LoggingEnabled
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\LoggingEnabled", LoggingEnabled)
            'Writing Computer Name
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\Hostname", Hostname)

            If Not HostsArray Is Nothing Then
                ' Opened writable (True), so that SetValue can store the value.
                Dim HKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\PelveNia\Check\" & _Name, True)
                HKey.SetValue("HostsArray", HostsArray)
                HKey.Close()
            End If
        Catch ex As Exception
            Log(ex.ToString())
        End Try
    End Sub
#End Region

#Region "CheckFunctions"


    ' ''
    ' '' NAME: RunCheck 
    ' ''
    ' '' FUNCTIONAL SUMMARY: Perform the check and then log/send/notify the result
    ' ''                     
    ' '' Output:
    ' '' Result - 0 Ok, 1 Warning, 2 Critical
    Public Sub RunCheck(Optional ByVal interactive As Boolean = False)
        ' For each host, a failure sets Status to that host's result and, on non-interactive runs
        ' with logging enabled, writes one database row for that host. The details of all hosts
        ' are joined line by line. Interactive runs skip notification and database logging but
        ' still update LastResult and persist the result to the registry.
        Dim Status As Integer
        Dim ResultDetails As String
        Try
            Dim CheckHostResultDetails As String = ""
            Dim CheckHostResult As Integer

            Status = 0
            For Each hosts As String In HostsArray
                If _VerboseLogging Then Log("Checking host: " & hosts)
                CheckHostResult = CheckHost(hosts, CheckHostResultDetails)
                If CheckHostResult > 0 Then
                    ' Status takes the result of the latest failing host. For example, host A
                    ' returns 2 and host B returns 0, so Status ends at 2. If no host fails it
                    ' stays 0.
                    Status = CheckHostResult
                    If Not interactive And LoggingEnabled Then
                        PingDestination = hosts
                        Log2DB(Status, CheckHostResultDetails)
                    End If
                End If
                ' The first host's text is added without a leading newline, giving "a: ...", then
                ' CRLF, then "b: Host Unreachable".
                If ResultDetails = "" Then
                    ResultDetails &= CheckHostResultDetails
                Else
                    ResultDetails &= vbCrLf & CheckHostResultDetails
                End If
            Next

            If Not interactive Then
                ' Notifications are sent on every non-interactive run while enabled, whatever the
                ' status, and LastResult is passed along so the receiver can compare the two.
                If SMSNotifyEnable Then
                    Notify(Status, ResultDetails, True)
                End If

                If NotifyEnabled Then
                    Notify(Status, ResultDetails)
                End If

                'Log only Restore after exactly One Warning or Critic
                If LoggingEnabled And Status = 0 And (LastResult = 1 Or LastResult = 2) Then
                    Log2DB(Status, ResultDetails)
                End If
                If LoggingEnabled Then
                    LogRunCheckDateTime(Status)
                End If
            End If

            ' Updated only after all reporting, so the calls above still see the previous run's
            ' values.
            LastTime = Now
            LastResult = Status
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\GetLastStatus", Status)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\GetLastStatusDetails", ResultDetails)
            ' Formatted with myDTFI so that GetLastCheckTime can parse it back.
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\GetLastCheckTime", Now.ToString(myDTFI))

        Catch ex As Exception
            Status = 2
            ResultDetails = "Error performing check"
            Log(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Returns 0 with the round-trip time from Ping, or 2 when Open fails, when Ping returns -1, or
    ''' when Ping throws a SocketException. A host name that is blank after trimming is logged and
    ''' returns the default 0 without touching resultdetails.
    ''' </summary>
    Public Function CheckHost(ByVal hosts As String, ByRef resultdetails As String) As Integer
        Try
            Dim Packet As New HM_Plugin.ICMP_Packet.CPing
            Packet.HostName = Trim(hosts)

            If Packet.HostName = "" Then
                Log("hostname: '" & hosts & "' invalid !")
                Exit Function
            End If


            If Packet.Open() Then
                If _VerboseLogging Then Log("Packet.Open = True")
                Dim RetValue
                Try
                    ' A socket error is mapped to -1 so it is reported as "Host Unreachable"
                    ' rather than through the outer Catch.
                    RetValue = Packet.Ping()
                Catch ex As SocketException
                    RetValue = -1
                End Try

                If _VerboseLogging Then Log("RetValue = " & RetValue)
                If RetValue <> -1 Then
                    CheckHost = 0
                    resultdetails = hosts & ": Approximate response time : " & RetValue & " msec"
                Else
                    CheckHost = 2
                    resultdetails = hosts & ": Host Unreachable"
                End If
            Else
                If _VerboseLogging Then Log("Packet.Open = False")
                CheckHost = 2
                resultdetails = hosts & ": No host found"
            End If
            ' Reached after both Open outcomes but skipped when an exception goes to the outer
            ' Catch.
            Packet.Close()

        Catch ex As Exception
            CheckHost = 2
            resultdetails = "Error performing check"
            Log(ex.ToString)
        End Try
    End Function

#End Region

#Region "Utils Functions"

    ''' <summary>
    ''' Works in two passes. The first confirms every expected element exists, including Host_0
    ''' through Host_(NumOfHosts-1). Only when none is missing and Simulate is False does the second
    ''' pass assign the values to the module fields, with implicit conversion. Nothing is written to
    ''' the registry here, so a later WriteValues is needed to persist them. Exceptions return
    ''' False, and are logged normally or shown in a message box when simulating.
    ''' </summary>
    Public Function Import(ByVal FileName As String, Optional ByVal Simulate As Boolean = False) As Boolean

        Try
            If _VerboseLogging Then Log("Starting Import")
            Dim Doc As New System.Xml.XmlDocument
            Doc.Load(FileName)

            Dim ParametersError As Boolean = False
            Dim Parameters As Integer

            Dim StringValue As String

            'Start Standard Parameters Import
            StringValue = SearchParameter(Doc, "CheckSeconds")
            If StringValue = "**Error**" Then ParametersError = True

            StringValue = SearchParameter(Doc, "CheckEnabled")
            If StringValue = "**Error**" Then ParametersError = True

            StringValue = SearchParameter(Doc, "LoggingEnabled")
            If StringValue = "**Error**" Then ParametersError = True

            StringValue = SearchParameter(Doc, "NotifyEnabled")
            If StringValue = "**Error**" Then ParametersError = True

            StringValue = SearchParameter(Doc, "SMSNotifyEnable")
            If StringValue = "**Error**" Then ParametersError = True

            StringValue = SearchParameter(Doc, "NumOfHosts")
            If StringValue = "**Error**" Then
                ParametersError = True
            Else
                ' Implicit string-to-Integer conversion, so a non-numeric NumOfHosts throws into
                ' the Catch.
                Parameters = StringValue
            End If
            ' For example, NumOfHosts 3 checks Host_2, then Host_1, then Host_0.
            While Parameters > 0
                StringValue = SearchParameter(Doc, "Host_" & Parameters - 1)
                If StringValue = "**Error**" Then
                    ParametersError = True
                End If
                Parameters = Parameters - 1
            End While
            'End Standard Parameters Import

            'If importing isn't a simulation write Importing Values into the registry
            If Not Simulate And Not ParametersError Then
                CheckSeconds = SearchParameter(Doc, "CheckSeconds")
                CheckEnabled = SearchParameter(Doc, "CheckEnabled")
                LoggingEnabled = SearchParameter(Doc, "LoggingEnabled")
                NotifyEnabled = SearchParameter(Doc, "NotifyEnabled")
                SMSNotifyEnable = SearchParameter(Doc, "SMSNotifyEnable")
                Parameters = CInt(SearchParameter(Doc, "NumOfHosts"))
                ' NumOfHosts 0 gives ReDim (-1), which is a zero-length array.
                ReDim HostsArray(Parameters - 1)
                While Parameters > 0
                    HostsArray(Parameters - 1) = SearchParameter(Doc, "Host_" & Parameters - 1)
                    Parameters = Parameters - 1
                End While
            End If
            Return Not ParametersError
        Catch ex As Exception
            If Not Simulate Then
                Log(ex.ToString)
            Else
                MsgBox(ex.ToString)
            End If
        End Try
    End Function
    ''' <summary>
    ''' Builds an element named _Name with the same children that Import expects. The element is
    ''' never appended to Doc, so a caller must use ImportNode before adding it to another document.
    ''' </summary>
    Public Function Export() As System.Xml.XmlElement
        Try
            If _VerboseLogging Then Log("Starting Export")
            Dim Doc As New System.Xml.XmlDocument
            Dim Parameters As Integer

            'Creating Standard Export Xml
            Dim CheckNode As System.Xml.XmlElement = Doc.CreateElement(_Name)

            CreateAppendElement(CheckNode, "CheckSeconds", CheckSeconds)
            CreateAppendElement(CheckNode, "CheckEnabled", CheckEnabled)
            CreateAppendElement(CheckNode, "LoggingEnabled", LoggingEnabled)
            CreateAppendElement(CheckNode, "NotifyEnabled", NotifyEnabled)
            CreateAppendElement(CheckNode, "SMSNotifyEnable", SMSNotifyEnable)
            Parameters = HostsArray.Length
            CreateAppendElement(CheckNode, "NumOfHosts", Parameters)
            While Parameters > 0
                ' Hosts are written in descending order (Host_2 first). Import looks each one up
                ' by name, so the order does not matter.
                CreateAppendElement(CheckNode, "Host_" & Parameters - 1, HostsArray(Parameters - 1))
                Parameters = Parameters - 1
            End While

            Return CheckNode
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Returns one row of type tag then field name, matching the single extra field that Log2DB
    ''' sends.
    ''' </summary>
    Public Function GetFieldsList() As String(,)
        Try
            Dim Fields(0, 1) As String
            Fields(0, 0) = "String255"
            Fields(0, 1) = "PingDestination"

            Return Fields
        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Function
#End Region


End Module
