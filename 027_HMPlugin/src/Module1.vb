' Implements a disk-space check that runs on a timer. It queries WMI for local fixed disks,
' compares each disk's usage with a threshold, and reports results to the host by reflection
' against static methods on the entry assembly's CallerNamespace & ".Logging" and CallerNamespace
' & ".ProcessNotification" types. Settings and last results are stored as strings under a
' per-check registry key through Wscript.Shell, and settings can also be moved in and out as XML.
' The host must assign _Name, CallerNamespace, CheckTimer and myDTFI before use. TimerStart loads
' settings and arms the timer, TimerFire runs RunCheck, and RunCheck writes the values that the
' GetLast* functions read back.
Imports System.Xml
Imports System.Management
Imports System.Reflection.Assembly
Imports System.Type

Module Module1
    ''' <summary>
    ''' Never created in this module; TimerStart and TimerStop call Change on it, so it must be
    ''' assigned first. TimerFire has the single-Object signature a timer callback needs.
    ''' </summary>
    Friend CheckTimer As System.Threading.Timer
    ''' <summary>
    ''' Prefix used to find host types in the entry assembly; every reporting path, Log included,
    ''' depends on it being set.
    ''' </summary>
    Friend CallerNamespace As String
    ''' <summary>
    ''' LastTime and LastResult are updated only at the end of RunCheck, so during a run they still
    ''' hold the previous run's time and status.
    ''' </summary>
    Friend LastTime As Date
    Friend LastResult As Integer
    Friend Hostname As String
    Friend NotifyEnabled As Boolean
    Friend SMSNotifyEnable As Boolean
    ''' <summary>
    ''' Gates diagnostic Log calls throughout the module; it is never set here.
    ''' </summary>
    Friend _VerboseLogging As Boolean
    Friend LoadedParameters As Boolean
    Friend CheckSeconds As Integer
    Friend CheckEnabled As Boolean
    Friend LoggingEnabled As Boolean
    ''' <summary>
    ''' Used both to write GetLastCheckTime and to parse it back, so both sides must see the same
    ''' format.
    ''' </summary>
    Friend myDTFI As Globalization.DateTimeFormatInfo
    ''' <summary>
    ''' Check name: forms the registry subkey, the XML element name for import and export, and the
    ''' bracketed prefix of every log line.
    ''' </summary>
    Friend _Name As String
    ''' <summary>
    ''' Module-level so Log2DB can read the values of the disk RunCheck is processing. Being
    ''' Integer, it keeps a whole percent after conversion on assignment.
    ''' </summary>
    Dim PercentageUsed As Integer
    Dim Partition As String
    ''' <summary>
    ''' Name of a manifest resource looked up in the calling assembly by CheckIcon.
    ''' </summary>
    Private IconName As String = "HM_Plugin.Disk.ico"

    'Plugin Parameters
    Public CheckType As String = "Percentage"
    ''' <summary>
    ''' Its meaning depends on CheckType. With "Percentage" it is the minimum free percent, so 10
    ''' flags usage above 90. Any other CheckType treats it as minimum free megabytes.
    ''' </summary>
    Public CheckThreshold As Double = 10 '10% free

    Public Function CheckIcon() As System.Drawing.Image

        Try
            ' GetCallingAssembly is the assembly that called CheckIcon, so the icon must be
            ' embedded there. On any failure the error is logged and Nothing is returned.
            Dim tmpStream As System.IO.Stream = Reflection.Assembly.GetCallingAssembly.GetManifestResourceStream(IconName)
            Dim tmpBitmap As New System.Drawing.Bitmap(tmpStream)
            Return tmpBitmap

        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Function
    Public Function GetLastStatus() As Integer
        Try
            Dim tmpKeyValue As String
            ' Reads back the status RunCheck saved. A missing key gives 0; a value that CInt
            ' rejects is logged and the Integer default 0 is returned.
            If ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\GetLastStatus", tmpKeyValue) = False Then Return 0
            Return CInt(tmpKeyValue)

        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Function
    Public Function GetLastStatusDetails() As String
        Try
            Dim tmpDetails As String
            ' A missing key means RunCheck has not yet saved details, so explanatory text is
            ' returned instead.
            If ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\GetLastStatusDetails", tmpDetails) = False Then Return "The result details is null, maybe the check has never been started..."
            Return tmpDetails

        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Function
    Public Function GetLastCheckTime() As Date
        Try
            Dim tmpDt As String
            ' A missing key returns the current time. Parsing uses myDTFI to match the format
            ' RunCheck wrote; a parse failure is logged and yields the Date default.
            If ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\GetLastCheckTime", tmpDt) = False Then Return Now
            Return Date.Parse(tmpDt, myDTFI)

        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Function
    Public Sub GetHostname()
        Try
            Hostname = System.Environment.MachineName.ToString
        Catch ex As Exception
            Log("Failed to retrieve hostname" & vbNewLine & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Reads the host-wide alias, which is not under the per-check key, and falls back to the
    ''' machine name when it is absent.
    ''' </summary>
    Public Function GetHostnameAlias()
        Dim myHM_Hostname As String = ""
        If ReadValue("HKLM\SOFTWARE\PelveNia\HostName", myHM_Hostname) = False Then
            myHM_Hostname = System.Environment.MachineName.ToString
        End If
        Return myHM_Hostname
    End Function
    ''' <summary>
    ''' Chooses the SMS or normal engine on the host's ProcessNotification type and invokes it
    ''' statically. It passes the previous LastResult and LastTime, so it must run before RunCheck
    ''' updates them.
    ''' </summary>
    Public Function Notify(ByVal Result As Integer, ByVal MessageString As String, Optional ByVal SMSNotify As Boolean = False)
        Try
            'Call the sub Notify with reflection
            Dim myAssemblytypes() As System.Type = GetEntryAssembly().GetTypes()

            ' The host's module methods are static and public.
            Dim myBindingFlags As Reflection.BindingFlags = Reflection.BindingFlags.InvokeMethod Or Reflection.BindingFlags.Static Or Reflection.BindingFlags.Public

            ' GetType returns Nothing when the host type is absent; the following GetMethod then
            ' throws, and the error is logged by the Catch.
            Dim myAssemblyType As Type = GetEntryAssembly.GetType(CallerNamespace & ".ProcessNotification")
            Dim myMethodInfo As Reflection.MethodInfo
            If SMSNotify = True Then
                myMethodInfo = myAssemblyType.GetMethod("ProcessNotificationEngineSMS", myBindingFlags)
            Else
                myMethodInfo = myAssemblyType.GetMethod("ProcessNotificationEngine", myBindingFlags)
            End If

            Dim myInstance As Object = Nothing

            'Need to pass an array of arguments.
            Dim myArguments As New Object()

            ' The bound is an upper index, so this holds 7 slots, one per argument the engine
            ' method takes, in this exact order.
            myArguments = New Object(6) {}
            myArguments(0) = Hostname
            myArguments(1) = _Name
            myArguments(2) = Result
            myArguments(3) = LastResult
            myArguments(4) = LastTime
            myArguments(5) = MessageString
            myArguments(6) = False
            'Now , I am ready to invoke the method.
            myMethodInfo.Invoke(myInstance, CType(myArguments, Object()))

        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Function
    Public Function Log2DB(ByVal Result As Integer, ByVal MessageString As String)
        Try
            'Call the sub Log2DB with reflection
            If Result = 0 And (LastResult = 0 Or LastResult = 3) Then Exit Function
            If Result = 0 And (LastResult = 1 Or LastResult = 2) Then Result = 3

            Dim myAssemblytypes() As System.Type = GetEntryAssembly().GetTypes()

            Dim myBindingFlags As Reflection.BindingFlags = Reflection.BindingFlags.InvokeMethod Or Reflection.BindingFlags.Static Or Reflection.BindingFlags.Public

            Dim myAssemblyType As Type = GetEntryAssembly.GetType(CallerNamespace & ".Logging")
            Dim myMethodInfo As Reflection.MethodInfo = myAssemblyType.GetMethod("Log2DB", myBindingFlags)

            Dim myInstance As Object = Nothing

            'Defining the extra fields
            Dim myExtraFields(1, 2) As String

            'Define the extra fields
            myExtraFields(0, 0) = "Partition"
            myExtraFields(0, 1) = "String255"
            myExtraFields(0, 2) = Partition
            myExtraFields(1, 0) = "UsagePercentage"
            myExtraFields(1, 1) = "Number"
            ' The Integer is converted to text because the array is String.
            myExtraFields(1, 2) = PercentageUsed

            'Need to pass an array of arguments.
            Dim myArguments As New Object()

            myArguments = New Object(4) {}
            myArguments(0) = Hostname
            myArguments(1) = _Name
            myArguments(2) = Result
            myArguments(3) = MessageString
            myArguments(4) = myExtraFields

            myMethodInfo.Invoke(myInstance, CType(myArguments, Object()))

        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Function
    ''' <summary>
    ''' Tells the host logger the check ran, with the status and a timestamp formatted through
    ''' myDTFI.
    ''' </summary>
    Public Function LogRunCheckDateTime(ByVal Result As Integer)
        Try
            'Call the sub Log with reflection
            Dim myAssemblytypes() As System.Type = GetEntryAssembly().GetTypes()

            Dim myBindingFlags As Reflection.BindingFlags = Reflection.BindingFlags.InvokeMethod Or Reflection.BindingFlags.Static Or Reflection.BindingFlags.Public

            Dim myAssemblyType As Type = GetEntryAssembly.GetType(CallerNamespace & ".Logging")
            Dim myMethodInfo As Reflection.MethodInfo = myAssemblyType.GetMethod("LogRunCheckDateTime", myBindingFlags)

            Dim myInstance As Object = Nothing

            Dim myArguments As New Object()
            myArguments = New Object(3) {}
            myArguments(0) = Hostname
            myArguments(1) = _Name
            myArguments(2) = Result
            myArguments(3) = Now.ToString(myDTFI)
            myMethodInfo.Invoke(myInstance, CType(myArguments, Object()))

        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Function
    ''' <summary>
    ''' Has no Try block, so any failure to find or invoke the host's TextFileLogging propagates to
    ''' the caller, including out of the Catch blocks that call Log.
    ''' </summary>
    Public Function Log(ByVal messagestring As String)
        'Call the sub TextFileLogging with reflection
        Dim myAssemblytypes() As System.Type = GetEntryAssembly().GetTypes()

        Dim myBindingFlags As Reflection.BindingFlags = Reflection.BindingFlags.InvokeMethod Or Reflection.BindingFlags.Static Or Reflection.BindingFlags.Public

        Dim myAssemblyType As Type = GetEntryAssembly.GetType(CallerNamespace & ".Logging")
        Dim myMethodInfo As Reflection.MethodInfo = myAssemblyType.GetMethod("TextFileLogging", myBindingFlags)

        Dim myInstance As Object = Nothing

        'Need to pass an array of arguments.
        Dim myArguments As New Object()

        myArguments = New Object(0) {}
        ' Each line is prefixed with the check name, giving "[<_Name>] Run Check" for the message
        ' from TimerFire.
        myArguments(0) = "[" & _Name & "] " & messagestring
        'Now , I am ready to invoke the method.
        myMethodInfo.Invoke(myInstance, CType(myArguments, Object()))

    End Function
    ''' <summary>
    ''' Reloads settings first so the period and enable flag are current. Seconds become
    ''' milliseconds for both the first delay and the period, so the default 600 gives 600000. When
    ''' disabled, the timer is left unchanged.
    ''' </summary>
    Public Sub TimerStart()
        Try
            ReadValues()
            If CheckEnabled Then CheckTimer.Change(CheckSeconds * 1000, CheckSeconds * 1000)
        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Sub
    Public Sub TimerStop()
        ' -1 is the infinite timeout for both due time and period, which halts firing without
        ' disposing the timer.
        CheckTimer.Change(-1, -1)
    End Sub
    ''' <summary>
    ''' The timer state argument is ignored; each tick runs a full non-interactive check.
    ''' </summary>
    Public Sub TimerFire(ByVal udtObject As Object)
        If _VerboseLogging = True Then Log("Run Check")
        RunCheck()
    End Sub
    ''' <summary>
    ''' Late-bound RegRead. Any failure, such as a missing key or denied access, returns False and
    ''' leaves KeyValue unchanged. Callers pass Integer, Boolean or Double fields ByRef; Visual
    ''' Basic converts the string on copy-back, for example "600" into CheckSeconds.
    ''' </summary>
    Public Function ReadValue(ByVal KeyName As String, ByRef KeyValue As String) As Boolean
        Dim result As Boolean = False
        Try
            Dim myWsh As Object
            myWsh = CreateObject("Wscript.Shell")
            KeyValue = myWsh.RegRead(KeyName)
            result = True
        Catch

        End Try
        Return result
    End Function
    ''' <summary>
    ''' Every value is stored as REG_SZ; callers pass numbers and Booleans that become text such as
    ''' "True", which ReadValue later converts back. A failure is logged and returns False without
    ''' throwing.
    ''' </summary>
    Public Function WriteStringValue(ByVal KeyName As String, ByVal KeyValue As String) As Boolean
        Dim result As Boolean = True
        Try
            Dim myWsh As Object
            myWsh = CreateObject("Wscript.Shell")
            myWsh.RegWrite(KeyName, KeyValue, "REG_SZ")
        Catch ex As Exception
            result = False
            Log("Failed to Write registry value: " & KeyName)
        End Try
        Return result
    End Function
    ''' <summary>
    ''' XPath "//&lt;_Name&gt;/&lt;ParameterName&gt;" takes the first match anywhere in the
    ''' document. A missing node raises NullReferenceException, which becomes the sentinel
    ''' "**Error**", so a real value equal to that text is treated as missing.
    ''' </summary>
    Private Function SearchParameter(ByVal Doc As XmlDocument, ByVal ParameterName As String) As String
        'Questa funzione serve a ricercare un parametro all'interno di un xmldocument
        Try
            Dim xParam As XmlNode = Doc.SelectSingleNode("//" & _Name & "/" & ParameterName)
            SearchParameter = xParam.InnerText
        Catch ex As Exception
            If _VerboseLogging = True Then Log("Error importing parameter:" & ParameterName)

            Return "**Error**"
        End Try
    End Function
    ''' <summary>
    ''' Joins the inner text of all matches with ";", trims the final separator and splits again.
    ''' For example, nodes "a" and "b" give "a;b;", then {"a","b"}. A value that contains ";" splits
    ''' into extra entries. An exception returns Nothing.
    ''' </summary>
    Private Function SearchParameterArray(ByVal Doc As XmlDocument, ByVal ParameterName As String) As String()
        'Questa funzione serve a ricercare un parametro all'interno di un xmldocument
        Try
            Dim xParam As XmlNode
            Dim xParams As XmlNodeList
            Dim tmpString As String = ""
            xParams = Doc.SelectNodes("//" & _Name & "/" & ParameterName)
            For Each xParam In xParams
                tmpString = tmpString & xParam.InnerText & ";"
            Next
            If tmpString <> "" Then
                tmpString = tmpString.Remove(tmpString.Length - 1, 1)
                Return tmpString.Split(";")
            Else
                ' An upper bound of -1 declares a zero-length array, so "no matches" is an empty
                ' array rather than Nothing.
                Dim myNullArray(-1) As String
                Return myNullArray
            End If
        Catch ex As Exception
            If _VerboseLogging = True Then Log("Error importing parameter:" & ParameterName)
        End Try
    End Function
    ''' <summary>
    ''' The element is created from the parent's OwnerDocument so it can be appended there. Nothing
    ''' for innerText leaves the element empty. The new element is appended as the last child and
    ''' returned.
    ''' </summary>
    Public Function CreateAppendElement(ByVal parentNode As XmlNode, ByVal name As String, _
                                             Optional ByVal innerText As String = Nothing) As XmlElement
        CreateAppendElement = parentNode.OwnerDocument.CreateElement(name)
        If Not (innerText Is Nothing) Then CreateAppendElement.InnerText = innerText
        parentNode.AppendChild(CreateAppendElement)
    End Function
    ''' <summary>
    ''' WriteNecessary starts True and flips to False whenever any key is missing. That False is
    ''' what makes WriteValues save the defaults together with the values that were read. The bare
    ''' Catch swallows everything, leaving LoadedParameters unset.
    ''' </summary>
    Public Sub ReadValues()
        Try
            Dim WriteNecessary As Boolean = True
            If _VerboseLogging = True Then Log("Reading Values")
            If ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\CheckSeconds", CheckSeconds) = False Then
                CheckSeconds = 600
                WriteNecessary = False
            End If
            If ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\CheckEnabled", CheckEnabled) = False Then
                CheckEnabled = False
                WriteNecessary = False
            End If
            If ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\LoggingEnabled", LoggingEnabled) = False Then
                LoggingEnabled = False
                WriteNecessary = False
            End If
            If ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\NotifyEnabled", NotifyEnabled) = False Then
                NotifyEnabled = False
                WriteNecessary = False
            End If
            If ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\SMSNotifyEnable", SMSNotifyEnable) = False Then
                SMSNotifyEnable = False
                WriteNecessary = False
            End If
            If ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\Hostname", Hostname) = False Then
                ' Falls back to the machine name when no per-check hostname is stored.
                GetHostname()
                WriteNecessary = False
            End If
            'Read plugin parameters here
            If ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\CheckType", CheckType) = False Then
                CheckType = "Percentage"
                WriteNecessary = False
            End If
            If ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\CheckThreshold", CheckThreshold) = False Then
                CheckThreshold = 10
                WriteNecessary = False
            End If

            ' Writes the complete set so the next ReadValues finds every key.
            If WriteNecessary = False Then
                If _VerboseLogging = True Then Log("Some parameters weren't readed correctly, I set it to the default values and saved")
                WriteValues()
            End If
            LoadedParameters = True
        Catch
            'Caso in cui non legge i parametri..
        End Try
    End Sub
    ''' <summary>
    ''' Every value is written as text. Each WriteStringValue handles its own failure, so one failed
    ''' key does not stop the rest.
    ''' </summary>
    Public Sub WriteValues()
        Try
            If _VerboseLogging = True Then Log("Writing Values")
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\CheckSeconds", CheckSeconds)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\CheckEnabled", CheckEnabled)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\LoggingEnabled", LoggingEnabled)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\NotifyEnabled", NotifyEnabled)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\SMSNotifyEnable", SMSNotifyEnable)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\Hostname", Hostname)
            'Write plugin parameters here
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\CheckType", CheckType)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\CheckThreshold", CheckThreshold)
        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Runs the query in the default WMI scope. Nothing on failure is the signal RunCheck tests
    ''' for.
    ''' </summary>
    Private Function ExecuteWMIQuery(ByVal wmiQuery As String) As System.Management.ManagementObjectCollection
        Try
            Dim wmiSearch As ManagementObjectSearcher

            Dim myQuery As New ObjectQuery(wmiQuery)
            wmiSearch = New ManagementObjectSearcher(myQuery)

            Return wmiSearch.Get()

        Catch ex As Exception
            Log(ex.ToString)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Evaluates every local fixed disk (DriveType 3), saves per-partition sizes, and merges the
    ''' failing disks' details into one message. interactive True skips notification and run
    ''' logging, but LastResult and the registry results are still updated.
    ''' </summary>
    Public Sub RunCheck(Optional ByVal interactive As Boolean = False)
        Dim myErrLevel As Integer
        Dim tmpResult As String
        Try
            Dim wmiQuery As String = "SELECT * FROM Win32_LogicalDisk WHERE DriveType = 3"
            Dim errLevel As Integer = 0
            Dim errMessage As String = ""
            Dim myResult As String = "OK"

            If _VerboseLogging = True Then Log("Activating WMI")
            Dim wmiCollection As ManagementObjectCollection = ExecuteWMIQuery(wmiQuery)

            'Reset partition list and count
            Dim myPartitions As String
            ' Counts the disks enumerated and is saved as countDisk.
            Dim myCountPartitions As Integer = 0

            If wmiCollection Is Nothing Then
                myResult = "Error executing WMI !!"
            Else
                Dim disk As ManagementObject
                For Each disk In wmiCollection
                    myCountPartitions += 1
                    Dim myLocalResult As String = "OK"
                    Dim FreeMb As Object
                    ' Bytes to megabytes, rounded to two decimals: FreeSpace 10737418240 gives
                    ' 10240.
                    FreeMb = Math.Round(Convert.ToDouble(disk.Item("FreeSpace").ToString) / 1048576, 2)
                    Dim TotalMb As Object
                    TotalMb = Math.Round(Convert.ToDouble(disk.Item("Size").ToString) / 1048576, 2)
                    ' Example: Size 102400 MB and free 10240 MB give 92160 used, which is 90
                    ' percent.
                    PercentageUsed = Math.Round(Math.Round(TotalMb - FreeMb, 2) / TotalMb * 100, 2)
                    'Partitions
                    Partition = CStr(disk.Item("DeviceID"))
                    ' Prepends, so the list is in reverse enumeration order with a trailing
                    ' separator: C: then D: gives "D:;C:;". The concatenation treats the initial
                    ' Nothing as empty.
                    myPartitions = Partition & ";" & myPartitions

                    WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\TotalMegaBytes_" & Partition, TotalMb)
                    WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\FreeMegaBytes_" & Partition, FreeMb)

                    'Analyze collected data
                    If CheckType = "Percentage" Then
                        ' Strictly greater, so with threshold 10 a disk at 90 percent passes and
                        ' one at 91 fails.
                        If PercentageUsed > 100 - CheckThreshold Then 'Percentuale libera minore rispetto alla soglia
                            myLocalResult = "Error"
                            errMessage = "DriveType: " & vbTab & "Local hard disk." & vbCrLf & _
                             "Drive " & disk.Item("DeviceID") & vbCrLf & _
                             "File System: " & vbTab & disk.Item("FileSystem") & vbCrLf & _
                             "Drive Size = " & Int(TotalMb) & "Mb" & vbCrLf & _
                             "Current free space = " & Int(FreeMb) & " Mb" & vbCrLf & _
                             "Volume Name = " & disk.Item("VolumeName") & vbCrLf & _
                             "Percentage Used = " & PercentageUsed & vbCrLf

                            ' The first error replaces "OK"; later ones are separated by an
                            ' underline row.
                            If myResult = "OK" Then
                                myResult = ""
                            Else
                                myResult = myResult & "________________________________________________" & vbCrLf
                            End If
                            myResult = myResult & errMessage
                            errLevel = 2
                        End If
                    Else
                        ' Here the threshold is in megabytes, so 10 flags a disk with less than 10
                        ' MB free.
                        If FreeMb < CheckThreshold Then

                            myLocalResult = "Error"
                            errMessage = "DriveType: " & vbTab & "Local hard disk." & vbCrLf & _
                             "Drive " & disk.Item("DeviceID") & vbCrLf & _
                             "File System: " & vbTab & disk.Item("FileSystem") & vbCrLf & _
                             "Drive Size = " & Int(TotalMb) & "Mb" & vbCrLf & _
                             "Current free space = " & Int(FreeMb) & " Mb" & vbCrLf & _
                             "Volume Name = " & disk.Item("VolumeName") & vbCrLf & _
                             "Percentage Used = " & PercentageUsed & vbCrLf

                            If myResult = "OK" Then
                                myResult = ""
                            Else
                                myResult = myResult & "________________________________________________" & vbCrLf
                            End If
                            myResult = myResult & errMessage
                            errLevel = 2
                        End If
                    End If

                    ' Logs per failing disk, with that disk's message while Partition and
                    ' PercentageUsed still hold its values. errLevel is then reset for the next
                    ' disk.
                    If LoggingEnabled And errLevel > 0 Then Log2DB(errLevel, errMessage)
                    errLevel = 0
                    ' Reflects the whole run so far: once any disk has added an error, myResult is
                    ' no longer "OK" and the status stays 2.
                    If myResult = "OK" Then
                        myErrLevel = 0
                    Else
                        myErrLevel = 2
                    End If

                Next

            End If
            tmpResult = myResult
            ' Notification and run logging happen before LastTime and LastResult change, so they
            ' receive the previous run's state.
            If interactive = False Then
                If SMSNotifyEnable Then [Notify](myErrLevel, tmpResult, True)
                If NotifyEnabled Then [Notify](myErrLevel, tmpResult)
                If LoggingEnabled Then LogRunCheckDateTime(myErrLevel)
            End If

            LastTime = Now
            LastResult = myErrLevel

            ' These keys are what GetLastStatus, GetLastStatusDetails and GetLastCheckTime read.
            ' The time uses myDTFI to match Date.Parse.
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\GetLastStatus", myErrLevel)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\GetLastStatusDetails", tmpResult)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\GetLastCheckTime", Now.ToString(myDTFI))
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\DiskNames", myPartitions) 'NEW
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\countDisk", myCountPartitions) 'NEW
        Catch ex As Exception
            myErrLevel = 2
            tmpResult = "Error performing check"
            Log(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Validates in one pass and applies in a second. Nothing is assigned unless all eight
    ''' parameters exist and Simulate is False. Values are converted from text on assignment. In
    ''' Simulate mode errors go to a message box instead of the log.
    ''' </summary>
    Public Function Import(ByVal FileName As String, Optional ByVal Simulate As Boolean = False) As Boolean

        Try
            If _VerboseLogging = True Then Log("Starting Import")
            Dim myImportDoc As New XmlDocument
            ' Disables resolution of external resources such as DTDs while loading the file.
            myImportDoc.XmlResolver = Nothing
            myImportDoc.Load(FileName)
            Dim myResult As String
            Dim ErrorCondition As Boolean = False

            'Verify all values
            myResult = SearchParameter(myImportDoc, "CheckSeconds")
            If myResult = "**Error**" Then ErrorCondition = True

            myResult = SearchParameter(myImportDoc, "CheckEnabled")
            If myResult = "**Error**" Then ErrorCondition = True

            myResult = SearchParameter(myImportDoc, "LoggingEnabled")
            If myResult = "**Error**" Then ErrorCondition = True

            myResult = SearchParameter(myImportDoc, "NotifyEnabled")
            If myResult = "**Error**" Then ErrorCondition = True

            myResult = SearchParameter(myImportDoc, "SMSNotifyEnable")
            If myResult = "**Error**" Then ErrorCondition = True

            myResult = SearchParameter(myImportDoc, "Hostname")
            If myResult = "**Error**" Then ErrorCondition = True

            myResult = SearchParameter(myImportDoc, "CheckType")
            If myResult = "**Error**" Then ErrorCondition = True

            myResult = SearchParameter(myImportDoc, "CheckThreshold")
            If myResult = "**Error**" Then ErrorCondition = True

            ' With Simulate True, a fully valid file returns True without changing any setting.
            If Simulate = False And ErrorCondition = False Then
                'Import all values
                CheckSeconds = SearchParameter(myImportDoc, "CheckSeconds")
                CheckEnabled = SearchParameter(myImportDoc, "CheckEnabled")
                LoggingEnabled = SearchParameter(myImportDoc, "LoggingEnabled")
                NotifyEnabled = SearchParameter(myImportDoc, "NotifyEnabled")
                SMSNotifyEnable = SearchParameter(myImportDoc, "SMSNotifyEnable")
                Hostname = SearchParameter(myImportDoc, "Hostname")
                CheckType = SearchParameter(myImportDoc, "CheckType")
                CheckThreshold = SearchParameter(myImportDoc, "CheckThreshold")
            End If

            Return Not ErrorCondition
        Catch ex As Exception
            If Simulate = False Then
                Log(ex.ToString)
            Else
                MsgBox(ex.ToString)
            End If

        End Try
    End Function

    ''' <summary>
    ''' Builds an element named _Name whose children carry the same names Import searches for, so
    ''' the output can be imported again. The element is owned by a new document but not appended to
    ''' it. An exception shows a message box and returns Nothing.
    ''' </summary>
    Public Function [Export]() As XmlElement
        Try
            If _VerboseLogging = True Then Log("Starting Export")
            Dim myExportDoc As New XmlDocument
            Dim myPluginElement As XmlElement

            'creating config file with this plugin parameters
            myPluginElement = myExportDoc.CreateElement(_Name)
            'add common parameters
            CreateAppendElement(myPluginElement, "CheckSeconds", CheckSeconds)
            CreateAppendElement(myPluginElement, "CheckEnabled", CheckEnabled)
            CreateAppendElement(myPluginElement, "LoggingEnabled", LoggingEnabled)
            CreateAppendElement(myPluginElement, "NotifyEnabled", NotifyEnabled)
            CreateAppendElement(myPluginElement, "SMSNotifyEnable", SMSNotifyEnable)
            CreateAppendElement(myPluginElement, "Hostname", Hostname)
            'add additional parameters
            CreateAppendElement(myPluginElement, "CheckType", CheckType)
            CreateAppendElement(myPluginElement, "CheckThreshold", CheckThreshold)
            Return myPluginElement

        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

    End Function

    ''' <summary>
    ''' Each row is type then field name, describing the two extra fields Log2DB sends; an exception
    ''' is logged and Nothing is returned.
    ''' </summary>
    Public Function GetFieldsList() As String(,)
        Try
            'Return a string(,) containing the list of fields 
            'to display in the plugin management GUI when 
            'viewing logs
            Dim tmpFieldsList(1, 1) As String
            tmpFieldsList(0, 0) = "String255"
            tmpFieldsList(0, 1) = "Partition"

            tmpFieldsList(1, 0) = "Number"
            tmpFieldsList(1, 1) = "UsagePercentage"
            Return tmpFieldsList

        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Function

End Module
