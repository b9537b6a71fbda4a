' Watches the machine's installed software and reports when programs appear or disappear compared
' with a stored list. A host starts the cycle through TimerStart, which loads settings with
' ReadValues and arms CheckTimer; each tick runs TimerFire and then RunCheck. Settings and the
' program list live as registry values under this check's key, with one value per program under
' SWList. Results go back to the host by reflection into the entry assembly's ProcessNotification
' and Logging types under CallerNamespace, which must be set before any call that can reach Log.
' Import and Export move the same settings to and from an XML element named after _Name.
Imports System.IO
Imports System.Drawing
Imports Microsoft.Win32
Imports System.Collections
Imports System.Reflection
Imports System.Xml

Module Module1

#Region "Global Declarations"

    'Timer
    Friend CheckTimer As System.Threading.Timer

    'Namespace information
    Friend CallerNamespace As String

    'Generic for every check
    Friend LastTime As Date
    Friend LastResult As Integer

    'Misc
    Friend Hostname As String

#End Region

#Region "Plugin exposed variable, methods and properties"

    ''' <summary>
    ''' Must equal the manifest resource name inside the calling assembly, or CheckIcon gets no
    ''' stream.
    ''' </summary>
    Dim IconName As String = "HM_Plugin.InstalledSW.ico"

    ''' <summary>
    ''' One value serves as the registry subkey, the log prefix, and the XML element name that
    ''' Export writes and Import searches for.
    ''' </summary>
    Public _Name = "CheckInstalledSW"
    ''' <summary>
    ''' Latest change text, sent by Log2DB as a custom field. SWAction keeps its initial value in
    ''' this module.
    ''' </summary>
    Dim SWName As String = ""
    Dim SWAction As String = "Added"

    'Check Parameters stored on the xml file each object is separated using the word SWArray_ then a number referring to the array position
    Public SWArray() As String
    Public NumOfSW As Integer
    Public FilterMSPatch As Boolean = False
    Public AutoFix As Boolean = False

    ''' <summary>
    ''' Reads the icon from the calling assembly's resources. On any failure it logs and returns
    ''' Nothing.
    ''' </summary>
    Public Function CheckIcon() As Image
        Try
            Dim CheckStream As Stream = System.Reflection.Assembly.GetCallingAssembly().GetManifestResourceStream(IconName)
            Dim CheckBitMap As Bitmap = New Bitmap(CheckStream)
            Return CheckBitMap
        Catch ex As Exception
            Log(ex.ToString)
        End Try

    End Function

    ''' <summary>
    ''' Returns the status that RunCheck stored. A missing value gives 0. A value that CInt cannot
    ''' convert is logged, and the function falls through to the Integer default of 0.
    ''' </summary>
    Public Function GetLastStatus() As Integer
        Dim buffer As String
        Try
            If ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\GetLastStatus", buffer) = False Then
                Return 0 'Never checked
            End If
            Return CInt(buffer)
        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' The text is the MessageString saved by RunCheck. An exception is logged and returns Nothing.
    ''' </summary>
    Public Function GetLastStatusDetails() As String
        Dim buffer As String
        Try
            If ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\GetLastStatusDetails", buffer) = False Then
                Return "The result details is null, maybe the check has never been started..."
            End If
            Return buffer
        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Parses with myDTFI, the same format provider RunCheck uses when it writes the time, so both
    ''' sides must agree. A missing value returns the current time.
    ''' </summary>
    Public Function GetLastCheckTime() As DateTime
        Dim buffer As String
        Try
            If ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\GetLastCheckTime", buffer) = False Then
                Return Now
            End If
            Return DateTime.Parse(buffer, myDTFI)
        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Function

#End Region

    'Timer support

    '*** Global variable ***'

    Friend _VerboseLogging As Boolean
    Friend LoadedParameters As Boolean

    '*** Check Parameters ***
    Friend CheckSeconds As Integer
    Friend CheckEnabled As Boolean
    Friend LoggingEnabled As Boolean
    Friend SMSNotifyEnable As Boolean
    Friend NotifyEnabled As Boolean

    '*** Functions ***'

    Public Sub GetHostname()
        Try
            Hostname = Environment.MachineName.ToString
        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' A registry alias, when present, takes precedence over the machine name. No Try is needed
    ''' because ReadValue swallows its own errors.
    ''' </summary>
    Public Function GetHostnameAlias()

        Dim _hostname As String = ""

        If ReadValue("HKLM\SOFTWARE\PelveNia\HostName", _hostname) = False Then
            _hostname = Environment.MachineName.ToString
        End If

        Return _hostname

    End Function

    ''' <summary>
    ''' Shared by every write and parse of check times. Changing it makes stored times unreadable by
    ''' GetLastCheckTime.
    ''' </summary>
    Friend myDTFI As System.Globalization.DateTimeFormatInfo

    ''' <summary>
    ''' Calls the host's SMS or normal notification method. The target must be static because Invoke
    ''' gets a Nothing instance. It must also accept the seven arguments in this order, with the
    ''' previous result and time going in before RunCheck overwrites them.
    ''' </summary>
    Public Function Notify(ByVal Result As Integer, ByVal MessageString As String, Optional ByVal SMSNotify As Boolean = False)

        Try

            Dim LibArray() As System.Type = System.Reflection.Assembly.GetEntryAssembly().GetTypes()
            Dim binding_flags As BindingFlags = CType(24, BindingFlags)

            Dim pluginType As System.Type = System.Reflection.Assembly.GetEntryAssembly().GetType(CallerNamespace & ".ProcessNotification")
            Dim methodInfo As MethodInfo

            If SMSNotify Then
                methodInfo = pluginType.GetMethod("ProcessNotificationEngineSMS", binding_flags)
            Else
                methodInfo = pluginType.GetMethod("ProcessNotificationEngine", binding_flags)
            End If

            Dim t As Object = Nothing
            Dim args As Object = New Object

            ' Slot 6 is always False in this module.
            args = New [Object](6) {}
            args(0) = Hostname
            args(1) = _Name
            args(2) = Result
            args(3) = LastResult
            args(4) = LastTime
            args(5) = MessageString
            args(6) = False

            methodInfo.Invoke(t, args)

        Catch ex As Exception
            Log(ex.ToString)
        End Try

    End Function

    ''' <summary>
    ''' Filters by transition before logging. Example: LastResult 0 and Result 0 means nothing is
    ''' logged. LastResult 2 and Result 0 logs as 3, a recovery. A Result of 2 is always logged.
    ''' </summary>
    Public Function Log2DB(ByVal Result As Integer, ByVal MessageString As String)

        'Avoid to log if the state it's still OK
        If Result = 0 And (LastResult = 0 Or LastResult = 3) Then Exit Function
        'Avoid to log information if the state it's recovering
        If Result = 0 And (LastResult = 1 Or LastResult = 2) Then Result = 3

        Try
            Dim LibArray() As System.Type = System.Reflection.Assembly.GetEntryAssembly().GetTypes()
            Dim binding_flags As BindingFlags = CType(24, BindingFlags)

            Dim pluginType As System.Type = System.Reflection.Assembly.GetEntryAssembly().GetType(CallerNamespace & ".Logging")
            Dim methodInfo As MethodInfo = pluginType.GetMethod("Log2DB", binding_flags)
            Dim t As Object = Nothing
            Dim args As Object = New Object

            ' Each row holds a field name, its type, and its value. GetFieldsList describes the
            ' same two fields, but with type before name.
            Dim CustomField(,) As String = New String(1, 2) {}
            CustomField(0, 0) = "SWName"
            CustomField(0, 1) = "String255"

            CustomField(0, 2) = SWName

            CustomField(1, 0) = "SWAction"
            CustomField(1, 1) = "String255"

            CustomField(1, 2) = SWAction


            args = New [Object](4) {}
            args(0) = Hostname
            args(1) = _Name
            args(2) = Result
            args(3) = MessageString
            args(4) = CustomField

            methodInfo.Invoke(t, args)
        Catch ex As Exception
            Log(ex.ToString)
        End Try

    End Function

    ''' <summary>
    ''' Records the time of this run, formatted with myDTFI, through the host's Logging type.
    ''' </summary>
    Public Function LogRunCheckDateTime(ByVal Result As Integer)
        Try

            Dim LibArray() As System.Type = System.Reflection.Assembly.GetEntryAssembly().GetTypes()
            Dim binding_flags As BindingFlags = CType(24, BindingFlags)

            Dim pluginType As System.Type = System.Reflection.Assembly.GetEntryAssembly().GetType(CallerNamespace & ".Logging")
            Dim methodInfo As MethodInfo

            methodInfo = pluginType.GetMethod("LogRunCheckDateTime", binding_flags)

            Dim t As Object = Nothing
            Dim args As Object = New Object

            args = New [Object](3) {}
            args(0) = Hostname
            args(1) = _Name
            args(2) = Result
            args(3) = Now.ToString(myDTFI)

            methodInfo.Invoke(t, args)

        Catch ex As Exception
            Log(ex.ToString)
        End Try

    End Function

    ''' <summary>
    ''' Every other method reports errors through here. Log has no Try of its own, so a reflection
    ''' failure propagates to its caller, even from inside a Catch block.
    ''' </summary>
    Public Function Log(ByVal messagestring As String)

        Dim LibArray() As System.Type = System.Reflection.Assembly.GetEntryAssembly().GetTypes()
        Dim binding_flags As BindingFlags = CType(24, BindingFlags)

        Dim pluginType As System.Type = System.Reflection.Assembly.GetEntryAssembly().GetType(CallerNamespace & ".Logging")
        Dim methodInfo As MethodInfo

        methodInfo = pluginType.GetMethod("TextFileLogging", binding_flags)

        Dim t As Object = Nothing
        Dim args As Object = New Object

        args = New [Object](0) {}
        args(0) = "[" & _Name & "] " & messagestring

        methodInfo.Invoke(t, args)

    End Function

    ''' <summary>
    ''' Reloads settings on every start. Both the first delay and the period are CheckSeconds in
    ''' milliseconds; 3600 gives 3,600,000 ms, so the first run comes after an hour and then every
    ''' hour. When disabled, the timer is left as it was.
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
        ' -1 for both arguments is Timeout.Infinite, which halts further callbacks.
        CheckTimer.Change(-1, -1)
    End Sub

    ''' <summary>
    ''' The timer's state object is ignored; each tick simply runs a non-interactive check.
    ''' </summary>
    Public Sub TimerFire(ByVal udtObject As Object)
        If _VerboseLogging = True Then Log("Run Check")
        RunCheck()
    End Sub

    '*** Registry Section ***
    Public Function ReadValue(ByVal KeyName As String, ByRef KeyValue As String) As Boolean
        Dim WSHShell As Object
        Dim ReadResult As Boolean = False

        Try
            WSHShell = CreateObject("Wscript.Shell")
            KeyValue = WSHShell.RegRead(KeyName)
            ReadResult = True
        Catch
            'do nothing
        End Try

        Return ReadResult

    End Function
    ''' <summary>
    ''' Always writes REG_SZ, so Integer and Boolean arguments are stored as text such as "3600" or
    ''' "True". ReadValue later converts them back.
    ''' </summary>
    Public Function WriteStringValue(ByVal KeyName As String, ByVal KeyValue As String) As Boolean

        Dim WSHShell As Object
        WriteStringValue = True

        Try
            WSHShell = CreateObject("Wscript.Shell")
            WSHShell.RegWrite(KeyName, KeyValue, "REG_SZ")
        Catch ex As Exception
            WriteStringValue = False
            Log("Failed to Write registry value: " & KeyName)
        End Try

    End Function
    ''' <summary>
    ''' Counts the values of a key relative to HKLM, not its subkeys. A missing key makes mKey
    ''' Nothing, and the resulting exception yields 0.
    ''' </summary>
    Public Function CountSubKey(ByVal KeyName As String) As Integer
        Dim Buffer As Integer = 0

        Try
            Dim mKey As RegistryKey
            mKey = Registry.LocalMachine.OpenSubKey(KeyName, False)
            Buffer = mKey.ValueCount
        Catch
            Buffer = 0 'Return 0 if the key is not present
        End Try

        Return Buffer

    End Function
    ''' <summary>
    ''' Returns True when the key is already absent, which the AutoFix path in RunCheck relies on.
    ''' DeleteSubKey fails, and this returns False, if the key has subkeys.
    ''' </summary>
    Public Function DeleteKey(ByVal KeyName As String) As Boolean
        DeleteKey = True
        If ExistKey(KeyName) = True Then
            Try

                Registry.LocalMachine.DeleteSubKey(KeyName)

            Catch ex As Exception
                DeleteKey = False
            End Try
        End If

    End Function
    ''' <summary>
    ''' OpenSubKey returns Nothing for a missing key, and that case is checked before any exception.
    ''' </summary>
    Public Function ExistKey(ByVal KeyName As String) As Boolean

        ExistKey = True

        Try
            Dim mKey As RegistryKey
            mKey = Registry.LocalMachine.OpenSubKey(KeyName, False)
            If (mKey Is Nothing) Then
                ExistKey = False
            End If
        Catch ex As Exception
            ExistKey = False
        End Try

    End Function

    ''' <summary>
    ''' Opens the parent key writable and removes one child. A missing parent or child ends in the
    ''' Catch and returns False; WriteValues ignores the result.
    ''' </summary>
    Public Function DeleteKey(ByVal KeyPath As String, ByVal KeyName As String) As Boolean

        DeleteKey = True
        Try

            Dim mKey As RegistryKey

            mKey = Registry.LocalMachine.OpenSubKey(KeyPath, True)
            mKey.DeleteSubKey(KeyName)

        Catch ex As Exception
            DeleteKey = False
        End Try

    End Function

    '*** CheckConfiguration (XML) ***
    Private Function SearchParameter(ByVal Doc As Xml.XmlDocument, ByVal ParameterName As String) As String

        Try

            Dim myNode As XmlNode = Doc.SelectSingleNode("//" & _Name & "/" & ParameterName)
            Return myNode.InnerText

        Catch ex As Exception
            If _VerboseLogging Then Log("Error importing parameter:" & ParameterName)
            Return "**Error**"
        End Try

    End Function

    ''' <summary>
    ''' Joins every match with ";" and then splits. Example: nodes "A" and "B" give "A;B;", then
    ''' "A;B", then {"A","B"}. Text that contains ";" splits further. No matches return an empty
    ''' array; an exception returns Nothing.
    ''' </summary>
    Private Function SearchParameterArray(ByVal Doc As Xml.XmlDocument, ByVal ParameterName As String) As String()

        Try
            Dim myNode As XmlNode
            Dim myNodeList As XmlNodeList

            Dim myString As String = ""

            myNodeList = Doc.SelectNodes("//" & _Name & "/" & ParameterName)

            For Each myNode In myNodeList
                myString = myString + myNode.InnerText + ";"
            Next

            If myString <> "" Then
                myString = myString.Remove(myString.Length - 1, 1)
                Return myString.Split(";")
            Else
                Return Array.CreateInstance(GetType(String), 0)
            End If

        Catch ex As Exception
            If _VerboseLogging Then Log("Error importing parameter:" & ParameterName)
        End Try

    End Function

    ''' <summary>
    ''' Export passes Integer and Boolean values, which arrive here converted to strings. A Nothing
    ''' text leaves the element empty.
    ''' </summary>
    Public Function CreateAppendElement(ByVal parentNode As XmlNode, ByVal name As String, Optional ByVal innerText As String = Nothing) As XmlElement
        Dim e As XmlElement = parentNode.OwnerDocument.CreateElement(name)

        If Not innerText Is Nothing Then
            e.InnerText = innerText
        End If

        parentNode.AppendChild(e)

        Return e
    End Function

    ''' <summary>
    ''' Each missing value gets a default and clears ParameterStatus. One miss then rewrites every
    ''' setting through WriteValues, so the registry ends up complete.
    ''' </summary>
    Public Sub ReadValues()
        Try
            Dim ParameterStatus As Boolean = True

            If _VerboseLogging Then Log("Reading Values")

            If ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\CheckSeconds", CheckSeconds) = False Then
                'Set default check interval
                CheckSeconds = 3600
                ParameterStatus = False
            End If

            If ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\CheckEnabled", CheckEnabled) = False Then
                'Disable the check
                CheckEnabled = False
                ParameterStatus = False
            End If

            If ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\LoggingEnabled", LoggingEnabled) = False Then
                'Disable logging
                LoggingEnabled = False
                ParameterStatus = False
            End If

            If ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\NotifyEnabled", NotifyEnabled) = False Then
                'Disable notify
                NotifyEnabled = False
                ParameterStatus = False
            End If

            If ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\SMSNotifyEnable", SMSNotifyEnable) = False Then
                'Disable SMSNotify
                SMSNotifyEnable = False
                ParameterStatus = False
            End If

            ' A missing Hostname falls back to the machine name through GetHostname.
            If ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\Hostname", Hostname) = False Then
                GetHostname()
                ParameterStatus = False
            End If

            ' SWList holds one value per program; its name is the program and its data is "1", as
            ' WriteValues writes it.
            NumOfSW = CountSubKey("SOFTWARE\PelveNia\Check\" & _Name & "\SWList")

            If _VerboseLogging Then Log("NumOfSW = " & NumOfSW)
            SWArray = Nothing
            Dim num As Integer = 0
            If NumOfSW > 0 Then
                Dim mKey As RegistryKey
                mKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\PelveNia\Check\" & _Name & "\SWList", False)
                ' Grows SWArray by one slot per value name. Three names leave num = 3 and NumOfSW
                ' = 2.
                For Each SubKey As String In mKey.GetValueNames
                    If _VerboseLogging Then Log("SubKey.ToString = " & SubKey.ToString)
                    If SWArray Is Nothing Then
                        ReDim SWArray(0)
                    Else
                        ReDim Preserve SWArray(SWArray.Length)
                    End If
                    SWArray(SWArray.Length - 1) = SubKey.ToString
                    num = num + 1
                Next
                NumOfSW = num - 1
            Else
                ' With no stored list, the current software becomes the baseline. FilterMSPatch is
                ' read only afterwards, so GetSWList here uses the value the field already holds.
                If NumOfSW = 0 Then GetSWList()
            End If

            If ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\FilterMSPatch", FilterMSPatch) = False Then
                'Set Default
                FilterMSPatch = False
                ParameterStatus = False
            End If

            If ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\AutoFix", AutoFix) = False Then
                'Set Default
                AutoFix = False
                ParameterStatus = False
            End If


            'If there is a problem reading old value set all parameters to the default values and save the configuration
            If ParameterStatus = False Then
                If _VerboseLogging Then Log("Some parameters weren't readed correctly, I set it to the default values and saved")
                WriteValues()
            End If

            LoadedParameters = True

        Catch ex As Exception
            Log(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Replaces SWArray with the current installed list and skips Nothing items. An empty list
    ''' leaves SWArray Nothing and NumOfSW at -1.
    ''' </summary>
    Public Sub GetSWList()

        Try
            Dim wbemObject As Object
            NumOfSW = 0

            Dim mySw As SoftwareMeteringCLS = New SoftwareMeteringCLS

            'Check for configuration parameters
            mySw.FilterMicrosoftpatch = FilterMSPatch

            Dim SWCollction As Object = mySw.getList(Hostname)
            mySw = Nothing

            SWArray = Nothing

            For Each wbemObject In SWCollction

                If Not IsNothing(wbemObject) = True Then
                    If SWArray Is Nothing Then
                        ReDim SWArray(0)
                    Else
                        ReDim Preserve SWArray(SWArray.Length)
                    End If
                    SWArray(SWArray.Length - 1) = wbemObject.ToString.Trim
                    NumOfSW = NumOfSW + 1
                End If
            Next
            NumOfSW = NumOfSW - 1

        Catch ex As Exception
            Log(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds SWList from scratch: it deletes the key, then writes one value per entry, which
    ''' relies on NumOfSW being SWArray's last index. With NumOfSW -1 the loop does not run.
    ''' </summary>
    Public Sub WriteValues()
        Try
            If _VerboseLogging Then Log("Writing Values")
            'Write all parameters
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\CheckSeconds", CheckSeconds)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\CheckEnabled", CheckEnabled)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\LoggingEnabled", LoggingEnabled)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\NotifyEnabled", NotifyEnabled)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\SMSNotifyEnable", SMSNotifyEnable)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\Hostname", Hostname)

            DeleteKey("SOFTWARE\PelveNia\Check\" & _Name, "SWList")

            Dim index As Integer
            For index = 0 To NumOfSW
                WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\SWList\" & SWArray(index), "1")
            Next

            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\FilterMSPatch", FilterMSPatch)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\AutoFix", AutoFix)
        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Sub

    '*** Core check code ***
    Public Sub RunCheck(Optional ByVal interactive As Boolean = False)
        Dim Result As Integer
        Dim MessageString As String, SubMessage As String = Nothing
        Dim num As Integer, SubMessageUninst As String
        Dim numUninst As Integer

        Try
            If _VerboseLogging = True Then Log("Starting check.")
            If _VerboseLogging = True Then Log("Checking for Newly installed Software")

            num = 0
            NumOfSW = 0

            Dim mySw As SoftwareMeteringCLS = New SoftwareMeteringCLS

            'Check for configuration parameters
            mySw.FilterMicrosoftpatch = FilterMSPatch

            Dim SWCollction As Object = mySw.getList(Hostname)
            mySw = Nothing

            Dim wbemObject As Object
            For Each wbemObject In SWCollction
                If Not IsNothing(wbemObject) = True Then

                    If _VerboseLogging Then Log("wbemObject.caption = " & wbemObject.ToString.Trim)

                    ' SubMessage keeps only the latest new program. Example: new A then B leaves "
                    ' B".
                    If Array.IndexOf(SWArray, wbemObject.ToString.Trim) < 0 Then
                        num = num + 1
                        SubMessage = " " & wbemObject.ToString.Trim
                        SWName = SubMessage

                        If _VerboseLogging Then Log("Found New SW Installed: -->" & wbemObject.ToString.Trim & "<--")
                        If LoggingEnabled Then Log2DB(2, "Installed " & SWName)
                    End If
                    If _VerboseLogging Then Log("num = " & num)
                End If
            Next

            SubMessageUninst = ""
            numUninst = 0

            If _VerboseLogging Then Log("Checking for  Uninstalled Software.")

            Dim sw As Object
            For Each sw In SWArray
                If Not IsNothing(sw) = True Then

                    If _VerboseLogging Then Log("Software Name = " & sw.ToString.Trim)

                    'This check uninstall
                    If Array.IndexOf(SWCollction, sw.ToString.Trim) < 0 Then

                        numUninst = numUninst + 1
                        ' This message accumulates. Uninstalled X then Y gives " X Y", and each
                        ' Log2DB call sends the list so far.
                        SubMessageUninst = SubMessageUninst & " " & sw.ToString.Trim
                        SWName = SubMessageUninst

                        If _VerboseLogging Then Log("Found New UnInstalled Software: -->" & sw.ToString.Trim & "<--")
                        If LoggingEnabled Then Log2DB(2, "UnInstalled " & SWName)

                    End If

                    If _VerboseLogging Then Log("num = " & numUninst)
                End If
            Next
            'Check if AutoFix it's enabled and if it's needed
            If AutoFix And (num > 0 Or numUninst > 0) Then

                'reload the list (remove uninstalled and/or add the newinstalled)
                ' Single backslashes: Mono's registry takes "\\" for another key than the SWList that
                ' ReadValues and WriteValues use, so the old list stayed.
                If DeleteKey("SOFTWARE\PelveNia\Check\CheckInstalledSW\SWList") Then
                    SWArray = Nothing
                    ' The last slot, which listInstalledProgs always leaves Nothing, is not copied:
                    ' WriteValues would store it as an unnamed program, "uninstalled" after a restart.
                    ReDim SWArray(SWCollction.Length - 2)
                    Array.Copy(SWCollction, SWArray, SWCollction.Length - 1)

                    ' Example: a collection of length 5 gives SWArray(0..3) and NumOfSW 3, which
                    ' is what WriteValues loops up to.
                    NumOfSW = SWArray.Length - 1

                    'Save the new values
                    WriteValues()

                End If

            End If

            ' Any change gives 2, and changes in both directions produce a two-line message. No
            ' change gives 0 with "OK".
            If num > 0 And numUninst > 0 Then
                Result = 2
                MessageString = "Critical !  Found New SW Installed:" & SubMessage & "."
                MessageString = MessageString & vbCrLf & "Critical !  Found SW UnInstalled:" & SubMessageUninst & "."
            Else : If num > 0 Then
                    Result = 2
                    MessageString = "Critical !  Found New SW Installed:" & SubMessage & "."
                Else

                    If numUninst > 0 Then
                        Result = 2
                        MessageString = "Critical !  Found SW UnInstalled:" & SubMessageUninst & "."
                    Else
                        Result = 0
                        MessageString = "OK"
                    End If
                End If
            End If

            'Send Notification
            If interactive = False Then
                If SMSNotifyEnable = True Then Notify(Result, MessageString, SMSNotify:=True)
                If NotifyEnabled = True Then Notify(Result, MessageString)

                'Log only if results in a error or recovery
                If LoggingEnabled And Result = 0 And (LastResult = 1 Or LastResult = 2) Then Log2DB(Result, MessageString)

                'Log execution in DB
                If LoggingEnabled Then LogRunCheckDateTime(Result)

                'End logging

            End If

            ' Updated only after notifications, so Notify and Log2DB above still see the previous
            ' outcome.
            LastTime = Now
            LastResult = Result

            ' These three values are what GetLastStatus, GetLastStatusDetails and GetLastCheckTime
            ' read back.
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\GetLastStatus", Result)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\GetLastStatusDetails", MessageString)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\GetLastCheckTime", Now.ToString(myDTFI))

        Catch ex As Exception
            ' On failure, LastResult and the stored status keep their previous values.
            Result = 2
            MessageString = "Error performing check"
            Log(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Runs in two phases. It first checks that every parameter exists, and Simulate stops there.
    ''' Only then does it assign the fields; nothing is written to the registry here. It returns
    ''' True only when every lookup succeeded, and an exception returns the Boolean default False.
    ''' </summary>
    Public Function Import(ByVal FileName As String, Optional ByVal Simulate As Boolean = False) As Boolean

        Try
            If _VerboseLogging Then Log("Starting Import")

            Dim XmlFromFile As XmlDocument = New XmlDocument()
            XmlFromFile.Load(FileName)
            Dim ParameterError As Boolean = False
            Dim ImportString As String

            'Read all the parameters
            ImportString = SearchParameter(XmlFromFile, "CheckSeconds")
            If ImportString = "**Error**" Then ParameterError = True

            ImportString = SearchParameter(XmlFromFile, "CheckEnabled")
            If ImportString = "**Error**" Then ParameterError = True

            ImportString = SearchParameter(XmlFromFile, "NotifyEnabled")
            If ImportString = "**Error**" Then ParameterError = True

            ImportString = SearchParameter(XmlFromFile, "SMSNotifyEnable")
            If ImportString = "**Error**" Then ParameterError = True

            ImportString = SearchParameter(XmlFromFile, "LoggingEnabled")
            If ImportString = "**Error**" Then ParameterError = True

            ImportString = SearchParameter(XmlFromFile, "Hostname")
            If ImportString = "**Error**" Then ParameterError = True

            Dim index As Integer

            ImportString = SearchParameter(XmlFromFile, "NumOfSW")
            If ImportString = "**Error**" Then
                ParameterError = True
            Else
                ' The string converts implicitly to Integer. If NumOfSW is missing, index stays 0
                ' and only SWArray_0 is checked.
                index = ImportString
            End If

            While index >= 0
                ImportString = SearchParameter(XmlFromFile, "SWArray_" & index)
                If ImportString = "**Error**" Then ParameterError = True
                index = index - 1
            End While

            ImportString = SearchParameter(XmlFromFile, "FilterMSPatch")
            If ImportString = "**Error**" Then ParameterError = True

            ImportString = SearchParameter(XmlFromFile, "AutoFix")
            If ImportString = "**Error**" Then ParameterError = True

            'Save imported parameters
            If Simulate = False And ParameterError = False Then
                CheckSeconds = SearchParameter(XmlFromFile, "CheckSeconds")
                CheckEnabled = SearchParameter(XmlFromFile, "CheckEnabled")
                LoggingEnabled = SearchParameter(XmlFromFile, "LoggingEnabled")
                NotifyEnabled = SearchParameter(XmlFromFile, "NotifyEnabled")
                SMSNotifyEnable = SearchParameter(XmlFromFile, "SMSNotifyEnable")
                Hostname = SearchParameter(XmlFromFile, "Hostname")
                SWArray = Nothing
                NumOfSW = SearchParameter(XmlFromFile, "NumOfSW")

                ' Reads from the highest index down, so SWArray(0) receives SWArray_N. Example:
                ' NumOfSW 2 yields {SWArray_2, SWArray_1, SWArray_0}.
                index = NumOfSW
                While index >= 0
                    If SWArray Is Nothing Then
                        ReDim SWArray(0)
                    Else
                        ReDim Preserve SWArray(SWArray.Length)
                    End If
                    SWArray(SWArray.Length - 1) = SearchParameter(XmlFromFile, "SWArray_" & index)
                    index = index - 1
                End While

                FilterMSPatch = SearchParameter(XmlFromFile, "FilterMSPatch")
                AutoFix = SearchParameter(XmlFromFile, "AutoFix")

            End If

            Return Not ParameterError

        Catch ex As Exception
            If Simulate = False Then
                Log(ex.ToString)
            Else : MsgBox(ex.ToString)
            End If
        End Try

    End Function

    ''' <summary>
    ''' Builds an element owned by a new XmlDocument but never appended to it; a caller importing it
    ''' into another document must import the node. Import looks elements up by name, so NumOfSW
    ''' following the SWArray_ entries does not matter. On failure it shows a message box and
    ''' returns Nothing.
    ''' </summary>
    Public Function [Export]() As XmlElement

        Try
            If _VerboseLogging Then Log("Starting Export")

            Dim DocM As XmlDocument = New XmlDocument()
            Dim AnalyzeElem As XmlElement = DocM.CreateElement(_Name)

            CreateAppendElement(AnalyzeElem, "CheckSeconds", CheckSeconds)
            CreateAppendElement(AnalyzeElem, "CheckEnabled", CheckEnabled)
            CreateAppendElement(AnalyzeElem, "LoggingEnabled", LoggingEnabled)
            CreateAppendElement(AnalyzeElem, "NotifyEnabled", NotifyEnabled)
            CreateAppendElement(AnalyzeElem, "SMSNotifyEnable", SMSNotifyEnable)
            CreateAppendElement(AnalyzeElem, "Hostname", Hostname)

            If SWArray Is Nothing = False Then
                ' Create one XMLElement For Each array item
                Dim index As Integer
                For index = 0 To NumOfSW
                    CreateAppendElement(AnalyzeElem, "SWArray_" & index, SWArray(index))
                Next
            End If

            CreateAppendElement(AnalyzeElem, "NumOfSW", NumOfSW)
            CreateAppendElement(AnalyzeElem, "FilterMSPatch", FilterMSPatch)
            CreateAppendElement(AnalyzeElem, "AutoFix", AutoFix)

            Return AnalyzeElem

        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

    End Function
    ''' <summary>
    ''' Describes the two custom fields that Log2DB sends, as type-then-name pairs.
    ''' </summary>
    Public Function GetFieldsList() As String(,)

        Try
            Dim Buffer As String(,) = New String(1, 1) {}

            Buffer(0, 0) = "String255"
            Buffer(0, 1) = "SWName"

            Buffer(1, 0) = "String255"
            Buffer(1, 1) = "SWAction"

            Return Buffer

        Catch ex As Exception
            Log(ex.ToString)
        End Try

    End Function

End Module
