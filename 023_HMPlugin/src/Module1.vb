' Monitors Windows services through WMI as a plugin run by a host application. Settings and the
' list of watched services live under a per-check registry key. Results go back to the host
' through public static methods that reflection finds in the entry assembly under CallerNamespace.
' TimerStart loads the settings with ReadValues and arms CheckTimer, whose callback TimerFire runs
' RunCheck; RunCheck flags any watched service that is not Running, notifies and logs through the
' host, then stores status, details and time in the registry for the GetLast functions to read.
' All state is shared module fields, so CallerNamespace must be set before any logging call, and
' ReadValues must run before RunCheck uses ServiceArray and NumOfService.
Imports System.Management
Imports System.Drawing

Module Module1

    ''' <summary>
    ''' Check name, used as the registry subkey, the log prefix, the XML element name and the name
    ''' passed to every host call; it is declared without a type, so it is an Object.
    ''' </summary>
    Public _Name = "CheckServices"
    ''' <summary>
    ''' Manifest resource name that CheckIcon loads; it must match the embedded icon's full resource
    ''' name exactly.
    ''' </summary>
    Private IconName As String = "HM_Plugin.Services.ico"

#Region "Generic Code"

    ''' <summary>
    ''' TimerStart and TimerStop only reschedule this timer with Change, so it has to exist before
    ''' they run.
    ''' </summary>
    Friend CheckTimer As System.Threading.Timer

    ''' <summary>
    ''' Namespace in the entry assembly holding the host's Logging and ProcessNotification types;
    ''' every reflective call builds its type name from it.
    ''' </summary>
    Friend CallerNamespace As String
    ''' <summary>
    ''' Outcome of the previous RunCheck, together with LastResult; Notify and Log2DB read both
    ''' before RunCheck overwrites them, which is how a change of state is detected.
    ''' </summary>
    Friend LastTime As DateTime
    Friend LastResult As Integer
    Friend Hostname As String
    Friend _VerboseLogging As Boolean
    ''' <summary>
    ''' Set to True once ReadValues reaches its end without an exception.
    ''' </summary>
    Friend LoadedParameters As Boolean
    ''' <summary>
    ''' Interval between checks in seconds; 600 when absent from the registry.
    ''' </summary>
    Friend CheckSeconds As Integer
    Friend CheckEnabled As Boolean
    Friend LoggingEnabled As Boolean
    Friend NotifyEnabled As Boolean
    Friend SMSNotifyEnable As Boolean
    ''' <summary>
    ''' Format info used both to write the check time in RunCheck and to parse it in
    ''' GetLastCheckTime, so the round trip agrees.
    ''' </summary>
    Friend myDTFI As System.Globalization.DateTimeFormatInfo

    ''' <summary>
    ''' Loads the icon from the manifest resources of the assembly that called this method. A
    ''' missing resource gives a Nothing stream, the Bitmap constructor throws, the error is logged
    ''' and Nothing is returned.
    ''' </summary>
    Public Function CheckIcon() As Image
        Try

            Dim Ico As Bitmap
            Dim ImgStr As System.IO.Stream
            ImgStr = System.Reflection.Assembly.GetCallingAssembly.GetManifestResourceStream(IconName)
            Ico = New Bitmap(ImgStr)
            Return Ico
        Catch ex As Exception
            Log(ex.ToString)
        End Try

    End Function
    Public Function GetLastStatus() As Integer
        Try
            Dim workstring As String

            ' When the value is absent, Return Nothing yields 0, the same code as a passing check;
            ' a non-numeric value throws in CInt, is logged and also leaves 0.
            If ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\GetLastStatus", workstring) = False Then Return Nothing
            GetLastStatus = CInt(workstring)

        Catch ex As Exception
            Log(ex.ToString)
        End Try

    End Function
    Public Function GetLastStatusDetails() As String
        Try
            Dim workstring As String
            ' A missing value gives a fixed explanatory text instead of stored details.
            If ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\GetLastStatusDetails", workstring) = False Then Return "The result details is null, maybe the check has never been started..."
            GetLastStatusDetails = workstring
        Catch ex As Exception
            Log(ex.ToString)
        End Try

    End Function
    Public Function GetLastCheckTime() As System.DateTime
        Try
            Dim workstring As String
            ' With no stored time the current time is returned; the stored text is parsed with
            ' myDTFI, matching how RunCheck wrote it.
            If ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\GetLastCheckTime", workstring) = False Then Return Now
            GetLastCheckTime = DateTime.Parse(workstring, myDTFI)
        Catch ex As Exception
            Log(ex.ToString)
        End Try

    End Function
    Public Sub GetHostname()
        Try
            Hostname = System.Environment.MachineName.ToString

        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Reads a machine-wide alias from a value outside the per-check key and falls back to the
    ''' machine name; unlike GetHostname it sets no field.
    ''' </summary>
    Public Function GetHostnameAlias()
        Dim workstring As String = ""

        If ReadValue("HKLM\SOFTWARE\PelveNia\HostName", workstring) = False Then
            Return System.Environment.MachineName.ToString
        Else
            Return workstring
        End If

    End Function


    ''' <summary>
    ''' Calls the host's static ProcessNotificationEngineSMS or ProcessNotificationEngine with seven
    ''' arguments: hostname, check name, new result, previous result, previous time, message and a
    ''' fixed False. RunCheck calls it before updating LastResult and LastTime, so the host sees
    ''' both the old and the new state. A missing type or method makes the call fail, which is
    ''' caught and logged.
    ''' </summary>
    Public Function Notify(ByVal Result As Integer, ByVal MessageString As String, Optional ByVal SMSNotify As Boolean = False)
        Try
            Dim context2() As Type = System.Reflection.Assembly.GetEntryAssembly.GetTypes
            Dim flags2 As System.Reflection.BindingFlags = CType((System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.Static), System.Reflection.BindingFlags)
            Dim type2 As Type = System.Reflection.Assembly.GetEntryAssembly.GetType(CallerNamespace & ".ProcessNotification")
            Dim method2 As System.Reflection.MethodInfo
            If SMSNotify = True Then
                method2 = type2.GetMethod("ProcessNotificationEngineSMS", flags2)
            Else
                method2 = type2.GetMethod("ProcessNotificationEngine", flags2)
            End If
            Dim instance2 As Object = Nothing
            Dim arguments As Object = New Object()
            arguments = New Object(6) {}
            arguments(0) = Hostname
            arguments(1) = _Name
            arguments(2) = Result
            arguments(3) = LastResult
            arguments(4) = LastTime
            arguments(5) = MessageString
            arguments(6) = False
            method2.Invoke(instance2, arguments)
        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Function

    Public Function Log2DB(ByVal Result As Integer, ByVal MessageString As String)
        Try
            ' Repeated successes are suppressed: a 0 after 0 or 3 writes nothing. A 0 after 1 or 2
            ' is recorded as 3, so LastResult 2 with Result 0 reaches the host as 3. Failures
            ' always pass through.
            If Result = 0 And (LastResult = 0 Or LastResult = 3) Then Return Nothing
            If Result = 0 And (LastResult = 1 Or LastResult = 2) Then Result = 3

            Dim context2() As Type = System.Reflection.Assembly.GetEntryAssembly.GetTypes
            Dim flags2 As System.Reflection.BindingFlags = CType((System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.Static), System.Reflection.BindingFlags)
            Dim type2 As Type = System.Reflection.Assembly.GetEntryAssembly.GetType(CallerNamespace & ".Logging")
            Dim method2 As System.Reflection.MethodInfo = type2.GetMethod("Log2DB", flags2)
            Dim instance2 As Object = Nothing
            ' Extra columns as rows of name, type and value. ServiceName and ServiceStatus are
            ' module fields, so they hold whatever RunCheck last set, including on the recovery
            ' call at the end of RunCheck.
            Dim SqlCreateArray = New String(1, 2) {}
            SqlCreateArray(0, 0) = "ServiceName"
            SqlCreateArray(0, 1) = "String255"
            SqlCreateArray(0, 2) = ServiceName
            SqlCreateArray(1, 0) = "ServiceStatus"
            SqlCreateArray(1, 1) = "String255"
            SqlCreateArray(1, 2) = ServiceStatus
            Dim arguments As Object = New Object()
            arguments = New Object(4) {}
            arguments(0) = Hostname
            arguments(1) = _Name
            arguments(2) = Result
            arguments(3) = MessageString
            arguments(4) = SqlCreateArray
            method2.Invoke(instance2, arguments)

        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Tells the host's LogRunCheckDateTime that a run happened, passing the current time formatted
    ''' by myDTFI.
    ''' </summary>
    Public Function LogRunCheckDateTime(ByVal Result As Integer)
        Try
            Dim context2() As Type = System.Reflection.Assembly.GetEntryAssembly.GetTypes
            Dim flags2 As System.Reflection.BindingFlags = CType((System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.Static), System.Reflection.BindingFlags)
            Dim type2 As Type = System.Reflection.Assembly.GetEntryAssembly.GetType(CallerNamespace & ".Logging")
            Dim method2 As System.Reflection.MethodInfo = type2.GetMethod("LogRunCheckDateTime", flags2)
            Dim instance2 As Object = Nothing
            Dim arguments As Object = New Object()
            arguments = New Object(3) {}
            arguments(0) = Hostname
            arguments(1) = _Name
            arguments(2) = Result
            arguments(3) = Now.ToString(myDTFI)
            method2.Invoke(instance2, arguments)

        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Writes one line through the host's TextFileLogging, prefixed with the check name in
    ''' brackets. It has no Try, so an unset CallerNamespace or a missing Logging type throws here.
    ''' Because the other methods log from their Catch blocks, that exception also escapes those
    ''' handlers.
    ''' </summary>
    Public Function Log(ByVal messagestring As String)
        'Qui sono riuscito a trovare una soluzione che non prevede una dipendenza fuori dal paese per la funzione di log
        Dim context2() As Type = System.Reflection.Assembly.GetEntryAssembly.GetTypes
        Dim flags2 As System.Reflection.BindingFlags = CType((System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.Static), System.Reflection.BindingFlags)
        Dim type2 As Type = System.Reflection.Assembly.GetEntryAssembly.GetType(CallerNamespace & ".Logging")
        Dim method2 As System.Reflection.MethodInfo = type2.GetMethod("TextFileLogging", flags2)
        Dim instance2 As Object = Nothing
        Dim arguments As Object = New Object()
        arguments = New Object(0) {}
        arguments(0) = "[" & _Name & "] " & messagestring
        method2.Invoke(instance2, arguments)
    End Function

    Public Sub TimerStart()
        Try
            ReadValues()
            If CheckEnabled = True Then
                ' Change takes milliseconds for both the first delay and the period, so 600
                ' seconds gives 600000 for each. A CheckSeconds above 2147483 overflows Integer,
                ' and the error is logged instead. When CheckEnabled is False, the timer keeps
                ' whatever schedule it had.
                CheckTimer.Change((CheckSeconds * 1000), (CheckSeconds * 1000))
            End If
        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Sub
    Public Sub TimerStop()
        ' -1 for both arguments is Timeout.Infinite, which stops further callbacks without
        ' disposing the timer.
        CheckTimer.Change(-1, -1)
    End Sub

    ''' <summary>
    ''' Timer callback: the state argument is ignored, and each tick runs a full, non-interactive
    ''' RunCheck.
    ''' </summary>
    Public Sub TimerFire(ByVal udtObject As Object)
        If _VerboseLogging = True Then Log("Run Check")
        RunCheck()
    End Sub

