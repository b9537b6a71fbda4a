' Implements a folder-change monitoring plugin. Its settings live as values under the plugin's
' HKLM registry key and can be exported to or imported from XML. Each run creates one
' FileSystemWatcher per configured folder, and every watcher event passes through
' SubmitCheckFileSystem, which matches the name against the configured patterns and, on a match,
' notifies, logs and stores the last status back in the registry. Notification and logging call
' public static methods of types in the host's entry assembly through reflection, so
' CallerNamespace must be set before any of them run. ReadValues must run before a check so that
' the folder, pattern and flag fields are filled; TimerStart does this before arming CheckTimer.
Imports Microsoft.Win32
Imports System.Xml
Imports System.Threading
Imports System.Reflection
Imports System.Globalization
Imports System.IO
Imports System.Text.RegularExpressions

Module Module1
#Region "Variables"
    ''' <summary>
    ''' Timer that drives RunCheck through TimerFire. It must already be assigned before TimerStart
    ''' or TimerStop call Change on it.
    ''' </summary>
    Friend CheckTimer As System.Threading.Timer
    ''' <summary>
    ''' Namespace prefix of the host's types, such as CallerNamespace &amp; ".Logging" and
    ''' CallerNamespace &amp; ".ProcessNotification". All reflection calls resolve their type from
    ''' it, so an empty or wrong value makes every notify and log call fail.
    ''' </summary>
    Friend CallerNamespace As String
    ''' <summary>
    ''' Time of the previous reported match. Notify passes it before SubmitCheckFileSystem
    ''' overwrites it, so the host receives the earlier time.
    ''' </summary>
    Friend LastTime As Date
    ''' <summary>
    ''' Result of the previous reported match. Log2DB uses it to decide whether a result of 0 is
    ''' skipped or rewritten to 3, and Notify passes it alongside the new result.
    ''' </summary>
    Friend LastResult As Integer
    Friend Hostname As String
    Friend _VerboseLogging As Boolean
    Friend LoadedParameters As Boolean
    Friend CheckSeconds As Integer
    Friend CheckEnabled As Boolean
    Friend LoggingEnabled As Boolean
    Friend NotifyEnabled As Boolean
    Friend SMSNotifyEnable As Boolean
    ''' <summary>
    ''' Format provider shared by the writer and the parser of GetLastCheckTime, so the stored text
    ''' must be produced and read with the same instance settings.
    ''' </summary>
    Friend myDTFI As DateTimeFormatInfo
    ''' <summary>
    ''' Change-kind switches. Each one read as True adds its NotifyFilters flag to every watcher in
    ''' InitCheckFileSystem.
    ''' </summary>
    Public FileCheckAttributes As Boolean
    Public FileCheckCreationTime As Boolean
    Public FileCheckDirectoryName As Boolean
    Public FileCheckFileName As Boolean
    Public FileCheckLastAccess As Boolean
    Public FileCheckLastWrite As Boolean
    Public FileCheckSecurity As Boolean
    Public FileCheckSize As Boolean
    Public FileCheckIncludeSubdirectories As Boolean
    ''' <summary>
    ''' Watchers created by the last InitCheckFileSystem call, kept here so the next call can
    ''' dispose them.
    ''' </summary>
    Public FileSystemWatchersArray() As FileSystemWatcher
    Private IconName As String = "HM_Plugin.folderchanges.ico"
    ''' <summary>
    ''' Name of the check. It is used as the registry subkey, as the XML root element name, as the
    ''' log prefix and as the name passed to the host.
    ''' </summary>
    Public _Name = "CheckFolderChanges"
    ''' <summary>
    ''' Starts as an empty array, so Length is 0 and the loops in WriteValues, Export and
    ''' InitCheckFileSystem run no iterations before any configuration is read.
    ''' </summary>
    Public FoldersArray(-1) As String
    Public FilePatternsArray(-1) As String
    ''' <summary>
    ''' Description and path of the latest matching event. SubmitCheckFileSystem sets both before
    ''' calling Log2DB, which copies them into the database field list, so that order must be kept.
    ''' </summary>
    Private ChangeTypeString As String = ""
    Private PathString As String = ""
#End Region

#Region "Check Plugin"

    ''' <summary>
    ''' Loads the embedded icon by its manifest resource name from the assembly that calls this
    ''' method. On any failure the error is logged and the function returns Nothing.
    ''' </summary>
    Public Function CheckIcon() As System.Drawing.Image
        Try
            Dim Icon As System.Drawing.Bitmap
            Dim bmpStream As System.IO.Stream
            bmpStream = System.Reflection.Assembly.GetCallingAssembly().GetManifestResourceStream(IconName)
            Icon = New System.Drawing.Bitmap(bmpStream)
            Return Icon
        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Returns the status last stored by SubmitCheckFileSystem, converted with CInt, or 0 when the
    ''' value is absent. A stored text that does not convert is logged and yields the default
    ''' Integer 0.
    ''' </summary>
    Public Function GetLastStatus() As Integer
        Try
            Dim keyvalue As String
            If ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\GetLastStatus", keyvalue) = False Then
                Return 0
            End If
            GetLastStatus = CInt(keyvalue)
        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Returns the message text stored with the last reported match, or a fixed explanatory text
    ''' when the value cannot be read.
    ''' </summary>
    Public Function GetLastStatusDetails() As String
        Try
            Dim keyvalue As String
            If ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\GetLastStatusDetails", keyvalue) = False Then
                Return "The result details is null, maybe the check has never been started..."
            End If
            GetLastStatusDetails = keyvalue
        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Parses the time stored by SubmitCheckFileSystem with the same myDTFI used to write it. When
    ''' no time is stored it returns the current time, so callers cannot tell an absent value from a
    ''' fresh one.
    ''' </summary>
    Public Function GetLastCheckTime() As Date
        Try
            Dim keyvalue As String
            If ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\GetLastCheckTime", keyvalue) = False Then
                Return Now
            End If
            Return Date.Parse(keyvalue, myDTFI)
        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Function
#End Region

#Region "Read & Write Parameters"


    ''' <summary>
    ''' Sets the shared Hostname from the machine name. ReadValues uses it as the fallback when the
    ''' registry holds no Hostname value.
    ''' </summary>
    Public Sub GetHostname()
        Try
            Hostname = Environment.MachineName.ToString
        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Reads a machine-wide alias from a key outside the plugin's own subkey and falls back to the
    ''' machine name when it is missing.
    ''' </summary>
    Public Function GetHostnameAlias()
        Dim GetKeyValue As String = ""
        If ReadValue("HKLM\SOFTWARE\PelveNia\HostName", GetKeyValue) = False Then
            GetKeyValue = Environment.MachineName.ToString
        End If
        Return GetKeyValue
    End Function

    ''' <summary>
    ''' Calls the host's static ProcessNotificationEngineSMS or ProcessNotificationEngine method,
    ''' depending on SMSNotify, with seven arguments in this order: hostname, check name, new
    ''' result, previous result, previous time, message and False. The host method's parameter list
    ''' must match this order and count. Any failure is only logged.
    ''' </summary>
    Public Function Notify(ByVal Result As Integer, ByVal MessageString As String, Optional ByVal SMSNotify As Boolean = False)
        Try
            Dim types() As Type = System.Reflection.Assembly.GetEntryAssembly().GetTypes()
            Dim flags As BindingFlags = BindingFlags.Public Or _
            BindingFlags.Static
            Dim theType As Type = System.Reflection.Assembly.GetEntryAssembly().GetType(CallerNamespace & ".ProcessNotification")
            Dim myMethodDefault As MethodInfo
            If SMSNotify = True Then
                myMethodDefault = theType.GetMethod("ProcessNotificationEngineSMS", flags)
            Else
                myMethodDefault = theType.GetMethod("ProcessNotificationEngine", flags)
            End If
            Dim objType As Object = Nothing
            Dim objParameters As Object = New Object
            objParameters = New Object(6) {}
            objParameters(0) = Hostname
            objParameters(1) = _Name
            objParameters(2) = Result
            objParameters(3) = LastResult
            objParameters(4) = LastTime
            objParameters(5) = MessageString
            objParameters(6) = False

            myMethodDefault.Invoke(objType, objParameters)
        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Function

    Public Function Log2DB(ByVal Result As Integer, ByVal MessageString As String)
        Try
            ' Filters by transition. Example: Result 0 with LastResult 0 or 3 returns without
            ' logging anything. Result 0 after LastResult 1 or 2 is logged as 3. Any other result
            ' is logged unchanged.
            If (Result = 0) And (LastResult = 0 Or LastResult = 3) Then
                Exit Function
            ElseIf (Result = 0) And (LastResult = 1 Or LastResult = 2) Then
                Result = 3
            End If

            Dim types() As Type = System.Reflection.Assembly.GetEntryAssembly().GetTypes()
            Dim flags As BindingFlags = BindingFlags.Public Or _
            BindingFlags.Static
            Dim theType As Type = System.Reflection.Assembly.GetEntryAssembly().GetType(CallerNamespace & ".Logging")
            Dim myMethodDefault As MethodInfo = theType.GetMethod("Log2DB", flags)
            Dim objType As Object = Nothing
            ' Two rows of name, type tag and value, so the host can store the path and change type
            ' as extra columns. The values come from the shared PathString and ChangeTypeString.
            Dim objFieldsList(1, 2) As String
            objFieldsList(0, 0) = "PathString"
            objFieldsList(0, 1) = "String255"
            objFieldsList(0, 2) = PathString
            objFieldsList(1, 0) = "ChangeTypeString"
            objFieldsList(1, 1) = "String255"
            objFieldsList(1, 2) = ChangeTypeString
            Dim objParameters As Object = New Object
            ' Five arguments for the host's Logging.Log2DB: hostname, check name, possibly
            ' rewritten result, message and the field table.
            objParameters = New Object(4) {}
            objParameters(0) = Hostname
            objParameters(1) = _Name
            objParameters(2) = Result
            objParameters(3) = MessageString
            objParameters(4) = objFieldsList

            myMethodDefault.Invoke(objType, objParameters)
        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Records the run time through the host's Logging.LogRunCheckDateTime. The time is formatted
    ''' with myDTFI, the same as the registry copy.
    ''' </summary>
    Public Function LogRunCheckDateTime(ByVal Result As Integer)
        Try
            Dim types() As Type = System.Reflection.Assembly.GetEntryAssembly().GetTypes()
            Dim flags As BindingFlags = BindingFlags.Public Or _
            BindingFlags.Static
            Dim theType As Type = System.Reflection.Assembly.GetEntryAssembly().GetType(CallerNamespace & ".Logging")
            Dim myMethodDefault As MethodInfo = theType.GetMethod("LogRunCheckDateTime", flags)
            Dim objType As Object = Nothing
            Dim objParameters As Object = New Object
            objParameters = New Object(3) {}
            objParameters(0) = Hostname
            objParameters(1) = _Name
            objParameters(2) = Result
            objParameters(3) = Now.ToString(myDTFI)
            myMethodDefault.Invoke(objType, objParameters)
        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Writes one line through the host's Logging.TextFileLogging, prefixed with "[" &amp; _Name
    ''' &amp; "] ". This method has no Try, so a failure here propagates to the caller, including
    ''' callers inside Catch blocks.
    ''' </summary>
    Public Function Log(ByVal messagestring As String)
        Dim types() As Type = System.Reflection.Assembly.GetEntryAssembly().GetTypes()
        Dim flags As BindingFlags = BindingFlags.Public Or _
        BindingFlags.Static
        Dim theType As Type = System.Reflection.Assembly.GetEntryAssembly().GetType(CallerNamespace & ".Logging")
        Dim myMethodDefault As MethodInfo = theType.GetMethod("TextFileLogging", flags)
        Dim objType As Object = Nothing
        Dim objParameters As Object = New Object
        objParameters = New Object(0) {}
        objParameters(0) = "[" & _Name & "] " & messagestring
        myMethodDefault.Invoke(objType, objParameters)
    End Function

    ''' <summary>
    ''' Reloads all settings before arming the timer. Example: CheckSeconds 60 gives a first fire
    ''' after 60000 ms and then one every 60000 ms. When CheckEnabled is False the timer is left as
    ''' it was.
    ''' </summary>
    Public Sub TimerStart()
        Try
            ReadValues()
            If CheckEnabled = True Then CheckTimer.Change(CheckSeconds * 1000, CheckSeconds * 1000)
        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Sub

    Public Sub TimerStop()
        ' Passing -1 for both the due time and the period, which is Timeout.Infinite, stops
        ' further callbacks without disposing the timer.
        CheckTimer.Change(-1, -1)
    End Sub

    ''' <summary>
    ''' Timer callback; its single Object parameter matches TimerCallback. Each fire runs RunCheck,
    ''' which rebuilds every watcher.
    ''' </summary>
    Public Sub TimerFire(ByVal udtObject As Object)
        If _VerboseLogging = True Then
            Log("Run Check")
        End If
        RunCheck()
    End Sub

    ''' <summary>
    ''' Reads any registry value through the late-bound WScript.Shell RegRead, which takes full
    ''' paths beginning with "HKLM\". The result is True only if the read succeeds. Callers pass
    ''' Boolean fields ByRef, so the text read is converted back into the field on return and must
    ''' be convertible to Boolean, as the "True"/"False" text written by WriteValues is.
    ''' </summary>
    Public Function ReadValue(ByVal KeyName As String, ByRef KeyValue As String) As Boolean
        Dim WSH As Object, errval As Boolean
        errval = False
        Try
            WSH = CreateObject("Wscript.Shell")
            KeyValue = WSH.RegRead(KeyName)
            errval = True
        Catch ex As Exception
        End Try
        Return errval
    End Function

    ''' <summary>
    ''' Writes the value as REG_SZ through WScript.Shell. Booleans and numbers passed in are
    ''' converted to their string form first. A failure is logged and returns False, but callers
    ''' ignore the result.
    ''' </summary>
    Public Function WriteStringValue(ByVal KeyName As String, ByVal KeyValue As String) As Boolean
        Dim WSH As Object, retval As Boolean
        retval = True
        Try
            WSH = CreateObject("Wscript.Shell")
            WSH.RegWrite(KeyName, KeyValue, "REG_SZ")
        Catch ex As Exception
            retval = False
            Log("Failed to Write registry value: " & KeyName)
        End Try
        Return retval
    End Function

    ''' <summary>
    ''' KeyName is relative to HKLM. The result is True only when the subkey opens for reading; a
    ''' missing key or an access error both give False.
    ''' </summary>
    Public Function ExistKey(ByVal KeyName As String) As Boolean
        Dim retval As Boolean = True
        Dim rkSubKey As RegistryKey
        Try
            rkSubKey = Registry.LocalMachine.OpenSubKey(KeyName, False)
            If rkSubKey Is Nothing Then
                retval = False
            End If
        Catch ex As Exception
            retval = False
        End Try
        Return retval
    End Function

    ''' <summary>
    ''' Deletes every value under an HKLM-relative key, counting down from ValueCount. Example:
    ''' three values are removed at indexes 2, 1 and 0. The subkey itself is kept.
    ''' </summary>
    Public Function deleteValues(ByVal KeyName As String) As Boolean
        Dim retval As Boolean = True
        Dim rkSubKey As RegistryKey
        Dim VName As Object
        Dim vCount As Object
        Try
            rkSubKey = Registry.LocalMachine.OpenSubKey(KeyName, False)
            VName = rkSubKey.GetValueNames
            vCount = rkSubKey.ValueCount
            With CreateObject("Wscript.Shell")
                Do While vCount > 0
                    vCount = vCount - 1
                    .RegDelete("HKLM\" & KeyName & "\" & VName(vCount))
                Loop
            End With
        Catch ex As Exception
            retval = False
            Log("Failed to Delete registry values: " & KeyName)
        End Try
        Return retval
    End Function

    ''' <summary>
    ''' Deletes a subkey that has no subkeys of its own. A missing parent or child key is reported
    ''' only through the False result.
    ''' </summary>
    Public Function DeleteKey(ByVal KeyPath As String, ByVal KeyName As String) As Boolean
        Dim retval As Boolean = True
        Dim rkSubKey As RegistryKey
        Try
            rkSubKey = Registry.LocalMachine.OpenSubKey(KeyPath, True)
            rkSubKey.DeleteSubKey(KeyName)
        Catch ex As Exception
            retval = False
        End Try
        Return retval
    End Function

    ''' <summary>
    ''' Returns the inner text of the first element named ParameterName under an element named _Name
    ''' anywhere in the document. A missing node throws on Node.InnerText and yields the "**Error**"
    ''' marker, which Import checks for.
    ''' </summary>
    Private Function SearchParameter(ByVal Doc As XmlDocument, ByVal ParameterName As String) As String
        Try
            Dim Node As XmlNode = Doc.SelectSingleNode("//" & _Name & "/" & ParameterName)
            Return Node.InnerText
        Catch ex As Exception
            If _VerboseLogging = True Then Log("Error importing parameter:" & ParameterName)
            Return "**Error**"
        End Try
    End Function

    ''' <summary>
    ''' Collects every matching element, for repeated elements like those written by Export for the
    ''' arrays. An exception returns Nothing.
    ''' </summary>
    Private Function SearchParameterArray(ByVal Doc As XmlDocument, ByVal ParameterName As String) As String()
        Try
            Dim Node As XmlNode
            Dim NodeList As XmlNodeList
            Dim ValuesString As String = ""
            'cerco tutti i nodi che si chiamo ParameterName
            NodeList = Doc.SelectNodes("//" & _Name & "/" & ParameterName)
            'Eseguo il foreach e accodo
            For Each Node In NodeList
                ' Example: the texts "C:\a" and "C:\b" build "C:\a;C:\b;". Trimming the last
                ' character and splitting on ";" then gives two items. A text that itself contains
                ' ";" is split into several items.
                ValuesString = ValuesString & Node.InnerText & ";"
            Next
            'Regione inserimento in array
            If ValuesString <> "" Then
                ValuesString = ValuesString.Remove((ValuesString.Length - 1), 1)
                Dim ValuesArray() As String = ValuesString.Split(";"c)
                Return ValuesArray
            Else
                ' No matching nodes gives an empty array rather than Nothing, so callers can read
                ' Length.
                Dim ValuesArray() As String = Array.CreateInstance(GetType(String), 0)
                Return ValuesArray
            End If
        Catch ex As Exception
            If _VerboseLogging = True Then Log("Error importing parameter:" & ParameterName)
        End Try
    End Function

    Public Function CreateAppendElement(ByVal parentNode As XmlNode, _
ByVal name As String, _
Optional ByVal innerText As String = Nothing) As XmlElement

        ' Create the new element in the parent node's document.
        Dim newElement As XmlElement = _
        parentNode.OwnerDocument.CreateElement(name)

        ' Set the InnerText of the new element if necessary.
        If (Not innerText Is Nothing) Then _
        newElement.InnerText = innerText

        parentNode.AppendChild(newElement)

        Return newElement

    End Function

    ''' <summary>
    ''' Loads every setting from the registry into the module fields. Each value that is missing
    ''' keeps the default False, or the machine name for Hostname, and marks the read as incomplete.
    ''' If anything was missing, WriteValues saves the full set back, so the first run creates all
    ''' the values.
    ''' </summary>
    Public Sub ReadValues()
        Dim valueread As Boolean
        Try
            valueread = True
            If _VerboseLogging = True Then Log("Reading Values")
            If ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\CheckEnabled", CheckEnabled) = False Then
                CheckEnabled = False
                valueread = False
            End If
            If ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\LoggingEnabled", LoggingEnabled) = False Then
                LoggingEnabled = False
                valueread = False
            End If
            If ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\NotifyEnabled", NotifyEnabled) = False Then
                NotifyEnabled = False
                valueread = False
            End If
            If ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\SMSNotifyEnable", SMSNotifyEnable) = False Then
                SMSNotifyEnable = False
                valueread = False
            End If
            If ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\Hostname", Hostname) = False Then
                'Default to hostname
                GetHostname()
                valueread = False
            End If

            If ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\FileCheckIncludeSubdirectories", FileCheckIncludeSubdirectories) = False Then
                FileCheckIncludeSubdirectories = False
                valueread = False
            End If
            If ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\ChangesToCheck\FileCheckAttributes", FileCheckAttributes) = False Then
                FileCheckAttributes = False
                valueread = False
            End If
            If ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\ChangesToCheck\FileCheckCreationTime", FileCheckCreationTime) = False Then
                FileCheckCreationTime = False
                valueread = False
            End If
            If ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\ChangesToCheck\FileCheckDirectoryName", FileCheckDirectoryName) = False Then
                FileCheckDirectoryName = False
                valueread = False
            End If
            If ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\ChangesToCheck\FileCheckFileName", FileCheckFileName) = False Then
                FileCheckFileName = False
                valueread = False
            End If
            If ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\ChangesToCheck\FileCheckLastAccess", FileCheckLastAccess) = False Then
                FileCheckLastAccess = False
                valueread = False
            End If
            If ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\ChangesToCheck\FileCheckLastWrite", FileCheckLastWrite) = False Then
                FileCheckLastWrite = False
                valueread = False
            End If
            If ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\ChangesToCheck\FileCheckSecurity", FileCheckSecurity) = False Then
                FileCheckSecurity = False
                valueread = False
            End If
            If ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\ChangesToCheck\FileCheckSize", FileCheckSize) = False Then
                FileCheckSize = False
                valueread = False
            End If

            ' A missing FolderList or FilePatternList subkey also counts as incomplete.
            ' WriteValues then rewrites both lists from the current arrays.
            If ReadFolderList() = False Then
                If _VerboseLogging = True Then Log("Failed running ReadFolderList")
                valueread = False
            End If

            If ReadPatternList() = False Then
                If _VerboseLogging = True Then Log("Failed running ReadPatternList")
                valueread = False
            End If

            If valueread = False Then
                If _VerboseLogging = True Then Log("Some parameters weren't readed correctly, I set it to the default values and saved")
                WriteValues()
            End If
            ' Set even when some values fell back to defaults; it is skipped only when an
            ' exception aborts the method.
            LoadedParameters = True
        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Fills FoldersArray with the data of every value under the FolderList subkey, whatever the
    ''' value names are, then sorts it. When the subkey is missing, OpenSubKey returns Nothing and
    ''' GetValueNames throws, giving False. When the subkey has no values, the array keeps its
    ''' previous contents.
    ''' </summary>
    Public Function ReadFolderList() As Boolean
        Try
            Dim Key As String
            Dim ValueName As String()
            Dim ValueCount As Integer = 0
            Dim objKey As RegistryKey
            objKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\PelveNia\Check\" & _Name & "\FolderList", False)
            ValueName = objKey.GetValueNames
            If ValueName.Length > 0 Then
                ReDim FoldersArray(ValueName.Length - 1)
                ValueCount = 0
                For Each Key In ValueName
                    FoldersArray(ValueCount) = objKey.GetValue(Key)
                    ValueCount = ValueCount + 1
                Next
                Array.Sort(FoldersArray)
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Same as ReadFolderList for FilePatternList, except that the patterns keep the order
    ''' GetValueNames returns and are not sorted.
    ''' </summary>
    Public Function ReadPatternList() As Boolean
        Try
            Dim Key As String
            Dim ValueName As String()
            Dim ValueCount As Integer = 0
            Dim objKey As RegistryKey
            objKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\PelveNia\Check\" & _Name & "\FilePatternList", False)
            ValueName = objKey.GetValueNames
            If ValueName.Length > 0 Then
                ReDim FilePatternsArray(ValueName.Length - 1)
                ValueCount = 0
                For Each Key In ValueName
                    FilePatternsArray(ValueCount) = objKey.GetValue(Key)
                    ValueCount = ValueCount + 1
                Next
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Saves the current fields to the registry. Both list subkeys are deleted first, so entries
    ''' beyond the new array length do not remain. Items are then written as values named "0", "1"
    ''' and so on.
    ''' </summary>
    Public Sub WriteValues()
        Dim ArraySize As Integer
        Dim i As Integer
        Try
            If _VerboseLogging = True Then Log("Writing Values")
            DeleteKey("SOFTWARE\PelveNia\Check\" & _Name, "FolderList")
            DeleteKey("SOFTWARE\PelveNia\Check\" & _Name, "FilePatternList")
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\CheckEnabled", CheckEnabled)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\LoggingEnabled", LoggingEnabled)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\NotifyEnabled", NotifyEnabled)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\SMSNotifyEnable", SMSNotifyEnable)
            ArraySize = FoldersArray.Length
            If ArraySize > 0 Then
                For i = 0 To (ArraySize - 1)
                    WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\FolderList\" & i.ToString, FoldersArray(i))
                Next
            End If
            ArraySize = FilePatternsArray.Length
            If ArraySize > 0 Then
                For i = 0 To (ArraySize - 1)
                    WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\FilePatternList\" & i.ToString, FilePatternsArray(i))
                Next
            End If
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\FileCheckIncludeSubdirectories", FileCheckIncludeSubdirectories)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\ChangesToCheck\FileCheckAttributes", FileCheckAttributes)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\ChangesToCheck\FileCheckCreationTime", FileCheckCreationTime)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\ChangesToCheck\FileCheckDirectoryName", FileCheckDirectoryName)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\ChangesToCheck\FileCheckFileName", FileCheckFileName)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\ChangesToCheck\FileCheckLastAccess", FileCheckLastAccess)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\ChangesToCheck\FileCheckLastWrite", FileCheckLastWrite)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\ChangesToCheck\FileCheckSecurity", FileCheckSecurity)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\ChangesToCheck\FileCheckSize", FileCheckSize)
        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Loads settings from an XML file in two passes. The first pass only checks that every
    ''' expected element exists, each array needing at least one element. The second pass assigns
    ''' the fields only when nothing is missing and Simulate is False. With Simulate True the file
    ''' is only validated, and errors are shown in a message box instead of the log.
    ''' </summary>
    Public Function Import(ByVal FileName As String, Optional ByVal Simulate As Boolean = False) As Boolean
        Try
            If _VerboseLogging = True Then Log("Starting Import")
            Dim Doc As New XmlDocument
            Doc.Load(FileName)
            Dim ParameterError As Boolean = False
            Dim ReadValue As String

            ReadValue = SearchParameter(Doc, "CheckEnabled")
            If ReadValue = "**Error**" Then ParameterError = True
            ReadValue = SearchParameter(Doc, "LoggingEnabled")
            If ReadValue = "**Error**" Then ParameterError = True
            ReadValue = SearchParameter(Doc, "NotifyEnabled")
            If ReadValue = "**Error**" Then ParameterError = True
            ReadValue = SearchParameter(Doc, "SMSNotifyEnable")
            If ReadValue = "**Error**" Then ParameterError = True
            ReadValue = SearchParameter(Doc, "Hostname")
            If ReadValue = "**Error**" Then ParameterError = True

            'New Settings
            ReadValue = SearchParameter(Doc, "FileCheckAttributes")
            If ReadValue = "**Error**" Then ParameterError = True
            ReadValue = SearchParameter(Doc, "FileCheckCreationTime")
            If ReadValue = "**Error**" Then ParameterError = True
            ReadValue = SearchParameter(Doc, "FileCheckDirectoryName")
            If ReadValue = "**Error**" Then ParameterError = True
            ReadValue = SearchParameter(Doc, "FileCheckFileName")
            If ReadValue = "**Error**" Then ParameterError = True
            ReadValue = SearchParameter(Doc, "FileCheckLastAccess")
            If ReadValue = "**Error**" Then ParameterError = True
            ReadValue = SearchParameter(Doc, "FileCheckLastWrite")
            If ReadValue = "**Error**" Then ParameterError = True
            ReadValue = SearchParameter(Doc, "FileCheckSecurity")
            If ReadValue = "**Error**" Then ParameterError = True
            ReadValue = SearchParameter(Doc, "FileCheckSize")
            If ReadValue = "**Error**" Then ParameterError = True
            ReadValue = SearchParameter(Doc, "FileCheckIncludeSubdirectories")
            If ReadValue = "**Error**" Then ParameterError = True

            ReadValue = SearchParameter(Doc, "FoldersArray")
            If ReadValue = "**Error**" Then ParameterError = True
            ReadValue = SearchParameter(Doc, "FilePatternsArray")
            If ReadValue = "**Error**" Then ParameterError = True

            ' Boolean fields take the element text through implicit conversion, so values such as
            ' "True" or "False", as written by Export, are expected. The imported settings are not
            ' written to the registry here.
            If Simulate = False And ParameterError = False Then
                CheckEnabled = SearchParameter(Doc, "CheckEnabled")
                LoggingEnabled = SearchParameter(Doc, "LoggingEnabled")
                Hostname = SearchParameter(Doc, "Hostname")
                NotifyEnabled = SearchParameter(Doc, "NotifyEnabled")
                SMSNotifyEnable = SearchParameter(Doc, "SMSNotifyEnable")

                FileCheckAttributes = SearchParameter(Doc, "FileCheckAttributes")
                FileCheckCreationTime = SearchParameter(Doc, "FileCheckCreationTime")
                FileCheckDirectoryName = SearchParameter(Doc, "FileCheckDirectoryName")
                FileCheckFileName = SearchParameter(Doc, "FileCheckFileName")
                FileCheckLastAccess = SearchParameter(Doc, "FileCheckLastAccess")
                FileCheckLastWrite = SearchParameter(Doc, "FileCheckLastWrite")
                FileCheckSecurity = SearchParameter(Doc, "FileCheckSecurity")
                FileCheckSize = SearchParameter(Doc, "FileCheckSize")

                FileCheckIncludeSubdirectories = SearchParameter(Doc, "FileCheckIncludeSubdirectories")

                FoldersArray = SearchParameterArray(Doc, "FoldersArray")
                FilePatternsArray = SearchParameterArray(Doc, "FilePatternsArray")
            End If
            Return Not ParameterError
        Catch ex As Exception
            If Simulate = False Then
                Log(ex.ToString)
            Else
                MsgBox(ex.ToString)
            End If
        End Try
    End Function

    ''' <summary>
    ''' Builds a root element named _Name with one child per setting. Booleans become "True" or
    ''' "False" text. The element belongs to a new XmlDocument but is not appended to it, so callers
    ''' must import it into their own document.
    ''' </summary>
    Public Function Export() As XmlElement
        Try
            If _VerboseLogging = True Then Log("Starting Export")

            Dim Doc As New XmlDocument
            Dim RootElement As XmlElement = Doc.CreateElement(_Name)

            ' Append the parameter elements to the root element.
            CreateAppendElement(RootElement, _
            "CheckEnabled", CheckEnabled)

            CreateAppendElement(RootElement, _
            "LoggingEnabled", LoggingEnabled)

            CreateAppendElement(RootElement, _
            "NotifyEnabled", NotifyEnabled)

            CreateAppendElement(RootElement, _
            "SMSNotifyEnable", SMSNotifyEnable)

            CreateAppendElement(RootElement, _
            "Hostname", Hostname)

            CreateAppendElement(RootElement, _
            "FileCheckAttributes", FileCheckAttributes)

            CreateAppendElement(RootElement, _
            "FileCheckCreationTime", FileCheckCreationTime)

            CreateAppendElement(RootElement, _
            "FileCheckDirectoryName", FileCheckDirectoryName)

            CreateAppendElement(RootElement, _
            "FileCheckFileName", FileCheckFileName)

            CreateAppendElement(RootElement, _
            "FileCheckLastAccess", FileCheckLastAccess)

            CreateAppendElement(RootElement, _
            "FileCheckLastWrite", FileCheckLastWrite)

            CreateAppendElement(RootElement, _
            "FileCheckSecurity", FileCheckSecurity)

            CreateAppendElement(RootElement, _
            "FileCheckSize", FileCheckSize)

            CreateAppendElement(RootElement, _
        "FileCheckIncludeSubdirectories", FileCheckIncludeSubdirectories)

            Dim i As Integer
            ' Each folder and pattern gets its own repeated element, which is the form
            ' SearchParameterArray reads back. An empty array writes no element, and Import then
            ' reports that parameter as missing.
            For i = 0 To FoldersArray.Length - 1
                CreateAppendElement(RootElement, "FoldersArray", FoldersArray(i))
            Next
            For i = 0 To FilePatternsArray.Length - 1
                CreateAppendElement(RootElement, "FilePatternsArray", FilePatternsArray(i))
            Next

            Return RootElement
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Describes the two extra database columns that Log2DB sends. Here column 0 is the type tag
    ''' and column 1 is the field name.
    ''' </summary>
    Public Function GetFieldsList() As String(,)
        Try
            Dim FieldsList(1, 1) As String
            FieldsList(0, 0) = "String255"
            FieldsList(0, 1) = "PathString"
            FieldsList(1, 0) = "String255"
            FieldsList(1, 1) = "ChangeTypeString"
            Return FieldsList
        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Function


#End Region

#Region "Check"
    ''' <summary>
    ''' Only (re)starts the watchers. Matches are reported later from the watcher events by
    ''' SubmitCheckFileSystem, not by this method.
    ''' </summary>
    Public Sub RunCheck(Optional ByVal interactive As Boolean = False)
        Dim result As Integer
        Dim messagestring As String
        Try
            result = 1
            messagestring = "The result of this sample check is Warning"
            'Start performing you checks

            InitCheckFileSystem()

            'STOP performing you checks
        Catch ex As Exception
            result = 2
            messagestring = "Error performing check"
            Log(ex.ToString)
        End Try
    End Sub

    Private Sub InitCheckFileSystem()
        Dim watchCount As Integer = 0
        Dim watchName As String

        ' The watchers of the previous call are disposed first, so that a change is reported once
        ' and not once per call, and a folder taken off the list is no longer watched.
        If Not FileSystemWatchersArray Is Nothing Then
            For Each oldWatcher As FileSystemWatcher In FileSystemWatchersArray
                If Not oldWatcher Is Nothing Then oldWatcher.Dispose()
            Next
        End If
        ' Zero folders gives an empty array and no watchers. A folder that does not exist makes
        ' the Path setter throw, which ends the loop. Watchers already created stay active, and
        ' the exception is caught in RunCheck.
        ReDim FileSystemWatchersArray(FoldersArray.Length - 1)
        For Each watchName In FoldersArray

            ' Create a new FileSystemWatcher.
            FileSystemWatchersArray(watchCount) = New FileSystemWatcher
            FileSystemWatchersArray(watchCount).Path = watchName

            ' Watch for the configured kinds of change.
            FileSystemWatchersArray(watchCount).NotifyFilter = _
            FileCheckAttributes And NotifyFilters.Attributes Or _
            FileCheckCreationTime And NotifyFilters.CreationTime Or _
            FileCheckDirectoryName And NotifyFilters.DirectoryName Or _
            FileCheckFileName And NotifyFilters.FileName Or _
            FileCheckLastAccess And NotifyFilters.LastAccess Or _
            FileCheckLastWrite And NotifyFilters.LastWrite Or _
            FileCheckSecurity And NotifyFilters.Security Or _
            FileCheckSize And NotifyFilters.Size

            'Include subfolder
            FileSystemWatchersArray(watchCount).IncludeSubdirectories = FileCheckIncludeSubdirectories

            ' No name filter is applied by the watcher; names are matched against the configured
            ' patterns in SubmitCheckFileSystem.
            FileSystemWatchersArray(watchCount).Filter = ""

            ' Add event handlers.
            AddHandler FileSystemWatchersArray(watchCount).Changed, AddressOf OnChanged
            AddHandler FileSystemWatchersArray(watchCount).Created, AddressOf OnCreated
            AddHandler FileSystemWatchersArray(watchCount).Deleted, AddressOf OnDeleted
            AddHandler FileSystemWatchersArray(watchCount).Renamed, AddressOf OnRenamed

            ' Begin watching.
            FileSystemWatchersArray(watchCount).EnableRaisingEvents = True
            watchCount = watchCount + 1
        Next

    End Sub

    ' Define the event handlers.
    Private Sub OnChanged(ByVal source As Object, ByVal e As FileSystemEventArgs)
        ' The three plain events pass empty old-path and old-name strings, which are only read for
        ' renames.
        SubmitCheckFileSystem(e.ChangeType, e.FullPath, e.Name, "", "")
    End Sub


    Private Sub OnCreated(ByVal source As Object, ByVal e As FileSystemEventArgs)
        SubmitCheckFileSystem(e.ChangeType, e.FullPath, e.Name, "", "")
    End Sub


    Private Sub OnDeleted(ByVal source As Object, ByVal e As FileSystemEventArgs)
        SubmitCheckFileSystem(e.ChangeType, e.FullPath, e.Name, "", "")
    End Sub

    Private Sub OnRenamed(ByVal source As Object, ByVal e As RenamedEventArgs)
        ' A rename also passes the previous full path, which is added to the message.
        SubmitCheckFileSystem(e.ChangeType, e.FullPath, e.Name, e.OldFullPath, e.OldName)
    End Sub

    ''' <summary>
    ''' Handles one watcher event. When the name matches a pattern, it builds the message, sends
    ''' notifications, logs, updates LastTime and LastResult, and stores the status, details and
    ''' time in the registry. With no patterns configured or no match, nothing is reported.
    ''' </summary>
    Private Sub SubmitCheckFileSystem(ByVal ChangeType As WatcherChangeTypes, ByVal FullPath As String, ByVal Name As String, ByVal OldFullPath As String, ByVal OldName As String)
        Dim _PatternMatch As String = ""
        Dim FileMatch As Boolean = False
        Dim PatternRegex As Regex
        Dim result As Integer
        Dim messagestring As String

        Try
            result = 1
            messagestring = "OK"
            'Check if the name matches one of the file patterns
            For Each _PatternMatch In FilePatternsArray
                ' Turns a wildcard pattern into a regex. Example: "*.txt" becomes "\w*\.txt", and
                ' "?" becomes "\w+". The regex is not anchored, so it matches anywhere in the
                ' name: "a.txt.bak" matches "*.txt". Case is ignored.
                _PatternMatch = _PatternMatch.Replace("*", "\w*")
                _PatternMatch = _PatternMatch.Replace("?", "\w+")
                _PatternMatch = _PatternMatch.Replace(".", "\.")
                PatternRegex = New Regex(_PatternMatch, RegexOptions.IgnoreCase)
                ' Name is relative to the watched folder and includes the subfolder part when
                ' subdirectories are included.
                FileMatch = PatternRegex.IsMatch(Name)
                If FileMatch Then Exit For
            Next

            If FileMatch = True Then
                messagestring = "Check File Notification at " & Now & vbCrLf & vbCrLf
                messagestring = messagestring & "File/Folder: " & FullPath & vbCrLf
                ChangeTypeString = ChangeTypeDescription(ChangeType)
                PathString = FullPath
                messagestring = messagestring & "Change Type: " & ChangeTypeString & vbCrLf
                If ChangeType = WatcherChangeTypes.Renamed Then
                    messagestring = messagestring & "Old Name: " & OldFullPath & vbCrLf
                End If
                messagestring = messagestring & vbCrLf

                'Notify?
                If SMSNotifyEnable = True Then
                    Notify(result, messagestring, True)
                End If
                If NotifyEnabled = True Then
                    Notify(result, messagestring)
                End If

                'Logging?
                If LoggingEnabled = True Then
                    ' With logging on, the result becomes 2 before it is logged and stored as
                    ' LastResult. So Log2DB never sees 0 from this path, and the status written
                    ' below is 2 rather than 1.
                    result = 2
                    Log2DB(result, messagestring)
                    LogRunCheckDateTime(result)
                End If

                LastTime = Now
                LastResult = result

                'Set last returned check status in registry
                WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\GetLastStatus", result)

                'Set last returned check status details in registry
                WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\GetLastStatusDetails", messagestring)

                'Set last check time in registry
                WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\GetLastCheckTime", Now.ToString(myDTFI))
            End If
        Catch ex As Exception
            result = 2
            messagestring = "Error performing check"
            Log(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Maps a single change kind to text. A value not listed, such as a combination of flags,
    ''' returns Nothing.
    ''' </summary>
    Private Function ChangeTypeDescription(ByVal changeType As WatcherChangeTypes) As String
        Select Case changeType
            Case WatcherChangeTypes.All
                Return "All changes"
            Case WatcherChangeTypes.Changed
                Return "Object changed (changes to size, attributes, security settings, last write, or last access time)"
            Case WatcherChangeTypes.Created
                Return "Object created"
            Case WatcherChangeTypes.Deleted
                Return "Object deleted"
            Case WatcherChangeTypes.Renamed
                Return "Object renamed"
        End Select
    End Function

#End Region
End Module
