' Compares the members of the machine's local Administrators group with a stored baseline of
' member names and reports members that were added or removed. Settings and the baseline are kept
' in the registry under a key named after _Name: ReadValues loads them and writes defaults back
' when any are missing, and WriteValues saves them. Import and Export move the same settings to
' and from XML. Logging, database writes and notifications go by reflection to static methods of
' the Logging and ProcessNotification types in the entry assembly, so CallerNamespace must be set
' before any of them, including Log, runs. RunCheck writes the last result, details and time to
' the registry, where the GetLast functions read them back.
Imports Microsoft.Win32
Imports System.IO
Imports System.Reflection
Imports System.Xml
Imports PluginMGMT
Imports System.Globalization

Module Module1

    ''' <summary>
    ''' Used in every registry path, in the XPath and element name of Import and Export, and as the
    ''' log prefix, so changing it moves all stored settings to a different key.
    ''' </summary>
    Public _Name As Object = "CheckAdminGroup"
    ''' <summary>
    ''' When True, RunCheck replaces the baseline with the current membership after any difference,
    ''' so a change is reported on one run and accepted from the next run on.
    ''' </summary>
    Public AutoFix As Boolean = False

    ''' <summary>
    ''' Never created here; TimerStart and TimerStop only change its period, so it must be assigned
    ''' before either of them is called.
    ''' </summary>
    Friend CheckTimer As System.Threading.Timer
    Friend CallerNamespace As String
    Friend LastTime As Date
    ''' <summary>
    ''' Held in memory only and starts at 0; RunCheck sets it after notifying, so Notify and Log2DB
    ''' see the previous run's result.
    ''' </summary>
    Friend LastResult As Integer
    Friend Hostname As String
    Friend NotifyEnabled As Boolean
    Friend SMSNotifyEnable As Boolean
    Friend _VerboseLogging As Boolean
    Friend LoadedParameters As Boolean
    Friend CheckSeconds As Integer
    Friend CheckEnabled As Boolean
    Friend LoggingEnabled As Boolean
    ''' <summary>
    ''' Used both to write GetLastCheckTime and to parse it back, so the stored text stays readable
    ''' only while the same format is used for both.
    ''' </summary>
    Friend myDTFI As DateTimeFormatInfo

    ''' <summary>
    ''' Baseline of accepted member names. It must be sorted before RunCheck runs, because RunCheck
    ''' searches it with Array.BinarySearch.
    ''' </summary>
    Public MemberArray As String()
    ''' <summary>
    ''' InvalidUser and UserAction are set for each detected user just before Log2DB, which sends
    ''' them as the extra database columns; only the last detected user remains afterwards.
    ''' </summary>
    Private InvalidUser As String
    Private UserAction As String
    Private IconName As String = "HM_Plugin.People.ico"

    Public Function CheckIcon() As Image
        Try
            'Open the icon file as stream &  return Bitmap
            Dim myStream As Stream = Assembly.GetCallingAssembly().GetManifestResourceStream(IconName)
            Dim myBitmap As New Bitmap(myStream)
            Return myBitmap
        Catch ex As Exception
            Log(ex.ToString())
        End Try
    End Function

    ''' <summary>
    '''     Return the Last Check Result[0 = OK;1 = Warning;2 = Critical]
    ''' </summary>
    Public Function GetLastStatus() As System.Int32
        Try
            Dim ReturnValue As String
            ' A missing value counts as OK (0); a stored value that is not numeric makes CInt
            ' throw, and after logging the function falls through to the Integer default, 0.
            If Not ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\GetLastStatus", ReturnValue) Then
                Return 0
            End If
            Return CInt(ReturnValue)
        Catch ex As Exception
            Log(ex.ToString())
        End Try
    End Function

    ''' <summary>
    '''     Return the Detail of the Last Result Status
    ''' </summary>
    Public Function GetLastStatusDetails() As System.String
        Try
            Dim ReturnValue As String
            ' A missing value returns the explanatory text; an exception returns Nothing.
            If Not ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\GetLastStatusDetails", ReturnValue) Then
                Return "The result details is null, maybe the check has never been started..."
            End If
            Return ReturnValue
        Catch ex As Exception
            Log(ex.ToString())
        End Try
    End Function

    ''' <summary>
    '''     Return the Last Time the Check is runned
    ''' </summary>
    Public Function GetLastCheckTime() As System.DateTime
        Try
            Dim ReturnValue As String
            ' A missing value returns the current time; a parse failure is logged and returns the
            ' default Date.
            If Not ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\GetLastCheckTime", ReturnValue) Then
                Return Now
            End If
            Return DateTime.Parse(ReturnValue, myDTFI)
        Catch ex As Exception
            Log(ex.ToString())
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
    ''' Reads a machine-wide HostName value, not the per-check one, and falls back to the machine
    ''' name; it does not set the Hostname field.
    ''' </summary>
    Public Function GetHostnameAlias()
        Dim ReturnStringHostname As String = ""
        If Not ReadValue("HKLM\SOFTWARE\PelveNia\HostName", ReturnStringHostname) Then
            ReturnStringHostname = Environment.MachineName.ToString
        End If
        Return ReturnStringHostname
    End Function

    ''' <summary>
    ''' Resolves CallerNamespace.ProcessNotification and picks the SMS or standard static method.
    ''' The seven positional arguments must match that method's signature. The instance is Nothing
    ''' because the method is static, and any failure is only logged.
    ''' </summary>
    Public Function Notify(ByVal Result As Integer, ByVal MessageString As String, Optional ByVal SMSNotify As Boolean = False)
        Try
            Dim AssTypes As Type()
            AssTypes = System.Reflection.Assembly.GetEntryAssembly.GetTypes
            Dim myBindingFlags As BindingFlags = BindingFlags.Public Or BindingFlags.Static
            Dim ClassNameType As Type = System.Reflection.Assembly.GetEntryAssembly.GetType(CallerNamespace & ".ProcessNotification")
            Dim myMethodInfo As MethodInfo
            If SMSNotify Then myMethodInfo = ClassNameType.GetMethod("ProcessNotificationEngineSMS", myBindingFlags) Else myMethodInfo = ClassNameType.GetMethod("ProcessNotificationEngine", myBindingFlags)
            Dim myPMInstance As Object = Nothing
            Dim myNotifyParameter As New Object
            myNotifyParameter = New Object(6) {}
            myNotifyParameter(0) = Hostname
            myNotifyParameter(1) = _Name
            myNotifyParameter(2) = Result             '// 0=ok ; 1=warning ; 2=critical
            myNotifyParameter(3) = LastResult         '// The Last Reult Value
            myNotifyParameter(4) = LastTime           '// The Last Time a check was executed
            myNotifyParameter(5) = MessageString      '// An Informative Text about the Check Execution
            myNotifyParameter(6) = False              '// This value can be: True the message can be resend if it's time, False the messagens can be sended only one time
            myMethodInfo.Invoke(myPMInstance, CType(myNotifyParameter, Object()))
        Catch ex As Exception
            Log(ex.ToString())
        End Try
    End Function

    Public Function Log2DB(ByVal Result As Integer, ByVal MessageString As String)
        Try
            'prevent to log a sequence of 0 0 0 0 in the DB
            If Result = 0 And (LastResult = 0 Or LastResult = 3) Then Exit Function
            'if the Result is OK but the service was in Warning or Critical, log into the DB WasWarning or WasCritical value
            If Result = 0 And (LastResult = 1 Or LastResult = 2) Then Result = 3

            Dim AssTypes As Type()
            AssTypes = System.Reflection.Assembly.GetEntryAssembly.GetTypes
            Dim myBindingFlags As BindingFlags = BindingFlags.Public Or BindingFlags.Static
            Dim ClassNameType As Type = System.Reflection.Assembly.GetEntryAssembly.GetType(CallerNamespace & ".Logging")
            Dim myMethodInfo As MethodInfo = ClassNameType.GetMethod("Log2DB", myBindingFlags)
            Dim myPMInstance As Object = Nothing
            ' Each row is name, type and value, with the same two field names and types that
            ' GetFieldsList reports.
            Dim myDBParameters(1, 2) As String
            myDBParameters(0, 0) = "InvalidUser"
            myDBParameters(0, 1) = "String255"
            myDBParameters(0, 2) = InvalidUser
            myDBParameters(1, 0) = "UserAction"
            myDBParameters(1, 1) = "String255"
            myDBParameters(1, 2) = UserAction
            Dim myDBParameter As New Object
            myDBParameter = New Object(4) {}
            myDBParameter(0) = Hostname
            myDBParameter(1) = _Name
            myDBParameter(2) = Result
            myDBParameter(3) = MessageString
            myDBParameter(4) = myDBParameters
            myMethodInfo.Invoke(myPMInstance, CType(myDBParameter, Object()))
        Catch ex As Exception
            Log(ex.ToString())
        End Try
    End Function

    ''' <summary>
    ''' Passes the current time to Logging.LogRunCheckDateTime as text formatted with myDTFI, not as
    ''' a Date.
    ''' </summary>
    Public Function LogRunCheckDateTime(ByVal Result As Integer)
        Try
            Dim AssTypes As Type()
            AssTypes = System.Reflection.Assembly.GetEntryAssembly.GetTypes
            Dim myBindingFlags As BindingFlags = BindingFlags.Public Or BindingFlags.Static
            Dim ClassNameType As Type = System.Reflection.Assembly.GetEntryAssembly.GetType(CallerNamespace & ".Logging")
            Dim myMethodInfo As MethodInfo = ClassNameType.GetMethod("LogRunCheckDateTime", myBindingFlags)
            Dim myPMInstance As Object = Nothing
            Dim myDBParameter As New Object
            myDBParameter = New Object(3) {}
            myDBParameter(0) = Hostname
            myDBParameter(1) = _Name
            myDBParameter(2) = Result
            myDBParameter(3) = Now.ToString(myDTFI)
            myMethodInfo.Invoke(myPMInstance, CType(myDBParameter, Object()))
        Catch ex As Exception
            Log(ex.ToString())
        End Try
    End Function

    ''' <summary>
    ''' Has no Try block. If the Logging type or its TextFileLogging method cannot be resolved, the
    ''' exception propagates to the caller, including out of the Catch blocks of other methods that
    ''' call Log.
    ''' </summary>
    Public Function Log(ByVal messagestring As String)
        Dim AssTypes As Type()
        AssTypes = System.Reflection.Assembly.GetEntryAssembly.GetTypes
        Dim myBindingFlags As BindingFlags = BindingFlags.Public Or BindingFlags.Static
        Dim ClassNameType As Type = System.Reflection.Assembly.GetEntryAssembly.GetType(CallerNamespace & ".Logging")
        Dim myMethodInfo As MethodInfo = ClassNameType.GetMethod("TextFileLogging", myBindingFlags)
        Dim myPMInstance As Object = Nothing
        Dim myLogParameter As New Object
        myLogParameter = New Object(0) {}
        myLogParameter(0) = "[" & _Name & "] " & messagestring
        myMethodInfo.Invoke(myPMInstance, CType(myLogParameter, Object()))
    End Function

    ''' <summary>
    ''' Hands an exported settings element, together with host and check name, to
    ''' Logging.ImportParameter; RunCheck calls it after AutoFix changes the baseline.
    ''' </summary>
    Public Function SendParameterToServer(ByVal xNode As Xml.XmlNode)
        Try
            Dim AssTypes As Type()
            AssTypes = System.Reflection.Assembly.GetEntryAssembly.GetTypes
            Dim myBindingFlags As BindingFlags = BindingFlags.Public Or BindingFlags.Static
            Dim ClassNameType As Type = System.Reflection.Assembly.GetEntryAssembly.GetType(CallerNamespace & ".Logging")
            Dim myMethodInfo As MethodInfo = ClassNameType.GetMethod("ImportParameter", myBindingFlags)
            Dim myPMInstance As Object = Nothing
            Dim myLogParameter As New Object
            myLogParameter = New Object(2) {}
            myLogParameter(0) = Hostname
            myLogParameter(1) = _Name
            myLogParameter(2) = xNode
            myMethodInfo.Invoke(myPMInstance, CType(myLogParameter, Object()))
        Catch ex As Exception
            Log(ex.ToString())
        End Try
    End Function

    ''' <summary>
    ''' Reloads settings first so the period follows the registry. Example: the default 7200 seconds
    ''' gives 7,200,000 ms, and the first run comes one full period after the start. A disabled
    ''' check leaves the timer unchanged. A value above 2,147,483 seconds overflows the Integer
    ''' multiply, and the exception is logged.
    ''' </summary>
    Public Sub TimerStart()
        Try
            ReadValues()
            If CheckEnabled Then CheckTimer.Change(CheckSeconds * 1000, CheckSeconds * 1000)
        Catch ex As Exception
            Log(ex.ToString())
        End Try
    End Sub

    Public Sub TimerStop()
        ' -1 for both the delay and the period disables the timer until TimerStart changes it
        ' again.
        CheckTimer.Change(-1, -1)
    End Sub

    ''' <summary>
    ''' Matches the TimerCallback signature; the state object is ignored, and every timer run is
    ''' non-interactive, so notifications and database logging take place.
    ''' </summary>
    Public Sub TimerFire(ByVal udtObject As Object)
        If _VerboseLogging Then Log("Run Check")
        RunCheck(False)
    End Sub

    ''' <summary>Read a String Value from the registry.</summary>
    Public Function ReadValue(ByVal KeyName As String, ByRef KeyValue As String) As Boolean
        ReadValue = False
        Dim myWshShellObject As Object
        Try
            myWshShellObject = CreateObject("Wscript.Shell")
            KeyValue = myWshShellObject.RegRead(KeyName)
            ReadValue = True
        Catch
        End Try
    End Function

    ''' <summary>
    ''' Always stores REG_SZ, so Integer and Boolean arguments are stored as text, for example 7200
    ''' as "7200" and True as "True", which ReadValue converts back. On failure it logs the key name
    ''' and returns False.
    ''' </summary>
    Public Function WriteStringValue(ByVal KeyName As String, ByVal KeyValue As String) As Boolean
        WriteStringValue = True
        Try
            Dim myWshShellObject As Object
            myWshShellObject = CreateObject("Wscript.Shell")
            myWshShellObject.RegWrite(KeyName, KeyValue, "REG_SZ")
        Catch
            'Error Writing Registry Value
            WriteStringValue = False
            Log("Failed to Write registry value: " & KeyName)
        End Try
    End Function

    ''' <summary>
    '''  Give number of values a given registry subkey has using it's full path
    ''' </summary>
    Public Function CountSubKey(ByVal KeyName As String) As Integer
        CountSubKey = 0
        Try
            Dim RegistryObject As RegistryKey = Registry.LocalMachine.OpenSubKey(KeyName, False)
            CountSubKey = RegistryObject.ValueCount
        Catch ex As Exception
            CountSubKey = 0
        End Try
    End Function

    ''' <summary>
    '''  Delete a given registry subkey if it exists
    ''' </summary>
    Public Function DeleteKey(ByVal KeyPath As String, ByVal KeyName As String) As Boolean
        DeleteKey = True
        Try
            Dim RegistryObject As RegistryKey = Registry.LocalMachine.OpenSubKey(KeyPath, True)
            RegistryObject.DeleteSubKey(KeyName)
        Catch ex As Exception
            DeleteKey = False
        End Try
    End Function

    ''' <summary>
    ''' Takes the first element named ParameterName under any element named _Name anywhere in the
    ''' document. A missing node throws on InnerText, and the "**Error**" sentinel is returned,
    ''' which Import tests for.
    ''' </summary>
    Private Function SearchParameter(ByVal Doc As Xml.XmlDocument, ByVal ParameterName As String) As String
        Try
            Dim xNode As Xml.XmlNode = Doc.SelectSingleNode("//" & _Name & "/" & ParameterName)
            SearchParameter = xNode.InnerText
        Catch ex As Exception
            If _VerboseLogging Then Log("Error importing parameter:" & ParameterName)
            SearchParameter = "**Error**"
        End Try
    End Function

    ''' <summary>
    ''' Joins the text of every match with ";" and then splits it. Example: texts "a" and "b" give
    ''' "a;b;", then "a;b", then {"a","b"}. A text that contains ";" splits into extra entries, and
    ''' no matches give an empty array.
    ''' </summary>
    Private Function SearchParameterArray(ByVal Doc As Xml.XmlDocument, ByVal ParameterName As String) As String()
        Try
            Dim xNode As Xml.XmlNode
            Dim xList As Xml.XmlNodeList
            Dim ArrayString As String = ""
            xList = Doc.SelectNodes("//" & _Name & "/" & ParameterName)
            For Each xNode In xList
                ArrayString = ArrayString & xNode.InnerText & ";"
            Next
            If Not ArrayString = "" Then
                ArrayString = ArrayString.Remove(ArrayString.Length - 1, 1)
                SearchParameterArray = ArrayString.Split(";"c)
            Else
                SearchParameterArray = CType(Array.CreateInstance(GetType(String), 0), String())
            End If
        Catch ex As Exception
            If _VerboseLogging Then Log("Error importing parameter:" & ParameterName)
        End Try
    End Function

    ''' <summary>
    ''' Creates the element through the parent's OwnerDocument so that it can be appended to the
    ''' same document; an innerText of Nothing leaves it empty.
    ''' </summary>
    Public Function CreateAppendElement(ByVal parentNode As XmlNode, ByVal name As String, Optional ByVal innerText As String = Nothing) As XmlElement
        Dim e As XmlElement = parentNode.OwnerDocument.CreateElement(name)
        If innerText IsNot Nothing Then
            e.InnerText = innerText
        End If
        parentNode.AppendChild(e)
        Return e
    End Function

    ''' <summary>
    ''' Binds to the local Administrators group through the ADSI WinNT provider and grows the array
    ''' by one slot per member. An empty group leaves MemberArray as Nothing, and an error leaves
    ''' the names read so far. The names are not sorted here; ReadValues sorts them afterwards.
    ''' </summary>
    Public Sub GetMembersList()
        Try
            Dim objectGroup As Object
            Dim objectMember As Object
            MemberArray = Nothing
            objectGroup = GetObject("WinNT://" & Hostname & "/Administrators")
            For Each objectMember In objectGroup.Members
                If MemberArray Is Nothing Then
                    ReDim MemberArray(0)
                Else
                    ReDim Preserve MemberArray(MemberArray.Length)
                End If
                MemberArray(MemberArray.Length - 1) = CType(objectMember.name, String)
            Next
        Catch ex As Exception
            Log(ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' A value that is missing or cannot be read gets its default and clears the flag. If any value
    ''' is missing, WriteValues saves the full set, so a first run fills the registry, including a
    ''' baseline taken from the current membership.
    ''' </summary>
    Public Sub ReadValues()
        Dim GetParametersNoProblems As Boolean
        Try
            GetParametersNoProblems = True
            If _VerboseLogging Then Log("Reading Values")
            If Not ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\CheckSeconds", CheckSeconds) Then
                CheckSeconds = 7200
                GetParametersNoProblems = False
            End If
            If Not ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\CheckEnabled", CheckEnabled) Then
                CheckEnabled = False
                GetParametersNoProblems = False
            End If
            If Not ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\LoggingEnabled", LoggingEnabled) Then
                LoggingEnabled = False
                GetParametersNoProblems = False
            End If
            ' Without a stored host name, the local machine name is used.
            If Not ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\Hostname", Hostname) Then
                GetHostname()
                GetParametersNoProblems = False
            End If
            If Not ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\NotifyEnabled", NotifyEnabled) Then
                NotifyEnabled = False
                GetParametersNoProblems = False
            End If
            If Not ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\SMSNotifyEnable", SMSNotifyEnable) Then
                SMSNotifyEnable = False
                GetParametersNoProblems = False
            End If
            ' Without a stored list, the current members become the baseline, so whoever is in the
            ' group at that moment is accepted.
            If Not ReadMemberArray() Then
                GetMembersList()
                GetParametersNoProblems = False
            End If
            If Not ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\AutoFix", AutoFix) Then
                AutoFix = False
                GetParametersNoProblems = False
            End If
            If Not GetParametersNoProblems Then
                If _VerboseLogging Then Log("Some parameters weren't readed correctly, I set it to the default values and saved")
                WriteValues()
            End If
            ' Sorting is required for the BinarySearch in RunCheck. If MemberArray is still
            ' Nothing, Sort throws, and LoadedParameters is left unset.
            Array.Sort(MemberArray)
            LoadedParameters = True
        Catch ex As Exception
            Log(ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' The MembersList value must be a multi-string for the cast to work. A missing key throws and
    ''' returns False. If the key exists but the value does not, GetValue gives Nothing, and the
    ''' function returns True with MemberArray set to Nothing.
    ''' </summary>
    Public Function ReadMemberArray() As Boolean
        Try
            Dim RegistryObject As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\PelveNia\Check\" & _Name)
            MemberArray = CType(RegistryObject.GetValue("MembersList"), String())
            RegistryObject.Close()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The member list is written through RegistryKey.SetValue, which stores a String() as a
    ''' multi-string. If the key cannot be opened, the exception is logged and the AutoFix value
    ''' after it is not written.
    ''' </summary>
    Public Sub WriteValues()
        Try
            Dim ChildMemberArray As RegistryKey
            If _VerboseLogging Then Log("Writing Values")
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\CheckSeconds", CheckSeconds)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\CheckEnabled", CheckEnabled)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\LoggingEnabled", LoggingEnabled)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\Hostname", Hostname)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\NotifyEnabled", NotifyEnabled)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\SMSNotifyEnable", SMSNotifyEnable)
            If Not IsNothing(MemberArray) Then
                ChildMemberArray = Registry.LocalMachine.OpenSubKey("SOFTWARE\PelveNia\Check\" & _Name, True)
                ChildMemberArray.SetValue("MembersList", MemberArray)
                ChildMemberArray.Close()
            End If
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\AutoFix", AutoFix)
        Catch ex As Exception
            Log(ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Makes two passes. First it looks up each current member in the sorted baseline and collects
    ''' every current name. Then it looks up each baseline name in the sorted current list. Example:
    ''' baseline {Administrator, Admins2} and current {Administrator, Bob} gives Bob as added and
    ''' Admins2 as removed, so Result is 2 with both message lines.
    ''' </summary>
    Public Sub RunCheck(Optional ByVal interactive As Boolean = False)

        Dim Result As Integer
        Dim ResultString As String
        Try

            If _VerboseLogging Then
                Log("Starting check.")
                Log("Checking for new user in Administrator group.")
            End If
            '-=-=-=-=-=-= New Member Check -=-=-=-=-=-=-=-=-=
            Dim objectGroup As Object
            Dim objectMember As Object
            ' The group is bound again on each run, so the comparison always uses live membership.
            objectGroup = GetObject("WinNT://" & Hostname & "/Administrators")
            Dim NumOfNewMember As Integer = 0
            Dim NewMemberArray As String = ""
            Dim NewMemberArray2 As String()
            For Each objectMember In objectGroup.Members
                If _VerboseLogging Then Log("objuser.name = " & objectMember.name)
                ' The lookup is case-insensitive. With MemberArray set to Nothing it throws, and
                ' the run ends in the Catch without updating the stored status.
                If Array.BinarySearch(MemberArray, objectMember.name, New CaseInsensitiveComparer) < 0 Then
                    If _VerboseLogging Then Log("Found invalid user: -->" & objectMember.name & "<--")
                    NumOfNewMember = NumOfNewMember + 1
                    NewMemberArray = NewMemberArray & " " & objectMember.name
                    InvalidUser = objectMember.name
                    UserAction = "Added"
                    ' Each added user gets its own database row, with InvalidUser and UserAction
                    ' set first because Log2DB reads them.
                    If LoggingEnabled Then Log2DB(2, "Critical !  Found " & InvalidUser & " into local Administrators Group.")
                End If
                If _VerboseLogging Then Log("num = " & NumOfNewMember)
                ' Collects every current member, not just the new ones; this list is the reference
                ' for the removal pass and for AutoFix.
                If IsNothing(NewMemberArray2) Then ReDim NewMemberArray2(0) Else ReDim Preserve NewMemberArray2(NewMemberArray2.Length)
                NewMemberArray2(NewMemberArray2.Length - 1) = objectMember.name
            Next

            '-=-=-=-=-=-= Removed User Check -=-=-=-=-=-=-=-=-=
            Dim NumOfRemovedMember As Integer = 0
            Dim RemovedMemberArray As String = ""
            If _VerboseLogging Then Log("Checking for Removed User from Administrator group.")
            If NewMemberArray2 IsNot Nothing Then Array.Sort(NewMemberArray2) 'sort the new members so you can reduce access time looking if a user name is contained in the array
            Dim objectsCounter As Object
            For Each objectsCounter In MemberArray
                ' Skips null entries in the stored list and trims each name before comparing, so
                ' stored names with padding still match.
                If Not IsNothing(objectsCounter) Then
                    If _VerboseLogging Then Log("User Name = " & objectsCounter.ToString.Trim)
                    If Array.BinarySearch(NewMemberArray2, objectsCounter.ToString.Trim, New CaseInsensitiveComparer) < 0 Then
                        If _VerboseLogging Then Log("Found invalid user: -->" & objectsCounter.ToString.Trim & "<--")
                        NumOfRemovedMember = NumOfRemovedMember + 1
                        RemovedMemberArray = RemovedMemberArray & " " & objectsCounter.ToString.Trim
                        InvalidUser = objectsCounter.ToString.Trim
                        UserAction = "Removed"
                        If LoggingEnabled Then Log2DB(2, "Critical !  Found Removed User " & InvalidUser & " into local Administrators Group.")
                    End If
                    If _VerboseLogging Then Log("num = " & NumOfRemovedMember)
                End If
            Next

            '-=-=-=-=-=-= AutoFix Check -=-=-=-=-=-=-=-=-=
            If AutoFix And (NumOfNewMember > 0 Or NumOfRemovedMember > 0) Then
                MemberArray = Nothing
                ReDim MemberArray(NewMemberArray2.Length - 1)
                Array.Copy(NewMemberArray2, MemberArray, NewMemberArray2.Length)
                Array.Sort(MemberArray)
                WriteValues()
                Dim xNode As Xml.XmlNode = Nothing
                xNode = Export()
                If Not xNode Is Nothing Then SendParameterToServer(xNode)
            End If

            'format the output message string
            If NumOfNewMember > 0 And NumOfRemovedMember > 0 Then
                Result = 2
                ResultString = "Critical !  Found " & NewMemberArray & " into local Administrators Group."
                ResultString = ResultString & vbCrLf & "Critical !  Removed Users " & RemovedMemberArray & " from local Administrators Group."
            ElseIf NumOfNewMember > 0 Then
                Result = 2
                ResultString = "Critical !  Found " & NewMemberArray & " into local Administrators Group."
            ElseIf NumOfRemovedMember > 0 Then
                Result = 2
                ResultString = "Critical !  Removed Users " & RemovedMemberArray & " from local Administrators Group."
            Else
                Result = 0
                ResultString = "OK"
            End If

            ' Interactive runs skip notifications and database logging but still update LastResult
            ' and the stored status.
            If Not interactive Then
                If SMSNotifyEnable Then Notify(Result, ResultString, True)
                If NotifyEnabled Then Notify(Result, ResultString)
                ' Records recovery: Result 0 after a Warning or Critical result is written, and
                ' Log2DB stores it as 3. Example: LastResult 2 followed by a clean run stores 3.
                If LoggingEnabled And (Result = 0) And (LastResult = 1 Or LastResult = 2) Then Log2DB(Result, ResultString)
                If LoggingEnabled Then LogRunCheckDateTime(Result)
            End If

            ' Set only after notifying, so this run's notifications and Log2DB calls compare
            ' against the previous result.
            LastTime = Now
            LastResult = Result

            ' Read back by the GetLast functions; the time uses myDTFI so that GetLastCheckTime
            ' can parse it.
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\GetLastStatus", Result)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\GetLastStatusDetails", ResultString)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\GetLastCheckTime", Now.ToString(myDTFI))


        Catch ex As Exception
            Result = 2
            ResultString = "Error performing check"
            Log(ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' First checks that every expected element exists, including MemberArray_0 to
    ''' MemberArray_(n-1). NoError becomes True when any element is missing, and the function
    ''' returns Not NoError. Only when all elements are present and Simulate is False does a second
    ''' pass assign the fields. Nothing is written to the registry here.
    ''' </summary>
    Public Function Import(ByVal FileName As String, Optional ByVal Simulate As Boolean = False) As Boolean
        Try
            If _VerboseLogging Then Log("Starting Import")
            Dim Doc As Xml.XmlDocument = New Xml.XmlDocument()
            ' Clearing the resolver stops external DTDs and entities from being fetched while the
            ' file loads.
            Doc.XmlResolver = Nothing
            Doc.Load(FileName)
            Dim NoError As Boolean = False
            Dim ReturnString As String
            Dim NumOfMembers As Integer
            ReturnString = SearchParameter(Doc, "CheckSeconds")
            If ReturnString = "**Error**" Then NoError = True
            ReturnString = SearchParameter(Doc, "CheckEnabled")
            If ReturnString = "**Error**" Then NoError = True
            ReturnString = SearchParameter(Doc, "NotifyEnabled")
            If ReturnString = "**Error**" Then NoError = True
            ReturnString = SearchParameter(Doc, "SMSNotifyEnable")
            If ReturnString = "**Error**" Then NoError = True
            ReturnString = SearchParameter(Doc, "LoggingEnabled")
            If ReturnString = "**Error**" Then NoError = True
            ReturnString = SearchParameter(Doc, "Hostname")
            If ReturnString = "**Error**" Then NoError = True
            ReturnString = SearchParameter(Doc, "NumOfMembers")
            ' A NumOfMembers that is not numeric makes CInt throw; the exception is logged, or
            ' shown in a message box when simulating, and the function returns False.
            If ReturnString = "**Error**" Then NoError = True Else NumOfMembers = CInt(ReturnString)
            While NumOfMembers > 0
                ReturnString = SearchParameter(Doc, "MemberArray_" & (NumOfMembers - 1).ToString)
                If ReturnString = "**Error**" Then NoError = True
                NumOfMembers = NumOfMembers - 1
            End While
            ReturnString = SearchParameter(Doc, "AutoFix")
            If ReturnString = "**Error**" Then NoError = True

            If Not Simulate And Not NoError Then
                CheckSeconds = CInt(SearchParameter(Doc, "CheckSeconds"))
                CheckEnabled = CBool(SearchParameter(Doc, "CheckEnabled"))
                LoggingEnabled = CBool(SearchParameter(Doc, "LoggingEnabled"))
                NotifyEnabled = CBool(SearchParameter(Doc, "NotifyEnabled"))
                SMSNotifyEnable = CBool(SearchParameter(Doc, "SMSNotifyEnable"))
                Hostname = SearchParameter(Doc, "Hostname")
                NumOfMembers = CInt(SearchParameter(Doc, "NumOfMembers"))
                ' A count of 0 leaves the existing MemberArray unchanged instead of clearing it.
                If NumOfMembers > 0 Then
                    ReDim MemberArray(NumOfMembers - 1)
                    While NumOfMembers > 0
                        MemberArray(NumOfMembers - 1) = SearchParameter(Doc, "MemberArray_" & (NumOfMembers - 1).ToString)
                        NumOfMembers = NumOfMembers - 1
                    End While
                End If
                AutoFix = CBool(SearchParameter(Doc, "AutoFix"))
            End If

            Import = Not NoError
        Catch ex As Exception
            If Not Simulate Then Log(ex.ToString) Else MsgBox(ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Builds the settings element in a new document without appending it to that document, and
    ''' returns it. Member elements are written from the highest index down; Import finds them by
    ''' name, so their order does not matter. Booleans are written as "True" or "False", which CBool
    ''' reads back. On error it shows a message box and returns Nothing, which RunCheck checks for.
    ''' </summary>
    Public Function Export() As XmlElement
        Try
            If _VerboseLogging Then Log("Starting Export")
            Dim Doc As Xml.XmlDocument = New Xml.XmlDocument()
            Dim xNodeElement As Xml.XmlElement = Doc.CreateElement(CType(_Name, String))

            CreateAppendElement(xNodeElement, "CheckSeconds", CheckSeconds.ToString)
            CreateAppendElement(xNodeElement, "CheckEnabled", CheckEnabled.ToString)
            CreateAppendElement(xNodeElement, "LoggingEnabled", LoggingEnabled.ToString)
            CreateAppendElement(xNodeElement, "NotifyEnabled", NotifyEnabled.ToString)
            CreateAppendElement(xNodeElement, "SMSNotifyEnable", SMSNotifyEnable.ToString)
            CreateAppendElement(xNodeElement, "Hostname", Hostname)
            If Not IsNothing(MemberArray) Then
                Dim NumOfMembers As Integer = MemberArray.Length
                CreateAppendElement(xNodeElement, "NumOfMembers", NumOfMembers.ToString)
                While NumOfMembers > 0
                    CreateAppendElement(xNodeElement, "MemberArray_" & (NumOfMembers - 1).ToString, MemberArray(NumOfMembers - 1))
                    NumOfMembers = NumOfMembers - 1
                End While
            Else
                CreateAppendElement(xNodeElement, "NumOfMembers", 0.ToString)
            End If
            CreateAppendElement(xNodeElement, "AutoFix", AutoFix.ToString)
            Export = xNodeElement
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Function

    ''' <summary>
    '''     returns the List of the fields needed by this Module into the Logging Database, this list of the fields is used during the driver installation
    ''' </summary>
    Public Function GetFieldsList() As String(,)
        Try
            Dim fields(1, 1) As String
            fields(0, 0) = "String255"
            fields(0, 1) = "InvalidUser"
            fields(1, 0) = "String255"
            fields(1, 1) = "UserAction"
            GetFieldsList = fields
        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Function
End Module
