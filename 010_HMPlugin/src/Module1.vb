' Implements a plugin that periodically checks the machine's scheduled tasks and reports the
' outcome to a host program. A timer created by the host calls TimerFire, which runs RunCheck;
' RunCheck asks CScheduledTask for the task list, skips excluded tasks, combines the per-task
' results, then notifies, logs and saves the last status to the registry. Settings live under the
' check's own registry key: ReadValues loads them, fills in defaults and writes them back, and
' Import/Export move them to and from XML. Every call into the host (text log, database log,
' notifications) is made by reflection on static methods of types named after CallerNamespace in
' the entry assembly, so CallerNamespace must be set before any of these calls, including Log.
Imports System.Drawing
Imports System.IO
Imports System.Reflection
Imports HM_Plugin.CheckSchedTasks

Module Module1

#Region "Standard PelveNia Variables"


    ''' <summary>
    ''' Only its schedule is changed here, by TimerStart and TimerStop; the timer itself must
    ''' already exist before either is called.
    ''' </summary>
    Friend CheckTimer As System.Threading.Timer
    ''' <summary>
    ''' Namespace prefix joined with ".Logging" or ".ProcessNotification" to find the host types by
    ''' reflection in the entry assembly.
    ''' </summary>
    Friend CallerNamespace As String
    ''' <summary>
    ''' LastTime and LastResult hold the previous run's time and result. RunCheck updates them only
    ''' after notifying and logging, so those calls still see the earlier values.
    ''' </summary>
    Friend LastTime As Date
    Friend LastResult As Integer
    ''' <summary>
    ''' Comes from the registry value, with the machine name as fallback, and is always the first
    ''' argument passed to the host.
    ''' </summary>
    Friend Hostname As String

    ''' <summary>
    ''' Gates the diagnostic Log calls made throughout the module.
    ''' </summary>
    Friend _VerboseLogging As Boolean
    ''' <summary>
    ''' Set at the end of ReadValues, and only when no exception stopped it first.
    ''' </summary>
    Friend LoadedParameters As Boolean
    ''' <summary>
    ''' Used both as the timer period in seconds and as an argument to each task check; the default
    ''' is 600, which is 600000 ms on the timer.
    ''' </summary>
    Friend CheckSeconds As Integer

    Friend CheckEnabled As Boolean
    Friend LoggingEnabled As Boolean
    Friend NotifyEnabled As Boolean
    Friend SMSNotifyEnable As Boolean
    ''' <summary>
    ''' The same format is used to write the last check time and to parse it back, so
    ''' GetLastCheckTime depends on the two staying in step.
    ''' </summary>
    Friend myDTFI As System.Globalization.DateTimeFormatInfo

#End Region

#Region "Plugin specific Module Variables"

    'Secondary Plug-in Name Value
    Private IconName As String = "HM_Plugin.TASK.ICO"
    ''' <summary>
    ''' Names the registry subkey, the XML root element and the log prefix, and is the check name
    ''' sent to the host.
    ''' </summary>
    Public _Name = "CheckSchedTasks"
    ''' <summary>
    ''' May be Nothing when nothing is configured; RunCheck and WriteValues both test for that
    ''' before using it.
    ''' </summary>
    Public ExcludedTaskArray() As String

#End Region

#Region "Plugin specific Properties"

    ''' <summary>
    ''' Sent as the extra database fields by Log2DB. RunCheck sets SchedTaskName to the task whose
    ''' check returned a positive result.
    ''' </summary>
    Public SchedTaskName As String
    Public ErrorCode As Integer = 0

#End Region

