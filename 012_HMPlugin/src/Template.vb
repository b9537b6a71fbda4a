Imports System.Xml
Imports System.Reflection

''' <summary>
''' What every check plug-in's Module1 holds (timer, status, registry, host calls, XML import and
''' export), written once for 012 and 007. Each one's Module1 adds _Name, IconName, its settings
''' (CheckParameters, ReadCheckValues, WriteCheckValues, ImportCheckValues, ExportCheckValues), its
''' check (Check) and the fields it logs (LogFields, GetFieldsList).
''' </summary>
Module Template
    Friend CheckTimer As System.Threading.Timer
    Friend CallerNamespace As String
    Friend LastTime As DateTime
    Friend LastResult As Integer
    Friend Hostname As String
    Friend _VerboseLogging As Boolean
    Friend LoadedParameters As Boolean
    Friend CheckSeconds As Integer
    Friend CheckEnabled As Boolean
    Friend LoggingEnabled As Boolean
    Friend NotifyEnabled As Boolean
    Friend SMSNotifyEnable As Boolean
    Friend myDTFI As System.Globalization.DateTimeFormatInfo

    Public Function CheckIcon() As System.Drawing.Image
        Try
            Return New System.Drawing.Bitmap(Assembly.GetCallingAssembly.GetManifestResourceStream(IconName))
        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Function

    Public Function GetLastStatus() As Integer
        Dim Value As String
        If Not ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\GetLastStatus", Value) Then Return 0
        Return CInt(Value)
    End Function

    Public Function GetLastStatusDetails() As String
        Dim Value As String
        If Not ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\GetLastStatusDetails", Value) Then Return "The result details is null, maybe the check has never been started..."
        Return Value
    End Function

    Public Function GetLastCheckTime() As DateTime
        Try
            Dim Value As String
            If Not ReadValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\GetLastCheckTime", Value) Then Return Now
            Return DateTime.Parse(Value, myDTFI)
        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Function

    Public Sub GetHostname()
        Hostname = Environment.MachineName
    End Sub

    Public Function GetHostnameAlias() As String
        Dim Value As String = ""
        If Not ReadValue("HKLM\SOFTWARE\PelveNia\HostName", Value) Then Value = Environment.MachineName
        Return Value
    End Function

    ''' <summary>
    ''' Calls a Public Shared method of the host's module CallerNamespace.TypeName.
    ''' </summary>
    Private Sub CallHost(ByVal TypeName As String, ByVal MethodName As String, ByVal ParamArray Parameters() As Object)
        Dim HostType As Type = Assembly.GetEntryAssembly.GetType(CallerNamespace & "." & TypeName)
        HostType.GetMethod(MethodName, BindingFlags.Public Or BindingFlags.Static).Invoke(Nothing, Parameters)
    End Sub

    Public Function Notify(ByVal Result As Integer, ByVal MessageString As String, Optional ByVal SMSNotify As Boolean = False)
        Try
            CallHost("ProcessNotification", IIf(SMSNotify, "ProcessNotificationEngineSMS", "ProcessNotificationEngine"), Hostname, _Name, Result, LastResult, LastTime, MessageString, False)
        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Function

    Public Function Log2DB(ByVal Result As Integer, ByVal MessageString As String)
        Try
            'Log only if Result change; the first OK after a failure is logged as 3 (fixed)
            If Result = 0 And (LastResult = 0 Or LastResult = 3) Then Exit Function
            If Result = 0 And (LastResult = 1 Or LastResult = 2) Then Result = 3
            CallHost("Logging", "Log2DB", Hostname, _Name, Result, MessageString, LogFields())
        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Function

    Public Function LogRunCheckDateTime(ByVal Result As Integer)
        Try
            CallHost("Logging", "LogRunCheckDateTime", Hostname, _Name, Result, Now.ToString(myDTFI))
        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Function

    Public Function Log(ByVal MessageString As String)
        CallHost("Logging", "TextFileLogging", "[" & _Name & "] " & MessageString)
    End Function

    Public Sub TimerStart()
        Try
            ReadValues()
            If CheckEnabled Then CheckTimer.Change(CheckSeconds * 1000, CheckSeconds * 1000)
        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Sub

    Public Sub TimerStop()
        CheckTimer.Change(-1, -1)
    End Sub

    Public Sub TimerFire(ByVal udtObject As Object)
        If _VerboseLogging Then Log("Run Check")
        RunCheck()
    End Sub

    Public Function ReadValue(ByVal KeyName As String, ByRef KeyValue As String) As Boolean
        Try
            KeyValue = CreateObject("Wscript.Shell").RegRead(KeyName)
            Return True
        Catch
            Return False
        End Try
    End Function

    Public Function WriteStringValue(ByVal KeyName As String, ByVal KeyValue As String) As Boolean
        Try
            CreateObject("Wscript.Shell").RegWrite(KeyName, KeyValue, "REG_SZ")
            Return True
        Catch
            Log("Failed to Write registry value: " & KeyName)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Text of the element ParameterName under the element _Name, or "**Error**" when missing.
    ''' </summary>
    Friend Function SearchParameter(ByVal Doc As XmlDocument, ByVal ParameterName As String) As String
        Try
            Return Doc.SelectSingleNode("//" & _Name & "/" & ParameterName).InnerText
        Catch ex As Exception
            If _VerboseLogging Then Log("Error importing parameter:" & ParameterName)
            Return "**Error**"
        End Try
    End Function

    Public Function CreateAppendElement(ByVal parentNode As XmlNode, ByVal name As String, Optional ByVal innerText As String = Nothing) As XmlElement
        Dim elem As XmlElement = parentNode.OwnerDocument.CreateElement(name)
        If innerText IsNot Nothing Then elem.InnerText = innerText
        parentNode.AppendChild(elem)
        Return elem
    End Function

    Public Sub ReadValues()
        'If a parameter doesn't exist, the default value is used and all are saved in the registry
        Try
            Dim Key As String = "HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\"
            Dim ReadSucceded As Boolean = ReadCheckValues(Key)
            If _VerboseLogging Then Log("Reading Values")
            If Not ReadValue(Key & "CheckSeconds", CheckSeconds) Then CheckSeconds = 60 : ReadSucceded = False
            If Not ReadValue(Key & "CheckEnabled", CheckEnabled) Then CheckEnabled = False : ReadSucceded = False
            If Not ReadValue(Key & "LoggingEnabled", LoggingEnabled) Then LoggingEnabled = False : ReadSucceded = False
            If Not ReadValue(Key & "NotifyEnabled", NotifyEnabled) Then NotifyEnabled = False : ReadSucceded = False
            If Not ReadValue(Key & "SMSNotifyEnable", SMSNotifyEnable) Then SMSNotifyEnable = False : ReadSucceded = False
            If Not ReadValue(Key & "Hostname", Hostname) Then GetHostname() : ReadSucceded = False
            If Not ReadSucceded Then
                If _VerboseLogging Then Log("Some parameters weren't readed correctly, I set it to the default values and saved")
                WriteValues()
            End If
            LoadedParameters = True
        Catch ex As Exception
        End Try
    End Sub

    Public Sub WriteValues()
        Try
            Dim Key As String = "HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\"
            If _VerboseLogging Then Log("Writing Values")
            WriteStringValue(Key & "CheckSeconds", CheckSeconds)
            WriteStringValue(Key & "CheckEnabled", CheckEnabled)
            WriteStringValue(Key & "LoggingEnabled", LoggingEnabled)
            WriteStringValue(Key & "NotifyEnabled", NotifyEnabled)
            WriteStringValue(Key & "SMSNotifyEnable", SMSNotifyEnable)
            WriteStringValue(Key & "Hostname", Hostname)
            WriteCheckValues(Key)
        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Sub

    Public Sub RunCheck(Optional ByVal interactive As Boolean = False)
        Dim CheckResult As Integer
        Dim CheckResultDetails As String = ""
        Try
            CheckResult = Check(CheckResultDetails)

            ' Interactive runs neither notify nor log; LastResult is still the previous run's here.
            If Not interactive Then
                If SMSNotifyEnable Then Notify(CheckResult, CheckResultDetails, True)
                If NotifyEnabled Then Notify(CheckResult, CheckResultDetails)
                If LoggingEnabled Then
                    Log2DB(CheckResult, CheckResultDetails)
                    LogRunCheckDateTime(CheckResult)
                End If
            End If

            LastTime = Now
            LastResult = CheckResult
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\GetLastStatus", CheckResult)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\GetLastStatusDetails", CheckResultDetails)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\Check\" & _Name & "\GetLastCheckTime", Now.ToString(myDTFI))
        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Sub

    Public Function Import(ByVal FileName As String, Optional ByVal Simulate As Boolean = False) As Boolean
        Try
            If _VerboseLogging Then Log("Starting Import")
            Dim Doc As New XmlDocument
            Doc.XmlResolver = Nothing
            Doc.Load(FileName)

            ' Every parameter must be present before any is taken.
            For Each Parameter As String In New String() {"CheckSeconds", "CheckEnabled", "LoggingEnabled", "NotifyEnabled", "SMSNotifyEnable", "Hostname"}.Concat(CheckParameters)
                If SearchParameter(Doc, Parameter) = "**Error**" Then Return False
            Next

            If Not Simulate Then
                CheckSeconds = CInt(SearchParameter(Doc, "CheckSeconds"))
                CheckEnabled = CBool(SearchParameter(Doc, "CheckEnabled"))
                LoggingEnabled = CBool(SearchParameter(Doc, "LoggingEnabled"))
                NotifyEnabled = CBool(SearchParameter(Doc, "NotifyEnabled"))
                SMSNotifyEnable = CBool(SearchParameter(Doc, "SMSNotifyEnable"))
                Hostname = SearchParameter(Doc, "Hostname")
                ImportCheckValues(Doc)
            End If
            Return True
        Catch ex As Exception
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
            Dim Element As XmlElement = New XmlDocument().CreateElement(_Name)
            CreateAppendElement(Element, "CheckSeconds", CheckSeconds)
            CreateAppendElement(Element, "CheckEnabled", CheckEnabled)
            CreateAppendElement(Element, "LoggingEnabled", LoggingEnabled)
            CreateAppendElement(Element, "Hostname", Hostname)
            CreateAppendElement(Element, "NotifyEnabled", NotifyEnabled)
            CreateAppendElement(Element, "SMSNotifyEnable", SMSNotifyEnable)
            ExportCheckValues(Element)
            Return Element
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Function
End Module