#End Region

#Region "Registry Access"
    ''' <summary>
    ''' Reads a value through the WScript.Shell COM object and returns True only when the read
    ''' succeeded; on failure KeyValue is not assigned. ReadValues passes Integer and Boolean fields
    ''' here, and VB copies the string back into them with conversion on return.
    ''' </summary>
    Public Function ReadValue(ByVal KeyName As String, ByRef KeyValue As String) As Boolean
        Dim WshShell As Object
        Dim ReadError As Boolean = False

        Try
            WshShell = CreateObject("Wscript.Shell")
            KeyValue = WshShell.RegRead(KeyName)
            ReadError = True
        Catch ex As Exception
        End Try

        Return ReadError

    End Function


    ''' <summary>
    ''' Writes a REG_SZ value and returns True on success; on failure it logs the key name and
    ''' returns False. Callers pass numbers and Booleans, which are stored as their string forms,
    ''' such as "600" or "True".
    ''' </summary>
    Public Function WriteStringValue(ByVal KeyName As String, ByVal KeyValue As String) As Boolean
        Dim WshShell As Object
        Dim WriteError As Boolean = True

        Try
            'Accesso alla shell
            WshShell = CreateObject("Wscript.Shell")
            WshShell.RegWrite(KeyName, KeyValue, "REG_SZ")
        Catch ex As Exception
            WriteError = False
            Log("Failed to Write registry value: " & KeyName)
        End Try

        Return WriteError

    End Function

    ''' <summary>
    ''' Counts the values, not the subkeys, of a key given relative to HKLM, without the "HKLM\"
    ''' prefix that ReadValue expects. A missing key makes OpenSubKey return Nothing, and the result
    ''' is 0.
    ''' </summary>
    Public Function CountSubKey(ByVal KeyName As String) As Integer
        Try
            Dim objRegistry As Microsoft.Win32.RegistryKey
            objRegistry = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(KeyName, False)
            CountSubKey = objRegistry.ValueCount
        Catch ex As Exception
            CountSubKey = 0
        End Try
    End Function
#End Region

#Region "XML Import and Export"
    ''' <summary>
    ''' Returns the text of the first element named ParameterName under any element named after
    ''' _Name. A missing node throws on InnerText and becomes the sentinel "**Error**", which Import
    ''' tests for.
    ''' </summary>
    Private Function SearchParameter(ByVal Doc As System.Xml.XmlDocument, ByVal ParameterName As String) As String
        Try
            Dim n As System.Xml.XmlNode
            n = Doc.SelectSingleNode("//" & _Name & "/" & ParameterName)
            SearchParameter = n.InnerText
        Catch ex As Exception
            If _VerboseLogging = True Then Log("Error importing parameter:" & ParameterName)
            Return "**Error**"
        End Try

    End Function

    ''' <summary>
    ''' Joins every matching element's text with semicolons and splits it again, giving one entry
    ''' per node unless a text itself contains a semicolon. No match gives an empty array, and an
    ''' exception leaves the result Nothing.
    ''' </summary>
    Private Function SearchParameterArray(ByVal Doc As System.Xml.XmlDocument, ByVal ParameterName As String) As String()
        Try
            Dim n As System.Xml.XmlNode
            Dim nodes As System.Xml.XmlNodeList
            Dim NodesString As String = ""
            nodes = Doc.SelectNodes("//" & _Name & "/" & ParameterName)
            For Each n In nodes
                NodesString = NodesString & n.InnerText & ";"
            Next
            If NodesString <> "" Then
                NodesString = NodesString.Remove(NodesString.Length - 1, 1)
                SearchParameterArray = NodesString.Split(";")
            Else
                SearchParameterArray = Array.CreateInstance(GetType(String), 0)
            End If
        Catch ex As Exception
            If _VerboseLogging = True Then Log("Error importing parameter:" & ParameterName)
        End Try

    End Function

    ''' <summary>
    ''' Creates the element in the parent's own document and appends it; when innerText is Nothing
    ''' the element stays empty. Callers pass Booleans and numbers, which VB converts to their
    ''' string forms.
    ''' </summary>
    Public Function CreateAppendElement(ByVal parentNode As System.Xml.XmlNode, ByVal name As String, Optional ByVal innerText As String = Nothing) As System.Xml.XmlElement

        Dim elem As System.Xml.XmlElement = parentNode.OwnerDocument.CreateElement(name)
        If innerText IsNot Nothing Then
            elem.InnerText = innerText
        End If
        parentNode.AppendChild(elem)
        Return elem

    End Function