#Region "Standard PelveNia module Methods"


    ''' <summary>
    ''' Loads the embedded icon resource from the assembly of whichever method called this function.
    ''' On any failure it logs the error and returns Nothing.
    ''' </summary>
    Public Function CheckIcon() As System.Drawing.Image

        'Name of the icon must be fixed in the form:  "HM_Plugin." + SecondaryPluginName.ToUpper + ".ICO"
        Dim IconStream As Stream

        Try

            IconStream = System.Reflection.Assembly.GetCallingAssembly.GetManifestResourceStream(IconName)
            Dim Bit As New Bitmap(IconStream)
            Return Bit

        Catch ex As Exception
            Log(ex.ToString)

        End Try

    End Function

    ''' <summary>
    ''' Returns the status RunCheck saved last, or 0 if the value is absent. A non-numeric value
    ''' makes CInt throw; the error is logged and the function returns the Integer default of 0.
    ''' </summary>
    Public Function GetLastStatus() As Integer


        Try

            Dim ResultString As String

            If Not (ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\GetLastStatus", ResultString)) Then
                Return 0
            End If

            Return CInt(ResultString)

        Catch ex As Exception
            Log(ex.ToString)
        End Try

    End Function

    ''' <summary>
    ''' Returns the text RunCheck saved last, or a fixed message when the value is absent; on an
    ''' exception it returns Nothing.
    ''' </summary>
    Public Function GetLastStatusDetails() As String

        Try

            Dim ResultString As String

            If Not (ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\GetLastStatusDetails", ResultString)) Then
                Return "The result details is null, maybe the check has never been started..."
            End If

            Return ResultString

        Catch ex As Exception
            Log(ex.ToString)
        End Try


    End Function

    ''' <summary>
    ''' Missing values give the current time. Values are parsed with myDTFI to match how RunCheck
    ''' writes them; a parse failure is logged and returns the default Date.
    ''' </summary>
    Public Function GetLastCheckTime() As Date
        Try

            Dim ResultString As String

            If Not (ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\GetLastCheckTime", ResultString)) Then
                Return Now
            End If

            Return System.DateTime.Parse(ResultString, myDTFI)

        Catch ex As Exception
            Log(ex.ToString)
        End Try

    End Function

    ''' <summary>
    ''' Fallback used by ReadValues when no hostname is stored in the registry.
    ''' </summary>
    Public Sub GetHostname()
        Try

            Hostname = System.Environment.MachineName.ToString

        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Sub

    Public Function GetHostnameAlias()
        Dim HostnameAlias As String

        ' ReadValue leaves this untouched when the read fails, and the fallback below then
        ' replaces it.
        HostnameAlias = ""

        ' The alias is read from the PelveNia root, not from this check's key, and falls back
        ' to the machine name.
        If Not (ReadValue("HKLM\SOFTWARE\PelveNia\HostName", HostnameAlias)) Then
            HostnameAlias = System.Environment.MachineName.ToString
        End If

        Return HostnameAlias
    End Function

    ''' <summary>
    ''' Looks up a public static method on the host's ProcessNotification type, choosing the SMS
    ''' variant when SMSNotify is True, and invokes it with no instance. If the type or method is
    ''' missing, the resulting exception is caught and logged.
    ''' </summary>
    Public Function Notify(ByVal Result As Integer, ByVal MessageString As String, Optional ByVal SMSNotify As Boolean = False)

        Try
            Dim Invoker As MethodInfo
            Dim ObjectTypes() As Type
            Dim LoadFlags As BindingFlags

            Dim ServerType As Type

            Dim ThisObject As [Object]
            Dim ParamList As [Object]

            ObjectTypes = [Assembly].GetEntryAssembly.GetTypes()
            LoadFlags = BindingFlags.Public Or BindingFlags.Static

            ServerType = [Assembly].GetEntryAssembly.GetType(CallerNamespace + ".ProcessNotification")
            If SMSNotify Then
                Invoker = ServerType.GetMethod("ProcessNotificationEngineSMS", LoadFlags)
            Else
                Invoker = ServerType.GetMethod("ProcessNotificationEngine", LoadFlags)
            End If

            ThisObject = Nothing

            ParamList = New [Object]()

            ' The bound 6 gives seven slots; their order must match the host method's parameter
            ' list: host, check name, new result, previous result, previous time, message and a
            ' fixed False.
            ParamList = New [Object](6) {}
            ParamList(0) = Hostname
            ParamList(1) = _Name
            ParamList(2) = Result
            ParamList(3) = LastResult
            ParamList(4) = LastTime
            ParamList(5) = MessageString
            ParamList(6) = False

            Invoker.Invoke(ThisObject, ParamList)

        Catch ex As Exception
            Log(ex.ToString)

        End Try

    End Function

    ''' <summary>
    ''' Sends a result to the host's database logger, but only failures and recoveries reach it.
    ''' </summary>
    Public Function Log2DB(ByVal Result As Integer, ByVal MessageString As String)

        Try
            ' A success that follows a success or a fix is not logged, so repeated healthy runs
            ' add no rows.
            If Result = 0 And (LastResult = 0 Or LastResult = 3) Then
                Exit Function
            End If

            ' A success right after a warning or error is recorded as 3 (FIXED); for example,
            ' LastResult 2 with Result 0 is logged as 3.
            If Result = 0 And (LastResult = 1 Or LastResult = 2) Then Result = 3

            Dim Invoker As MethodInfo
            Dim ObjectTypes() As Type
            Dim LoadFlags As BindingFlags
            Dim Fields(,) As String

            Dim ServerType As Type
            Dim ThisObject As [Object]
            Dim ParamList As [Object]

            ObjectTypes = [Assembly].GetEntryAssembly.GetTypes()
            LoadFlags = BindingFlags.Public Or BindingFlags.Static

            ServerType = [Assembly].GetEntryAssembly.GetType(CallerNamespace + ".Logging")
            Invoker = ServerType.GetMethod("Log2DB", LoadFlags)

            ThisObject = Nothing

            ' Two rows of name, type and value; the type labels match those returned by
            ' GetFieldsList, though that function puts type before name.
            ReDim Fields(1, 2)
            Fields(0, 0) = "SchedTaskName"
            Fields(0, 1) = "String255"
            Fields(0, 2) = SchedTaskName

            Fields(1, 0) = "ErrorCode"
            Fields(1, 1) = "Number"
            Fields(1, 2) = ErrorCode

            ParamList = New [Object]()

            ParamList = New [Object](4) {}
            ParamList(0) = Hostname
            ParamList(1) = _Name
            ParamList(2) = Result
            ParamList(3) = MessageString
            ParamList(4) = Fields

            Invoker.Invoke(ThisObject, ParamList)

        Catch ex As Exception
            Log(ex.ToString)

        End Try

    End Function

    ''' <summary>
    ''' Reports to the host that a run happened, passing the current time as a string formatted with
    ''' myDTFI.
    ''' </summary>
    Public Function LogRunCheckDateTime(ByVal Result As Integer)

        Try

            Dim Invoker As MethodInfo
            Dim ObjectTypes() As Type
            Dim LoadFlags As BindingFlags

            Dim ServerType As Type
            Dim ThisObject As [Object]
            Dim ParamList As [Object]

            ObjectTypes = [Assembly].GetEntryAssembly.GetTypes()
            LoadFlags = BindingFlags.Public Or BindingFlags.Static

            ServerType = [Assembly].GetEntryAssembly.GetType(CallerNamespace + ".Logging")
            Invoker = ServerType.GetMethod("LogRunCheckDateTime", LoadFlags)

            ThisObject = Nothing

            ParamList = New [Object]()

            ParamList = New [Object](3) {}
            ParamList(0) = Hostname
            ParamList(1) = _Name
            ParamList(2) = Result
            ParamList(3) = Now.ToString(myDTFI)

            Invoker.Invoke(ThisObject, ParamList)

        Catch ex As Exception
            Log(ex.ToString)
        End Try

    End Function

    ''' <summary>
    ''' Writes a text log line through the host, prefixed with "[" and the check name. It has no
    ''' Try, so a failure to find or invoke the host method propagates to the caller.
    ''' </summary>
    Public Function Log(ByVal messagestring As String)

        Dim Invoker As MethodInfo
        Dim ObjectTypes() As Type
        Dim LoadFlags As BindingFlags
        Dim ServerType As Type
        Dim ThisObject As [Object]
        Dim ParamList As [Object]

        ObjectTypes = [Assembly].GetEntryAssembly.GetTypes()
        LoadFlags = BindingFlags.Public Or BindingFlags.Static

        ServerType = [Assembly].GetEntryAssembly.GetType(CallerNamespace + ".Logging")
        Invoker = ServerType.GetMethod("TextFileLogging", LoadFlags)

        ThisObject = Nothing

        ParamList = New [Object]()

        ParamList = New [Object](0) {}
        ParamList(0) = "[" & _Name & "] " & messagestring

        Invoker.Invoke(ThisObject, ParamList)

    End Function

    ''' <summary>
    ''' Settings are re-read from the registry on every start, so registry edits take effect here.
    ''' When the check is disabled the timer schedule is left unchanged. A CheckSeconds above
    ''' 2147483 overflows the millisecond product; the exception is caught and logged.
    ''' </summary>
    Public Sub TimerStart()

        Try
            ReadValues()

            If CheckEnabled Then
                ' The due time and the period are the same, so the first run comes one full
                ' interval after start; 600 seconds becomes 600000 ms for both.
                CheckTimer.Change((CheckSeconds * 1000), CheckSeconds * 1000)
            End If

        Catch ex As Exception

            Log(ex.ToString)

        End Try

    End Sub

    Public Sub TimerStop()

        ' -1 means an infinite due time and period, which stops further callbacks without
        ' disposing the timer.
        CheckTimer.Change(-1, -1)

    End Sub

    ''' <summary>
    ''' Has the single Object parameter a timer callback needs. It runs the check in non-interactive
    ''' mode, so notifications and logging happen.
    ''' </summary>
    Public Sub TimerFire(ByVal udtObject As Object)

        If _VerboseLogging Then Log("Run Check")
        RunCheck()

    End Sub

    ''' <summary>
    ''' Reads a registry value through the WScript.Shell COM object; a path not ending in a
    ''' backslash names a value. Any failure is swallowed and returns False with KeyValue left as it
    ''' was. Callers pass Integer and Boolean variables, which are converted to and from String
    ''' because the parameter is ByRef.
    ''' </summary>
    Public Function ReadValue(ByVal KeyName As String, ByRef KeyValue As String) As Boolean


        Dim RetVal As Boolean

        Dim wso
        RetVal = False

        Try

            wso = CreateObject("Wscript.Shell")
            KeyValue = wso.RegRead(KeyName)
            RetVal = True

        Catch


        End Try

        Return RetVal

    End Function

    ''' <summary>
    ''' Always writes the value as REG_SZ; Integer and Boolean arguments become strings on the way
    ''' in, for example True becomes "True". Returns False and logs the key name if the write fails.
    ''' </summary>
    Public Function WriteStringValue(ByVal KeyName As String, ByVal KeyValue As String) As Boolean

        Dim RetVal As Boolean

        RetVal = True
        Dim wso

        Try
            wso = CreateObject("Wscript.Shell")
            wso.RegWrite(KeyName, KeyValue, "REG_SZ")

        Catch
            RetVal = False
            Log("Failed to Write registry value: " + KeyName)
        End Try

        Return RetVal

    End Function

    ''' <summary>
    ''' The XPath matches the element anywhere under any element named after the check and returns
    ''' the first match. A missing node causes an exception, and the function then returns
    ''' "**Error**", which Import compares against.
    ''' </summary>
    Private Function SearchParameter(ByVal Doc As System.Xml.XmlDocument, ByVal ParameterName As String) As String

        Try

            Dim MainNode As System.Xml.XmlNode

            MainNode = Doc.SelectSingleNode("//" & _Name & "/" & ParameterName)
            Return MainNode.InnerText

        Catch ex As Exception

            If _VerboseLogging Then Log("Error importing parameter:" + ParameterName)
            Return "**Error**"

        End Try

    End Function

    ''' <summary>
    ''' Joins all matching node texts with ";" and splits them again, so a text that contains ";"
    ''' becomes several items; for example, nodes "a" and "b;c" give three entries. No match gives
    ''' an empty array; an exception gives Nothing.
    ''' </summary>
    Private Function SearchParameterArray(ByVal Doc As System.Xml.XmlDocument, ByVal ParameterName As String) As String()

        Try

            Dim MainNodes As System.Xml.XmlNodeList
            Dim MainNode As System.Xml.XmlNode

            Dim ArrayList As String
            Dim ReturnArray() As String

            ArrayList = ""
            MainNodes = Doc.SelectNodes("//" & _Name & "/" & ParameterName)
            For Each MainNode In MainNodes
                ArrayList = ArrayList + MainNode.InnerText + ";"
            Next

            If ArrayList <> "" Then
                ArrayList = ArrayList.Remove(ArrayList.Length - 1, 1)
                ReturnArray = ArrayList.Split(";")
                Return ReturnArray
            Else
                Return Array.CreateInstance(GetType(System.String), 0)
            End If

        Catch ex As Exception

            If _VerboseLogging Then Log("Error importing parameter:" + ParameterName)


        End Try

    End Function

    Public Function CreateAppendElement( _
                        ByVal parentNode As System.Xml.XmlNode, _
                        ByVal name As String, _
                        Optional ByVal innerText As String = Nothing _
                    ) As System.Xml.XmlElement

        ' The element is created by the parent's owner document so it can be appended to that
        ' parent; with no innerText it stays empty.
        Dim element As System.Xml.XmlElement = parentNode.OwnerDocument.CreateElement(name)
        If innerText IsNot Nothing Then element.InnerText = innerText

        parentNode.AppendChild(element)

        Return element

    End Function

    ''' <summary>
    ''' Each missing setting gets a default and clears Success, so a single WriteValues call
    ''' afterwards stores the complete set and later reads find every value. Any exception is
    ''' swallowed without logging.
    ''' </summary>
    Public Sub ReadValues()

        Try

            Dim Success As Boolean

            Success = True ' if there is a problem setting a variable will set it to false and save the values so I will have everything there even after called with old versions

            If _VerboseLogging Then Log("Reading Values")

            ' The ByRef conversion turns the stored string into an Integer; a stored value that is
            ' not a number throws and ends the whole method through the silent catch.
            If Not (ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\CheckSeconds", CheckSeconds)) Then
                CheckSeconds = 600
                Success = False
            End If

            If Not (ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\CheckEnabled", CheckEnabled)) Then
                CheckEnabled = False
                Success = False
            End If

            If Not (ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\LoggingEnabled", LoggingEnabled)) Then
                LoggingEnabled = False
                Success = False
            End If

            If Not (ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\NotifyEnabled", NotifyEnabled)) Then
                NotifyEnabled = False
                Success = False
            End If

            If Not (ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\SMSNotifyEnable", SMSNotifyEnable)) Then
                SMSNotifyEnable = False
                Success = False
            End If

            ' No stored hostname means the machine name is used, and it is then saved by
            ' WriteValues.
            If Not (ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\Hostname", Hostname)) Then
                GetHostname()
                Success = False
            End If

            If Not (ReadExcludedTask()) Then
                Success = False
            End If

            If Not Success Then
                If _VerboseLogging Then Log("Some parameters weren't readed correctly, I set it to the default values and saved")
                WriteValues()
            End If
            LoadedParameters = True

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Reads the multi-string value into ExcludedTaskArray. An absent value sets the array to
    ''' Nothing and still returns True. A missing subkey, or a value that is not a string array,
    ''' ends in the catch and returns False.
    ''' </summary>
    Public Function ReadExcludedTask() As Boolean

        Try
            Dim RegKey As Microsoft.Win32.RegistryKey

            RegKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\PelveNia\Check\" & _Name)
            ExcludedTaskArray = RegKey.GetValue("ExcludedTaskArray")
            RegKey.Close()
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Booleans are saved as "True"/"False" strings, which ReadValue converts back through its
    ''' ByRef String parameter.
    ''' </summary>
    Public Sub WriteValues()

        Try

            If _VerboseLogging Then Log("Writing Values")

            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\CheckSeconds", CheckSeconds)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\CheckEnabled", CheckEnabled)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\LoggingEnabled", LoggingEnabled)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\NotifyEnabled", NotifyEnabled)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\SMSNotifyEnable", SMSNotifyEnable)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\Hostname", Hostname)


            ' The exclusion list is written only when it exists, through a writable handle on the
            ' same subkey; a string array is stored as a multi-string value.
            If Not IsNothing(ExcludedTaskArray) Then

                Dim RegKey As Microsoft.Win32.RegistryKey
                RegKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\PelveNia\Check\" & _Name, True)
                RegKey.SetValue("ExcludedTaskArray", ExcludedTaskArray)
                RegKey.Close()
            End If

        Catch ex As Exception
            Log(ex.ToString)

        End Try

    End Sub

    Public Sub RunCheck(Optional ByVal interactive As Boolean = False)

        '  This procedure checks every scheduled task that is not excluded and returns the following values:
        '
        '                           - Result : An integer value that represents the result of the check:
        '                                   - 0: SUCCESS
        '                                   - 1: WARNING
        '                                   - 2: ERROR
        '                                   - 3: FIXED
        '
        '                           - ResultTotal: A descriptive string explaining the result of the check
        '
        '                            - LastTime : set to the actual System DateTime (not the registry time)
        '                            - LastResult : set to the result of the check
        '
        '                           - SchedTaskName : Keeps the Scheduled Task Name which will be used to be logged in the
        '                                               DataBase.
        '                           - ErrorCode : A numerical code which will be logged in the DataBase
        '                               as an additional error information.

        Dim Result As Integer
        Dim ResultTotal As String

        Try
            Dim CheckResult As Integer
            ' A fresh CScheduledTask is made on every run, so nothing is kept between runs through
            ' it.
            Dim CT As CScheduledTask
            Dim sTasks() As String
            Dim sTask As String
            Dim found As Boolean
            Dim index As Integer
            Dim detailsresult As String
            found = False

            CT = New CScheduledTask

            detailsresult = ""
            Result = 0

            CT.GetSchedTasks(sTasks)

            ' found is reset at the end of each pass so one excluded task does not hide the ones
            ' after it.
            For Each sTask In sTasks
                If Not (IsNothing(ExcludedTaskArray)) Then
                    For index = 0 To ExcludedTaskArray.Length - 1
                        ' The comparison trims both names but is case-sensitive, so " Backup"
                        ' excludes "Backup" but "backup" does not.
                        If ExcludedTaskArray(index).Trim = sTask.Trim Then
                            found = True
                            Exit For
                        End If
                    Next
                End If

                If Not found Then
                    If _VerboseLogging Then Log("Checking Scheduled Task: " + sTask)


                    ' The check interval is passed along with detailsresult, whose contents
                    ' afterwards are added to the summary below.
                    CheckResult = CT.CheckSchedTasks(sTask, CheckSeconds, detailsresult)
                    ' Result keeps the last positive value rather than the highest. For example,
                    ' tasks giving 2 and then 1 leave Result at 1. Each failing task is logged to
                    ' the database separately under its own name.
                    If CheckResult > 0 Then
                        Result = CheckResult
                        SchedTaskName = sTask
                        If Not interactive And LoggingEnabled Then
                            Log2DB(Result, detailsresult)
                        End If


                    End If

                    ' ResultTotal starts as Nothing, which VB treats as equal to "", so the first
                    ' detail is added without a separator and later ones are joined with CR LF.
                    If ResultTotal = "" Then
                        ResultTotal = ResultTotal + detailsresult
                    Else
                        ResultTotal = ResultTotal & Chr(13) & Chr(10) & detailsresult
                    End If

                End If
                found = False
            Next

            ' An empty summary forces Result to 0 and the text "OK".
            If ResultTotal = "" Then
                Result = 0
                ResultTotal = "OK"
            End If

            ' Interactive runs skip notifications and database logging, but still update
            ' LastResult and the saved registry status.
            If Not interactive Then

                If SMSNotifyEnable Then Notify(Result, ResultTotal, True)
                If NotifyEnabled Then Notify(Result, ResultTotal)
                ' Records a recovery: Log2DB turns this 0 into 3, because LastResult still holds
                ' the previous run here.
                If LoggingEnabled And Result = 0 And (LastResult = 1 Or LastResult = 2) Then Log2DB(Result, ResultTotal)

                If LoggingEnabled Then LogRunCheckDateTime(Result)

            End If

            ' Updated only after all notifications so those calls compared against the previous
            ' run.
            LastTime = Now()
            LastResult = Result

            ' Saved for GetLastStatus, GetLastStatusDetails and GetLastCheckTime; the time uses
            ' myDTFI so the parse there matches.
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\GetLastStatus", Result)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\GetLastStatusDetails", ResultTotal)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\GetLastCheckTime", Now.ToString(myDTFI))

        Catch ex As Exception
            Result = 2
            ResultTotal = "Error performing check"
            Log(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Works in two passes. First every expected element is checked for presence; then, only when
    ''' Simulate is False and nothing was missing, the values are converted and applied. In simulate
    ''' mode the return value only reports whether the file is complete. A conversion failure in
    ''' CInt or CBool is shown in a message box when simulating and logged otherwise, and the
    ''' function then returns False.
    ''' </summary>
    Public Function Import(ByVal FileName As String, Optional ByVal Simulate As Boolean = False) As Boolean

        Try
            Dim index As Integer
            If _VerboseLogging Then Log("Starting Import")


            Dim Doc As New Xml.XmlDocument()
            Doc.Load(FileName)

            Dim ErrorInImport As Boolean

            ErrorInImport = False

            Dim ReadedString As String

            ReadedString = SearchParameter(Doc, "CheckSeconds")
            If ReadedString = "**Error**" Then ErrorInImport = True

            ReadedString = SearchParameter(Doc, "CheckEnabled")
            If ReadedString = "**Error**" Then ErrorInImport = True

            ReadedString = SearchParameter(Doc, "LoggingEnabled")
            If ReadedString = "**Error**" Then ErrorInImport = True

            ReadedString = SearchParameter(Doc, "NotifyEnabled")
            If ReadedString = "**Error**" Then ErrorInImport = True

            ReadedString = SearchParameter(Doc, "SMSNotifyEnable")
            If ReadedString = "**Error**" Then ErrorInImport = True

            ReadedString = SearchParameter(Doc, "Hostname")
            If ReadedString = "**Error**" Then ErrorInImport = True

            ReadedString = SearchParameter(Doc, "NumOfExcludedTask")
            If ReadedString = "**Error**" Then
                ErrorInImport = True
            Else
                index = CInt(ReadedString)
            End If

            ' Checks Task_ elements from the highest index down; for example, a count of 3 checks
            ' Task_2, Task_1 and then Task_0.
            While index > 0
                ReadedString = SearchParameter(Doc, "Task_" + CStr(index - 1))
                If ReadedString = "**Error**" Then ErrorInImport = True
                index = index - 1
            End While

            If Not Simulate And Not ErrorInImport Then

                CheckSeconds = CInt(SearchParameter(Doc, "CheckSeconds"))
                CheckEnabled = CBool(SearchParameter(Doc, "CheckEnabled"))
                LoggingEnabled = CBool(SearchParameter(Doc, "LoggingEnabled"))
                NotifyEnabled = CBool(SearchParameter(Doc, "NotifyEnabled"))
                SMSNotifyEnable = CBool(SearchParameter(Doc, "SMSNotifyEnable"))
                Hostname = SearchParameter(Doc, "Hostname")

                index = CInt(SearchParameter(Doc, "NumOfExcludedTask"))
                ' A count of zero leaves ExcludedTaskArray unchanged, so an import cannot clear an
                ' existing exclusion list.
                If index > 0 Then
                    ReDim ExcludedTaskArray(index - 1)
                    While index > 0
                        ExcludedTaskArray(index - 1) = SearchParameter(Doc, "Task_" + CStr(index - 1))
                        index = index - 1
                    End While
                End If
            End If

            Return Not ErrorInImport

        Catch ex As Exception
            If Not Simulate Then
                Log(ex.ToString)
            Else
                MsgBox(ex.ToString)
            End If
        End Try
    End Function

    ''' <summary>
    ''' Builds an element named after the check, owned by a new document but not appended to it.
    ''' Import reads this element back by name, so the order of the children does not matter.
    ''' </summary>
    Public Function Export() As System.Xml.XmlElement

        Try
            Dim index As Integer

            If _VerboseLogging Then Log("Starting Export")

            Dim Doc As New System.Xml.XmlDocument()

            Dim Root As System.Xml.XmlElement = Doc.CreateElement(_Name)

            CreateAppendElement(Root, "CheckSeconds", CStr(CheckSeconds))
            ' CStr of a Boolean gives "True"/"False", which CBool in Import accepts.
            CreateAppendElement(Root, "CheckEnabled", CStr(CheckEnabled))
            CreateAppendElement(Root, "LoggingEnabled", CStr(LoggingEnabled))
            CreateAppendElement(Root, "Hostname", Hostname)
            CreateAppendElement(Root, "NotifyEnabled", CStr(NotifyEnabled))
            CreateAppendElement(Root, "SMSNotifyEnable", CStr(SMSNotifyEnable))


            ' The count element is always written, as 0 when there is no list, because Import
            ' requires it.
            If Not IsNothing(ExcludedTaskArray) Then
                index = ExcludedTaskArray.Length
                CreateAppendElement(Root, "NumOfExcludedTask", CStr(index))
                ' Tasks are written from the highest index down, as Task_n-1 through Task_0;
                ' Import looks them up by name, so the reverse order is harmless.
                While index > 0
                    CreateAppendElement(Root, "Task_" + CStr(index - 1), ExcludedTaskArray(index - 1))
                    index = index - 1
                End While
            Else
                CreateAppendElement(Root, "NumOfExcludedTask", CStr(0))
            End If

            Return Root
        Catch ex As Exception

            MsgBox(ex.ToString)
        End Try

    End Function

    ''' <summary>
    ''' Returns the extra database fields as type and name pairs; these are the two fields Log2DB
    ''' sends, although Log2DB puts the name first. On an exception it logs and returns Nothing.
    ''' </summary>
    Public Function GetFieldsList() As String(,)

        Try
            Dim FldList(,) As String

            ReDim FldList(1, 1)

            FldList(0, 0) = "String255"
            FldList(0, 1) = "SchedTaskName"

            FldList(1, 0) = "Number"
            FldList(1, 1) = "ErrorCode"


            Return FldList
        Catch ex As Exception
            Log(ex.ToString)
        End Try

    End Function

#End Region


End Module