#End Region

#Region "Application Specify Code - Functions"

    ''' <summary>
    ''' Service selection, one column per service: row 0 holds "1" for a watched service and "0"
    ''' otherwise, and row 1 holds the display name. The second dimension grows by ReDim Preserve,
    ''' which VB allows only on the last dimension.
    ''' </summary>
    Public ServiceArray(1, 150) As String
    Dim serviceNameArr() As String
    Dim serviceDesc() As String
    Dim statusArr() As String
    Dim startUpType() As String
    ''' <summary>
    ''' Highest used column index of ServiceArray, not a count; -1 means no services.
    ''' </summary>
    Public NumOfService As Integer
    ''' <summary>
    ''' ServiceName and ServiceStatus are the values Log2DB sends as extra columns; RunCheck sets
    ''' them just before each failure is logged.
    ''' </summary>
    Private ServiceName As String
    Private ServiceStatus As String
    ''' <summary>
    ''' When True, RunCheck also reports stopped automatic services that are outside the selection.
    ''' </summary>
    Public AutoServiceStopNotify As Boolean = False
    ''' <summary>
    ''' Builds the default selection from WMI on Hostname: every service gets a column, marked "1"
    ''' when its StartMode is Auto. Columns are added in chunks of 50 once index 150 is passed. The
    ''' count becomes the last index at the end, so 3 services leave NumOfService at 2 and none
    ''' leaves -1.
    ''' </summary>
    Public Sub GetServiceList()
        Try
            NumOfService = 0
            Dim objWMIService As Object
            Dim objItems As Object
            Dim objItem As Object
            objWMIService = GetObject("winmgmts:{impersonationLevel=impersonate,(Backup)}!\\" & Hostname & "\root\cimv2")
            objItems = objWMIService.ExecQuery("SELECT * FROM Win32_Service")
            For Each objItem In objItems
                If NumOfService > UBound(ServiceArray, 2) Then ReDim Preserve ServiceArray(1, NumOfService + 50)
                If objItem.StartMode = "Auto" Then
                    ServiceArray(0, NumOfService) = "1"
                Else
                    ServiceArray(0, NumOfService) = "0"
                End If

                ServiceArray(1, NumOfService) = objItem.DisplayName
                NumOfService = NumOfService + 1
            Next
            NumOfService = NumOfService - 1
        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Loads each setting from the registry. A missing one gets its default and marks the set
    ''' incomplete, which triggers WriteValues at the end so the defaults are stored. A missing
    ''' Hostname falls back to the machine name before GetServiceList below needs it.
    ''' </summary>
    Public Sub ReadValues()
        Try
            Dim AllParameterReaded As Boolean = True
            If _VerboseLogging = True Then Log("Reading Values")
            If ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\CheckSeconds", CheckSeconds) = False Then
                CheckSeconds = 600
                AllParameterReaded = False
            End If

            If ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\CheckEnabled", CheckEnabled) = False Then
                CheckEnabled = False
                AllParameterReaded = False
            End If

            If ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\NotifyEnabled", NotifyEnabled) = False Then
                NotifyEnabled = False
                AllParameterReaded = False
            End If

            If ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\SMSNotifyEnable", SMSNotifyEnable) = False Then
                SMSNotifyEnable = False
                AllParameterReaded = False
            End If

            If ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\LoggingEnabled", LoggingEnabled) = False Then
                LoggingEnabled = False
                AllParameterReaded = False
            End If

            If ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\Hostname", Hostname) = False Then
                GetHostname()
                AllParameterReaded = False
            End If

            If ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\AutoServiceStopNotify", AutoServiceStopNotify) = False Then
                AutoServiceStopNotify = False
                AllParameterReaded = False
            End If

            ' The service list comes from the values of the ServiceList key, with the value name
            ' as display name and the data as flag; with no values it is discovered through WMI
            ' instead. Discovery alone does not mark the set incomplete, so the found list is
            ' saved only when another setting was also missing.
            NumOfService = CountSubKey("SOFTWARE\PelveNia\Check\" & _Name & "\ServiceList")
            Dim i As Integer = 0
            If NumOfService > 0 Then
                Dim objRegistry As Microsoft.Win32.RegistryKey
                objRegistry = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\PelveNia\Check\" & _Name & "\ServiceList", False)
                For Each sValue As String In objRegistry.GetValueNames
                    If i > UBound(ServiceArray, 2) Then ReDim Preserve ServiceArray(1, i + 50)
                    ServiceArray(1, i) = sValue.ToString
                    ' Registry data is converted to String by the assignment.
                    ServiceArray(0, i) = objRegistry.GetValue(sValue)
                    i = i + 1
                Next
                NumOfService = i - 1
            ElseIf NumOfService = 0 Then
                GetServiceList()
            End If

            If AllParameterReaded = False Then
                If _VerboseLogging = True Then Log("Some parameters weren't readed correctly, I set it to the default values and saved")
                WriteValues()
            End If
            LoadedParameters = True
        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Saves every setting, plus one ServiceList value for each column from 0 to NumOfService,
    ''' named by display name and holding the flag; with NumOfService at -1 no service is written.
    ''' </summary>
    Public Sub WriteValues()
        Try
            Dim i As Integer
            If _VerboseLogging = True Then Log("Writing Values")
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\CheckSeconds", CheckSeconds)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\CheckEnabled", CheckEnabled)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\LoggingEnabled", LoggingEnabled)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\NotifyEnabled", NotifyEnabled)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\SMSNotifyEnable", SMSNotifyEnable)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\Hostname", Hostname)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\AutoServiceStopNotify", AutoServiceStopNotify)
            For i = 0 To NumOfService
                WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\ServiceList\" & ServiceArray(1, i), ServiceArray(0, i))
            Next

        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Runs one check. With interactive True it skips database logging, notifications and the run
    ''' timestamp. The result still updates LastResult and the registry, so the next timed run
    ''' compares against it.
    ''' </summary>
    Public Sub RunCheck(Optional ByVal interactive As Boolean = False)
        Dim result As Integer = 0
        Dim resultstring As String = ""

        Try

            If _VerboseLogging = True Then Log("Starting check routine")
            Dim f As Integer = 0
            Dim QueryString As String = "Select * from Win32_Service WHERE"
            ' Builds an OR chain over the watched services, with f marking that the first term is
            ' in. Selected "A" and "B's" give: Select * from Win32_Service WHERE DisplayName ='A'
            ' OR DisplayName='B\'s'.
            For i As Integer = 0 To NumOfService
                If ServiceArray(0, i) = "1" AndAlso f = 1 Then
                    QueryString = QueryString & " OR DisplayName='" & EscapeWql(ServiceArray(1, i)) & "'"
                ElseIf ServiceArray(0, i) = "1" AndAlso f = 0 Then
                    QueryString = QueryString & " DisplayName ='" & EscapeWql(ServiceArray(1, i)) & "'"
                    f = 1
                Else

                End If
            Next
            ' With no service selected the WHERE needs a term all the same: one that no service
            ' matches, so that only AutoServiceStopNotify can report.
            If f = 0 Then QueryString = QueryString & " DisplayName = ''"
            If _VerboseLogging = True Then Log("QueryString = " & QueryString)
            Dim wmiResults As ManagementObjectCollection = ExecuteWMIQuery(QueryString)
            If Not wmiResults Is Nothing Then
                Dim iter As ManagementObjectCollection.ManagementObjectEnumerator = wmiResults.GetEnumerator
                Dim cnt As Integer = 0
                Dim objServNum As Integer = 0
                ' First pass: any service whose State is not "Running" sets result 2 and adds a
                ' "name: state" line. Each such failure is logged on its own when the run is not
                ' interactive and logging is on.
                While iter.MoveNext()
                    objServNum = objServNum + 1
                    If _VerboseLogging = True Then Log("objService.displayname = " & iter.Current("State").ToString())
                    If iter.Current("State").ToString() <> "Running" Then
                        result = 2
                        resultstring = resultstring + iter.Current("displayname").ToString & ": " & iter.Current("State").ToString & vbCrLf
                        If interactive = False And LoggingEnabled = True Then
                            ServiceName = iter.Current("displayname").ToString
                            ServiceStatus = iter.Current("State").ToString
                            Log2DB(result, "SERVICE " & iter.Current("displayname").ToString & " STATUS IS " & iter.Current("State").ToString)
                        End If
                    End If
                End While
                ' Sized from the first pass's count; with no matches the upper bound is -1, which
                ' VB accepts as an empty array.
                ReDim serviceNameArr(objServNum - 1)
                ReDim serviceDesc(objServNum - 1)
                ReDim statusArr(objServNum - 1)
                ReDim startUpType(objServNum - 1)

                ' A fresh enumerator starts a second pass over the same results to collect names,
                ' descriptions, Status and StartMode.
                iter = wmiResults.GetEnumerator

                While iter.MoveNext()
                    serviceNameArr(cnt) = iter.Current("displayname").ToString

                    If iter.Current("Description") IsNot Nothing Then
                        serviceDesc(cnt) = iter.Current("Description").ToString
                    Else
                        serviceDesc(cnt) = ""
                    End If

                    statusArr(cnt) = iter.Current("Status").ToString
                    startUpType(cnt) = iter.Current("StartMode").ToString
                    cnt = cnt + 1

                End While

                If AutoServiceStopNotify Then

                    ' Sorted so that BinarySearch below, using the same default comparer, can tell
                    ' whether the first pass already checked a service.
                    Array.Sort(serviceNameArr)

                    ' Every service of the machine, so that the stopped automatic ones outside the
                    ' selection are found.
                    iter = ExecuteWMIQuery("Select * from Win32_Service").GetEnumerator

                    While iter.MoveNext()

                        ' Only services outside the queried set, with StartMode Auto and a State
                        ' other than Running, count; each adds to result and details the same way
                        ' as in the first pass.
                        If Array.BinarySearch(serviceNameArr, iter.Current("displayname").ToString) < 0 Then

                            If iter.Current("StartMode").ToString = "Auto" Then
                                If iter.Current("State").ToString <> "Running" Then
                                    result = 2
                                    resultstring = resultstring + iter.Current("displayname").ToString & ": " & iter.Current("State").ToString & vbCrLf
                                    If interactive = False And LoggingEnabled = True Then
                                        ServiceName = iter.Current("displayname").ToString
                                        ServiceStatus = iter.Current("State").ToString
                                        Log2DB(result, "SERVICE " & iter.Current("displayname").ToString & " STATUS IS " & iter.Current("State").ToString)
                                    End If
                                End If
                            End If

                        End If

                    End While

                End If

            Else
                ' The query failed, so the run counts as a failure and is logged to the host
                ' regardless of LoggingEnabled and interactive.
                result = 2
                Log2DB(result, "Error executing WMI")
            End If

            If result = 0 Then resultstring = "OK"
            ' Both notifications can fire in one run. The recovery line reuses Log2DB, which turns
            ' a result of 0 after 1 or 2 into 3.
            If interactive = False Then
                If SMSNotifyEnable = True Then Notify(result, resultstring, SMSNotifyEnable)
                If NotifyEnabled = True Then Notify(result, resultstring)
                If LoggingEnabled = True And result = 0 And (LastResult = 1 Or LastResult = 2) Then Log2DB(result, resultstring)
                If LoggingEnabled = True Then LogRunCheckDateTime(result)
            End If
            ' Updated only after the notifications, so those received the previous state.
            LastTime = Now
            LastResult = result

            ' These three values are what GetLastStatus, GetLastStatusDetails and GetLastCheckTime
            ' read back.
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\GetLastStatus", result)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\GetLastStatusDetails", resultstring)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\GetLastCheckTime", Now.ToString(myDTFI))


        Catch ex As Exception
            ' An exception skips the notifications and the registry writes, so the stored status
            ' keeps the previous run's values.
            result = 2
            resultstring = "Error performing check"
            Log(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Backslashes are escaped before quotes so the backslashes added for quotes are not doubled
    ''' again; O'N\x becomes O\'N\\x, which stays one quoted WQL literal. Nothing becomes an empty
    ''' string.
    ''' </summary>
    Private Function EscapeWql(ByVal value As String) As String
        If value Is Nothing Then Return ""
        Return value.Replace("\", "\\").Replace("'", "\'")
    End Function

    ''' <summary>
    ''' Runs against the searcher's default scope, the local root\cimv2 namespace, unlike
    ''' GetServiceList, which addresses Hostname; an error is logged and gives Nothing.
    ''' </summary>
    Private Function ExecuteWMIQuery(ByVal wmiQuery As String) As ManagementObjectCollection
        Try
            Dim query As ObjectQuery = New ObjectQuery(wmiQuery)
            Dim searcher As ManagementObjectSearcher = New ManagementObjectSearcher(query)
            Return searcher.Get()
        Catch e As Exception
            Log(e.ToString)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Works in two passes. The first checks that every setting exists, along with each
    ''' ServiceArray_0_n and ServiceArray_1_n from NumOfService down to 0. The second assigns them,
    ''' unless Simulate is set or something is missing. Returns True only when everything was found;
    ''' an exception returns False and is logged, or shown in a message box when simulating.
    ''' </summary>
    Public Function Import(ByVal FileName As String, Optional ByVal Simulate As Boolean = False) As Boolean
        Try
            If _VerboseLogging = True Then Log("Starting Import")
            Dim Doc As New System.Xml.XmlDocument
            Doc.Load(FileName)
            Dim ImportError As Boolean = False

            Dim Tempstring As String

            Tempstring = SearchParameter(Doc, "CheckSeconds")
            If Tempstring = "**Error**" Then ImportError = True
            Tempstring = SearchParameter(Doc, "CheckEnabled")
            If Tempstring = "**Error**" Then ImportError = True
            Tempstring = SearchParameter(Doc, "LoggingEnabled")
            If Tempstring = "**Error**" Then ImportError = True
            Tempstring = SearchParameter(Doc, "NotifyEnabled")
            If Tempstring = "**Error**" Then ImportError = True
            Tempstring = SearchParameter(Doc, "SMSNotifyEnable")
            If Tempstring = "**Error**" Then ImportError = True
            Tempstring = SearchParameter(Doc, "Hostname")
            If Tempstring = "**Error**" Then ImportError = True
            Tempstring = SearchParameter(Doc, "AutoServiceStopNotify")
            If Tempstring = "**Error**" Then ImportError = True

            ' If NumOfService is missing, n stays 0, and only index 0 is checked.
            Dim n As Integer
            Tempstring = SearchParameter(Doc, "NumOfService")
            If Tempstring = "**Error**" Then
                ImportError = True
            Else
                n = CInt(Tempstring)
            End If

            Do While n >= 0
                Tempstring = SearchParameter(Doc, "ServiceArray_0_" + CStr(n))
                If Tempstring = "**Error**" Then ImportError = True
                Tempstring = SearchParameter(Doc, "ServiceArray_1_" + CStr(n))
                If Tempstring = "**Error**" Then ImportError = True
                n = n - 1

            Loop
            If Simulate = False And ImportError = False Then

                ' Conversions are not checked in the first pass, so a value that CInt or CBool
                ' rejects throws here, after the fields above it are already set.
                CheckSeconds = CInt(SearchParameter(Doc, "CheckSeconds"))
                CheckEnabled = CBool(SearchParameter(Doc, "CheckEnabled"))
                LoggingEnabled = CBool(SearchParameter(Doc, "LoggingEnabled"))
                Hostname = SearchParameter(Doc, "Hostname")
                NotifyEnabled = CBool(SearchParameter(Doc, "NotifyEnabled"))
                SMSNotifyEnable = CBool(SearchParameter(Doc, "SMSNotifyEnable"))
                AutoServiceStopNotify = CBool(SearchParameter(Doc, "AutoServiceStopNotify"))

                NumOfService = CInt(SearchParameter(Doc, "NumOfService"))
                ' Grows to exactly NumOfService; a smaller value keeps the current size, and
                ' columns above NumOfService keep their old content.
                If NumOfService > UBound(ServiceArray, 2) Then ReDim Preserve ServiceArray(1, NumOfService)
                n = NumOfService
                Do While n >= 0
                    ServiceArray(1, n) = SearchParameter(Doc, "ServiceArray_1_" + CStr(n))
                    ServiceArray(0, n) = SearchParameter(Doc, "ServiceArray_0_" + CStr(n))
                    n = n - 1
                Loop

            End If

            Import = Not ImportError
        Catch ex As Exception
            If Simulate = False Then
                Log(ex.ToString)
            Else
                MsgBox(ex.ToString)
            End If
        End Try
    End Function

    ''' <summary>
    ''' Builds an element named after _Name with one child per setting, then ServiceArray_0_n and
    ''' ServiceArray_1_n for each column, then NumOfService: the layout Import reads back. The
    ''' element belongs to a private document but is not attached to it, so a caller must import it
    ''' into another document before adding it there. An exception shows a message box and returns
    ''' Nothing.
    ''' </summary>
    Public Function Export() As System.Xml.XmlElement
        Try
            If _VerboseLogging = True Then Log("Starting Export")
            Dim Doc As New System.Xml.XmlDocument

            Dim metaElem As System.Xml.XmlElement = Doc.CreateElement(_Name)
            CreateAppendElement(metaElem, "CheckSeconds", CheckSeconds)
            CreateAppendElement(metaElem, "CheckEnabled", CheckEnabled)
            CreateAppendElement(metaElem, "LoggingEnabled", LoggingEnabled)
            CreateAppendElement(metaElem, "Hostname", Hostname)
            CreateAppendElement(metaElem, "NotifyEnabled", NotifyEnabled)
            CreateAppendElement(metaElem, "SMSNotifyEnable", SMSNotifyEnable)
            CreateAppendElement(metaElem, "AutoServiceStopNotify", AutoServiceStopNotify)

            Dim n As Integer
            For n = 0 To NumOfService
                CreateAppendElement(metaElem, "ServiceArray_0_" + CStr(n), ServiceArray(0, n))
                CreateAppendElement(metaElem, "ServiceArray_1_" + CStr(n), ServiceArray(1, n))
            Next
            CreateAppendElement(metaElem, "NumOfService", NumOfService)
            Export = metaElem
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Declares the two extra columns Log2DB sends, each row holding the type and then the column
    ''' name, both String255.
    ''' </summary>
    Public Function GetFieldsList() As String(,)
        Try
            Dim fieldList = New String(1, 1) {}
            fieldList(0, 0) = "String255"
            fieldList(0, 1) = "ServiceName"

            fieldList(1, 0) = "String255"
            fieldList(1, 1) = "ServiceStatus"

            Return fieldList
        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Function

#End Region

End Module
