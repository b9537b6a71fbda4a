' Runs periodic asset-inventory checks for hardware, software, processes, services and utilization
' values inside a host process, and reports each outcome back to that host. Settings are kept as
' string values under a per-add-on HKLM registry key. ReadValues_AssetMgmt loads them into the
' module fields, and TimerStart then arms one thread timer per enabled check. Each timer callback
' runs its check, notifies the host, and writes the last status back to the registry. Logging and
' notification reach the host only through reflection on the entry assembly, and Import and Export
' move the same ten settings to and from XML.
Option Explicit On
Option Strict Off

Imports System.Threading
Imports System.Data.SqlClient
Imports System
Imports System.Linq
Imports System.Xml
Imports Microsoft.Win32
Imports System.Management
Imports System.Security
Imports System.Security.Permissions

''' <summary>
''' All state lives in module-level fields. The five timers can fire on different thread-pool
''' threads, and each run writes LastTime, LastResult and the same registry status values, so the
''' check that finishes last sets them.
''' </summary>
Module Module1

    ''' <summary>
    ''' This name forms the registry path, the log prefix, the Export root element and the element
    ''' SearchParameter reads.
    ''' </summary>
    Public _Name As String = "AssetMgmt"
    ''' <summary>
    ''' Each flag decides whether TimerStart arms that check's timer and whether RunCheck includes
    ''' it; True is also the fallback when the registry value is missing.
    ''' </summary>
    Public HardwareCheck As Boolean = True
    Public SoftwareCheck As Boolean = True
    Public ProcessesCheck As Boolean = True
    Public ServicesCheck As Boolean = True
    Public MediumValueCheck As Boolean = True

    ''' <summary>
    ''' Seconds between timed runs, multiplied by 1000 for the timers; the default 14400 gives
    ''' 14,400,000 ms, which is four hours.
    ''' </summary>
    Public HardwareCheckSeconds As Integer = 14400
    Public SoftwareCheckSeconds As Integer = 14400
    Public ProcessesCheckSeconds As Integer = 14400
    Public ServicesCheckSeconds As Integer = 14400
    Public MediumValueCheckSeconds As Integer = 14400

    Friend CheckTimer As System.Threading.Timer

    ''' <summary>
    ''' Namespace prefix used to find the host's Logging and ProcessNotification types in the entry
    ''' assembly; it must be set before Log or Notify is called, or the type lookup yields Nothing.
    ''' </summary>
    Friend CallerNamespace As String

    ''' <summary>
    ''' These hold the previous run's time and result: Notify sends them alongside the new result,
    ''' and only afterwards do the run subs overwrite them.
    ''' </summary>
    Friend LastTime As DateTime
    Friend LastResult As Integer
    Friend Hostname As String

    ''' <summary>
    ''' Becomes True only when ReadValues_AssetMgmt reaches its end without an exception.
    ''' </summary>
    Friend LoadedParameters As Boolean
    Friend CheckSeconds As Integer
    Friend CheckEnabled As Boolean
    ''' <summary>
    ''' Gates the Log2DB call in every run sub; nothing in this module sets it.
    ''' </summary>
    Friend LoggingEnabled As Boolean
    ''' <summary>
    ''' Format provider for the GetLastCheckTime registry value; when it is Nothing,
    ''' DateTime.ToString falls back to the current culture.
    ''' </summary>
    Friend myDTFI As System.Globalization.DateTimeFormatInfo


    ''' <summary>
    ''' One timer per check; the matching *TimerFire subs have the single Object parameter a
    ''' TimerCallback supplies.
    ''' </summary>
    Friend HardwareCheckTimer As System.Threading.Timer
    Friend SoftwareCheckTimer As System.Threading.Timer
    Friend ProcessesCheckTimer As System.Threading.Timer
    Friend ServicesCheckTimer As System.Threading.Timer
    Friend MediumValueCheckTimer As System.Threading.Timer

    Public Sub GetHostname()

        '// get the hostname
        Try
            ' MachineName is the local NetBIOS computer name, and it is sent as the first argument
            ' of every notification.
            Hostname = System.Environment.MachineName.ToString()
        Catch ex As Exception
            ' The fallback keeps Hostname non-empty so that Notify still has a host value to send.
            Hostname = "Localhost"
            Log(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Calls the host's static ProcessNotificationEngine with seven arguments in a fixed order. Any
    ''' failure is sent to Log, including a missing type when TypOb is Nothing, a missing method, or
    ''' an exception inside the invoked method.
    ''' </summary>
    Function Notify(ByVal Result As Integer, ByVal MessageString As String)

        Try

            Dim types() As Type = System.Reflection.Assembly.GetEntryAssembly.GetTypes()

            Dim BFlags As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Static
            ' GetType returns Nothing when no such type exists, so the GetMethod call on the next
            ' line then throws and ends up in the Catch.
            Dim TypOb As Type = System.Reflection.Assembly.GetEntryAssembly.GetType(CallerNamespace & ".ProcessNotification")
            ' NonPublic is included so that a Friend or Private shared method on the host type is
            ' still found.
            Dim Met As Reflection.MethodInfo = TypOb.GetMethod("ProcessNotificationEngine", BFlags)

            Dim CreatedClass As Object = Nothing
            Dim MethodParams As Object = New Object

            '// pass the result back
            MethodParams = New Object(6) {}
            MethodParams(0) = Hostname
            MethodParams(1) = _Name
            MethodParams(2) = Result
            MethodParams(3) = LastResult
            MethodParams(4) = LastTime
            MethodParams(5) = MessageString
            MethodParams(6) = False

            ' The target is Nothing because the method is shared; the argument array order must
            ' match the host method's parameter list exactly.
            Met.Invoke(CreatedClass, MethodParams)

        Catch ex As Exception

            '// push debugging back to the service main logging
            Log(ex.ToString)

        End Try

    End Function

    Function Log2DB(ByVal Result As Integer, ByVal MessageString As String)

        Try


        Catch ex As Exception

            Log(ex.ToString)

        End Try

    End Function

    ''' <summary>
    ''' Forwards a message to the host's static TextFileLogging method. Unlike Notify it has no Try,
    ''' so a lookup or invoke failure propagates to the caller, including callers that use Log
    ''' inside their own Catch blocks.
    ''' </summary>
    Function Log(ByVal messagestring As String)

        Dim types() As Type = System.Reflection.Assembly.GetEntryAssembly.GetTypes()

        Dim BFlags As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Static
        Dim TypOb As Type = System.Reflection.Assembly.GetEntryAssembly.GetType(CallerNamespace & ".Logging")
        Dim Met As Reflection.MethodInfo = TypOb.GetMethod("TextFileLogging", BFlags)

        Dim CreatedClass As Object = Nothing
        Dim MethodParams As Object = New Object

        '// call the logging class
        MethodParams = New Object(0) {}
        ' Example: _Name "AssetMgmt" and message "x" produce "[AssetMgmt] x".
        MethodParams(0) = "[" & _Name & "] " & messagestring

        Met.Invoke(CreatedClass, MethodParams)

    End Function

    '///////////////////////////////////////////////////////////////////////
    ' Thread Timer Functions
    '///////////////////////////////////////////////////////////////////////

    Sub TimerStart()
        Try

            ' The registry is re-read first, so the intervals used below reflect the current
            ' stored settings rather than stale field values.
            ReadValues_AssetMgmt()

            ' A disabled check's timer is left untouched here, so it keeps whatever schedule it
            ' already had; TimerStop is what disables timers.
            If HardwareCheck Then
                ' The due time equals the period, so the first run comes one full interval after
                ' starting, not immediately. A value above 2,147,483 seconds overflows Integer
                ' when multiplied, and the Catch then logs it and skips the timers after this one.
                HardwareCheckTimer.Change(HardwareCheckSeconds * 1000, (HardwareCheckSeconds * 1000))
            End If

            If SoftwareCheck Then
                SoftwareCheckTimer.Change(SoftwareCheckSeconds * 1000, (SoftwareCheckSeconds * 1000))
            End If

            If ProcessesCheck Then
                ProcessesCheckTimer.Change(ProcessesCheckSeconds * 1000, (ProcessesCheckSeconds * 1000))
            End If

            If ServicesCheck Then
                ServicesCheckTimer.Change(ServicesCheckSeconds * 1000, (ServicesCheckSeconds * 1000))
            End If

            If MediumValueCheck Then
                MediumValueCheckTimer.Change(MediumValueCheckSeconds * 1000, (MediumValueCheckSeconds * 1000))
            End If

        Catch ex As Exception

            '// push debugging back to the service main logging
            Log(ex.ToString)

        End Try
    End Sub

    ''' <summary>
    ''' Every timer field must already hold a Timer; there is no Try here, so a Nothing timer throws
    ''' to the caller.
    ''' </summary>
    Sub TimerStop()
        ' -1 is Timeout.Infinite for both due time and period, which stops further callbacks
        ' without disposing the timer.
        HardwareCheckTimer.Change(-1, -1)
        SoftwareCheckTimer.Change(-1, -1)
        ProcessesCheckTimer.Change(-1, -1)
        ServicesCheckTimer.Change(-1, -1)
        MediumValueCheckTimer.Change(-1, -1)
    End Sub

    ''' <summary>
    ''' Thread-pool callback; the state object is ignored and interactive stays False, so the run
    ''' notifies the host.
    ''' </summary>
    Sub HardwareTimerFire(ByVal udtObject As Object)
        HardwareRunCheck()
    End Sub

    Sub SoftwareTimerFire(ByVal udtObject As Object)
        SoftwareRunCheck()
    End Sub

    Sub ProcessesTimerFire(ByVal udtObject As Object)
        ProcessesRunCheck()
    End Sub

    Sub ServicesTimerFire(ByVal udtObject As Object)
        ServicesRunCheck()
    End Sub

    Sub MediumValueTimerFire(ByVal udtObject As Object)
        MediumValueRunCheck()
    End Sub

    ''' <summary>
    ''' Returns True only when RegRead succeeds, and False for any failure, such as a missing value.
    ''' Callers pass Boolean and Integer fields here, and because Option Strict is Off VB copies
    ''' each in as a string and converts the result back on return. A stored text that cannot
    ''' convert therefore raises in the caller after this function returns.
    ''' </summary>
    Function ReadValue(KeyName As String, ByRef KeyValue As String) As Boolean
        ReadValue = False
        Try
            ' Late binding to the COM Wscript.Shell object relies on Option Strict Off; a key path
            ' ending without a backslash names a value rather than a key.
            Dim WshShell = CreateObject("Wscript.Shell")
            KeyValue = WshShell.RegRead(KeyName)
            ReadValue = True
        Catch
        End Try
    End Function
    ''' <summary>
    ''' Booleans and Integers arrive converted to text, so True is stored as "True" and 14400 as
    ''' "14400", both as REG_SZ. Any failure is logged with the key path and returns False.
    ''' </summary>
    Function WriteStringValue(KeyName As String, KeyValue As String) As Boolean
        WriteStringValue = True
        Try
            Dim WshShell = CreateObject("Wscript.Shell")
            WshShell.RegWrite(KeyName, KeyValue, "REG_SZ")
        Catch
            WriteStringValue = False
            Log("Failed to Write registry value: " & KeyName)
        End Try
    End Function
    ''' <summary>
    ''' Returns False on any failure, such as a value that does not exist, and does not log
    ''' anything.
    ''' </summary>
    Function deleteValue(KeyName As String) As Boolean
        deleteValue = True
        Try
            Dim WshShell = CreateObject("Wscript.Shell")
            WshShell.RegDelete(KeyName)
        Catch
            deleteValue = False
        End Try
    End Function
   
    ''' <summary>
    ''' Returns the text of the first _Name/ParameterName element anywhere in the document. It
    ''' returns "**Error**" when the node is absent, because InnerText on Nothing throws. An element
    ''' whose text is exactly "**Error**" cannot be told apart from a missing one.
    ''' </summary>
    Function SearchParameter(ByVal Doc As System.Xml.XmlDocument, ByVal ParameterName As String) As String

        Dim eDoc As XmlNode

        Try

            ' ParameterName is concatenated into the XPath without escaping, so it must be a plain
            ' element name.
            eDoc = Doc.SelectSingleNode("//" & _Name & "/" & ParameterName)
            SearchParameter = eDoc.InnerText

        Catch ex As Exception

            SearchParameter = "**Error**"

        End Try

    End Function

    ''' <summary>
    ''' The new element is created in parentNode's owner document, so parentNode must be a node
    ''' inside a document; an XmlDocument itself has no OwnerDocument, and passing one fails.
    ''' </summary>
    Public Function CreateAppendElement(parentNode As XmlNode, name As String, Optional innerText As String = Nothing) As XmlElement

        CreateAppendElement = parentNode.OwnerDocument.CreateElement(name)

        ' use the InnerText property instead of InnerXml, as InnerXml 
        ' requires “well-formed” XML and would choke on ampersands, angle brackets, etc.
        If (innerText IsNot Nothing) Then
            CreateAppendElement.InnerText = innerText
        End If
        ' The element is appended last, so the order of calls sets the order of the children.
        parentNode.AppendChild(CreateAppendElement)

    End Function

    ''' <summary>
    ''' Loads the ten settings from the registry. Each missing value falls back to its default and
    ''' marks AllValid False. Any exception, including a stored value that cannot convert, ends the
    ''' loop silently and leaves LoadedParameters unchanged.
    ''' </summary>
    Sub ReadValues_AssetMgmt()
        Try

            Dim AllValid As Boolean = True
            Dim ValOK As Boolean

            '//////////////////////////////////////////////////
            ' Check which checks we have to run
            '//////////////////////////////////////////////////

            GetHostname()

            ' Example: a stored "False" turns HardwareCheck off, while a missing value makes
            ' ReadValue return False and resets the flag to True.
            ValOK = ReadValue("HKLM\SOFTWARE\PelveNia\AddOn\" & _Name & "\HardwareCheck", HardwareCheck)
            If Not ValOK Then
                HardwareCheck = True
                AllValid = False
            End If

            ValOK = ReadValue("HKLM\SOFTWARE\PelveNia\AddOn\" & _Name & "\HardwareCheckSeconds", HardwareCheckSeconds)
            If Not ValOK Then
                HardwareCheckSeconds = 14400
                AllValid = False
            End If

            ValOK = ReadValue("HKLM\SOFTWARE\PelveNia\AddOn\" & _Name & "\SoftwareCheck", SoftwareCheck)
            If Not ValOK Then
                SoftwareCheck = True
                AllValid = False
            End If

            ValOK = ReadValue("HKLM\SOFTWARE\PelveNia\AddOn\" & _Name & "\SoftwareCheckSeconds", SoftwareCheckSeconds)
            If Not ValOK Then
                SoftwareCheckSeconds = 14400
                AllValid = False
            End If

            ValOK = ReadValue("HKLM\SOFTWARE\PelveNia\AddOn\" & _Name & "\ProcessesCheck", ProcessesCheck)
            If Not ValOK Then
                ProcessesCheck = True
                AllValid = False
            End If

            ValOK = ReadValue("HKLM\SOFTWARE\PelveNia\AddOn\" & _Name & "\ProcessesCheckSeconds", ProcessesCheckSeconds)
            If Not ValOK Then
                ProcessesCheckSeconds = 14400
                AllValid = False
            End If

            ValOK = ReadValue("HKLM\SOFTWARE\PelveNia\AddOn\" & _Name & "\ServicesCheck", ServicesCheck)
            If Not ValOK Then
                ServicesCheck = True
                AllValid = False
            End If

            ValOK = ReadValue("HKLM\SOFTWARE\PelveNia\AddOn\" & _Name & "\ServicesCheckSeconds", ServicesCheckSeconds)
            If Not ValOK Then
                ServicesCheckSeconds = 14400
                AllValid = False
            End If

            ValOK = ReadValue("HKLM\SOFTWARE\PelveNia\AddOn\" & _Name & "\MediumValueCheck", MediumValueCheck)
            If Not ValOK Then
                MediumValueCheck = True
                AllValid = False
            End If

            ValOK = ReadValue("HKLM\SOFTWARE\PelveNia\AddOn\" & _Name & "\MediumValueCheckSeconds", MediumValueCheckSeconds)
            If Not ValOK Then
                MediumValueCheckSeconds = 14400
                AllValid = False
            End If

            ' One missing value rewrites all ten, which fills in the defaults and re-stores the
            ' present values in their converted text form.
            If Not AllValid Then
                WriteValues_AssetMgmt()
            End If

            LoadedParameters = True

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Writes all ten settings as REG_SZ text. Each WriteStringValue call logs its own failure and
    ''' returns, so one failed write does not stop the others.
    ''' </summary>
    Sub WriteValues_AssetMgmt()
        Try

            WriteStringValue("HKLM\SOFTWARE\PelveNia\AddOn\" & _Name & "\HardwareCheck", HardwareCheck)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\AddOn\" & _Name & "\HardwareCheckSeconds", HardwareCheckSeconds)

            WriteStringValue("HKLM\SOFTWARE\PelveNia\AddOn\" & _Name & "\SoftwareCheck", SoftwareCheck)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\AddOn\" & _Name & "\SoftwareCheckSeconds", SoftwareCheckSeconds)

            WriteStringValue("HKLM\SOFTWARE\PelveNia\AddOn\" & _Name & "\ProcessesCheck", ProcessesCheck)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\AddOn\" & _Name & "\ProcessesCheckSeconds", ProcessesCheckSeconds)

            WriteStringValue("HKLM\SOFTWARE\PelveNia\AddOn\" & _Name & "\ServicesCheck", ServicesCheck)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\AddOn\" & _Name & "\ServicesCheckSeconds", ServicesCheckSeconds)

            WriteStringValue("HKLM\SOFTWARE\PelveNia\AddOn\" & _Name & "\MediumValueCheck", MediumValueCheck)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\AddOn\" & _Name & "\MediumValueCheckSeconds", MediumValueCheckSeconds)

        Catch ex As Exception

            ' push debugging back to the service main logging
            Log(ex.ToString)

        End Try
    End Sub

    ''' <summary>
    ''' Runs every enabled check in one pass: services, processes, utilization, software, and then
    ''' hardware. An exception in any of them skips the notification and the status writes, and only
    ''' Log records it.
    ''' </summary>
    Sub RunCheck(Optional ByVal interactive As Boolean = False)
        ' This local shadows the module field, which is why the module value is later assigned
        ' through Module1.LastResult.
        Dim LastResult As Integer
        Dim MessageString As String

        Try

            If ServicesCheck Then
                Dim objmcSvr As New AssetMgmt.Services
                objmcSvr.CheckServices()
            End If

            If ProcessesCheck Then
                Dim objmcPrc As New AssetMgmt.Processes
                objmcPrc.CheckProcesses()
            End If

            '//////////////////////////////////////////////////
            '// Some stats from typeperf
            '//////////////////////////////////////////////////
            Dim objUtilization As New AssetMgmt.Utilization

            If MediumValueCheck Then
                objUtilization.CheckUtilization("CPUMediumUtilization")
                objUtilization.CheckUtilization("TotalRAM")
                objUtilization.CheckUtilization("CurrentRAMUtilization")
                objUtilization.CheckUtilization("MediumRAMUtilization")
                objUtilization.CheckUtilization("MediumNetworkTraffic")
                objUtilization.CheckUtilization("TotalHD")
                objUtilization.CheckUtilization("HDFreeSpace")
            End If
            ' The service start time is collected even when MediumValueCheck is off.
            objUtilization.CheckUtilization("HMServiceStartTime")

            If SoftwareCheck Then
                Dim objmcSft As New AssetMgmt.Software
                objmcSft.CheckSoftware()
            End If

            If HardwareCheck Then
                Dim objmcHwr As New AssetMgmt.Hardware
                objmcHwr.CheckHardware()
            End If

            ' This is logged whether or not the run is interactive; only notification and database
            ' logging are skipped for interactive runs.
            Log("Asset Mgmt Done Successfully")
            MessageString = "AssetMgmt Done Successfully"
            LastResult = 0

            If Not interactive Then
                ' Notify runs before LastTime and LastResult are updated, so the host receives the
                ' previous run's time and result together with the new one.
                Notify(LastResult, MessageString)
                If LoggingEnabled Then
                    Log2DB(LastResult, MessageString)
                End If
            End If

            LastTime = Now()
            Module1.LastResult = LastResult

            ' The run result is stored as text, so a success is written as "0".
            WriteStringValue("HKLM\SOFTWARE\PelveNia\AddOn\" & _Name & "\GetLastStatus", LastResult)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\AddOn\" & _Name & "\GetLastStatusDetails", MessageString)
            ' The timestamp format depends on myDTFI, so anything parsing this value must use the
            ' same culture.
            WriteStringValue("HKLM\SOFTWARE\PelveNia\AddOn\" & _Name & "\GetLastCheckTime", Now().ToString(myDTFI))

        Catch Ex As Exception
            LastResult = 2
            MessageString = "Error performing Asset Management check"
            Log(Ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Runs regardless of HardwareCheck; the flag only decides whether TimerStart arms this check's
    ''' timer.
    ''' </summary>
    Sub HardwareRunCheck(Optional ByVal interactive As Boolean = False)
        Dim LastResult As Integer
        Dim MessageString As String

        Try
            Dim objmc As New AssetMgmt.Hardware
            objmc.CheckHardware()

            MessageString = "Hardware AssetMgmt Done Successfully"
            LastResult = 0

            If Not interactive Then
                Notify(LastResult, MessageString)
                If LoggingEnabled Then
                    Log2DB(LastResult, MessageString)
                End If
            End If

            Dim objGeneric As New clsGeneric
            ' Only the single-check subs record a per-check run time under their own tag; RunCheck
            ' does not record one.
            objGeneric.LogRunCheckDateTime("AssetMgmt.Hardware", LastResult)

            LastTime = Now()
            Module1.LastResult = LastResult

            ' All checks write the same three status values, so these hold only the outcome of the
            ' most recent check to finish.
            WriteStringValue("HKLM\SOFTWARE\PelveNia\AddOn\" & _Name & "\GetLastStatus", LastResult)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\AddOn\" & _Name & "\GetLastStatusDetails", MessageString)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\AddOn\" & _Name & "\GetLastCheckTime", Now().ToString(myDTFI))

        Catch Ex As Exception
            LastResult = 2
            MessageString = "Error performing Hardware AssetMgmt check"
            Log(Ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Same sequence as HardwareRunCheck, applied to software inventory and recorded under the
    ''' "AssetMgmt.Software" tag.
    ''' </summary>
    Sub SoftwareRunCheck(Optional ByVal interactive As Boolean = False)
        Dim LastResult As Integer
        Dim MessageString As String

        Try

            Dim objmc As New AssetMgmt.Software
            objmc.CheckSoftware()

            MessageString = "Software AssetMgmt Done Successfully"
            LastResult = 0

            If Not interactive Then
                Notify(LastResult, MessageString)
                If LoggingEnabled Then
                    Log2DB(LastResult, MessageString)
                End If
            End If

            Dim objGeneric As New clsGeneric
            objGeneric.LogRunCheckDateTime("AssetMgmt.Software", LastResult)

            LastTime = Now()
            Module1.LastResult = LastResult

            WriteStringValue("HKLM\SOFTWARE\PelveNia\AddOn\" & _Name & "\GetLastStatus", LastResult)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\AddOn\" & _Name & "\GetLastStatusDetails", MessageString)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\AddOn\" & _Name & "\GetLastCheckTime", Now().ToString(myDTFI))

        Catch Ex As Exception
            LastResult = 2
            MessageString = "Error performing Software AssetMgmt check"
            Log(Ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Same sequence as HardwareRunCheck for running processes; the tag "AssetMgmt.Processes"
    ''' distinguishes its run-time record.
    ''' </summary>
    Sub ProcessesRunCheck(Optional ByVal interactive As Boolean = False)
        Dim LastResult As Integer
        Dim MessageString As String

        Try

            Dim objmc As New AssetMgmt.Processes
            objmc.CheckProcesses()

            MessageString = "Processes AssetMgmt Done Successfully"
            LastResult = 0

            If Not interactive Then
                Notify(LastResult, MessageString)
                If LoggingEnabled Then
                    Log2DB(LastResult, MessageString)
                End If
            End If

            Dim objGeneric As New clsGeneric
            objGeneric.LogRunCheckDateTime("AssetMgmt.Processes", LastResult)

            LastTime = Now()
            Module1.LastResult = LastResult

            WriteStringValue("HKLM\SOFTWARE\PelveNia\AddOn\" & _Name & "\GetLastStatus", LastResult)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\AddOn\" & _Name & "\GetLastStatusDetails", MessageString)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\AddOn\" & _Name & "\GetLastCheckTime", Now().ToString(myDTFI))

        Catch Ex As Exception
            LastResult = 2
            MessageString = "Error performing Processes AssetMgmt check"
            Log(Ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Same sequence as HardwareRunCheck for services, with its run time recorded under
    ''' "AssetMgmt.Services".
    ''' </summary>
    Sub ServicesRunCheck(Optional ByVal interactive As Boolean = False)
        Dim LastResult As Integer
        Dim MessageString As String

        Try

            Dim objmc As New AssetMgmt.Services
            objmc.CheckServices()

            MessageString = "Services AssetMgmt Done Successfully"
            LastResult = 0

            If Not interactive Then
                Notify(LastResult, MessageString)
                If LoggingEnabled Then
                    Log2DB(LastResult, MessageString)
                End If
            End If

            Dim objGeneric As New clsGeneric
            objGeneric.LogRunCheckDateTime("AssetMgmt.Services", LastResult)

            LastTime = Now()
            Module1.LastResult = LastResult

            WriteStringValue("HKLM\SOFTWARE\PelveNia\AddOn\" & _Name & "\GetLastStatus", LastResult)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\AddOn\" & _Name & "\GetLastStatusDetails", MessageString)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\AddOn\" & _Name & "\GetLastCheckTime", Now().ToString(myDTFI))

        Catch Ex As Exception
            LastResult = 2
            MessageString = "Error performing Services AssetMgmt check"
            Log(Ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Runs all eight utilization queries unconditionally; MediumValueCheck only governs the timer
    ''' and RunCheck.
    ''' </summary>
    Sub MediumValueRunCheck(Optional ByVal interactive As Boolean = False)
        Dim LastResult As Integer
        Dim MessageString As String

        Try

            '//////////////////////////////////////////////////
            '// Some stats from typeperf
            '//////////////////////////////////////////////////
            Dim objUtilization As New AssetMgmt.Utilization

            objUtilization.CheckUtilization("CPUMediumUtilization")
            objUtilization.CheckUtilization("TotalRAM")
            objUtilization.CheckUtilization("CurrentRAMUtilization")
            objUtilization.CheckUtilization("MediumRAMUtilization")
            objUtilization.CheckUtilization("MediumNetworkTraffic")
            objUtilization.CheckUtilization("TotalHD")
            objUtilization.CheckUtilization("HDFreeSpace")
            ' Included here as well, so timed utilization runs always refresh the service start
            ' time.
            objUtilization.CheckUtilization("HMServiceStartTime")

            MessageString = "MediumValue AssetMgmt Done Successfully"
            LastResult = 0

            If Not interactive Then
                Notify(LastResult, MessageString)
                If LoggingEnabled Then
                    Log2DB(LastResult, MessageString)
                End If
            End If

            Dim objGeneric As New clsGeneric
            objGeneric.LogRunCheckDateTime("AssetMgmt.MediumValue", LastResult)

            LastTime = Now()
            Module1.LastResult = LastResult

            WriteStringValue("HKLM\SOFTWARE\PelveNia\AddOn\" & _Name & "\GetLastStatus", LastResult)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\AddOn\" & _Name & "\GetLastStatusDetails", MessageString)
            WriteStringValue("HKLM\SOFTWARE\PelveNia\AddOn\" & _Name & "\GetLastCheckTime", Now().ToString(myDTFI))

        Catch Ex As Exception
            LastResult = 2
            MessageString = "Error performing MediumValue AssetMgmt check"
            Log(Ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Validates that all ten settings exist under the _Name element before changing anything. With
    ''' Simulate True, or with any setting missing, no field changes, and the result tells whether
    ''' the file is complete. The new values are not written to the registry and the timers are not
    ''' re-armed here.
    ''' </summary>
    Function Import(ByVal FileName As String, Optional ByVal Simulate As Boolean = False) As Boolean
        Try

            Dim xmlDoc As New System.Xml.XmlDocument()
            ' With no resolver, external DTDs and entities referenced by the file are not fetched
            ' while loading.
            xmlDoc.XmlResolver = Nothing
            ' An unreadable or malformed file throws, and the Catch leaves Import at its default
            ' of False.
            xmlDoc.Load(FileName)

            Dim ParameterError As Boolean = False

            '/////////////////////////////////////////////////////////////////////////////////////////
            '// Read in the parameters from the file
            '/////////////////////////////////////////////////////////////////////////////////////////
            Dim sTemp As String

            ' This first pass only checks presence; the values are not parsed here, so a present
            ' but non-numeric seconds value still passes.
            sTemp = SearchParameter(xmlDoc, "HardwareCheck")
            If sTemp = "**Error**" Then
                ParameterError = True
            End If

            sTemp = SearchParameter(xmlDoc, "HardwareCheckSeconds")
            If sTemp = "**Error**" Then
                ParameterError = True
            End If

            sTemp = SearchParameter(xmlDoc, "SoftwareCheck")
            If sTemp = "**Error**" Then
                ParameterError = True
            End If

            sTemp = SearchParameter(xmlDoc, "SoftwareCheckSeconds")
            If sTemp = "**Error**" Then
                ParameterError = True
            End If

            sTemp = SearchParameter(xmlDoc, "ProcessesCheck")
            If sTemp = "**Error**" Then
                ParameterError = True
            End If

            sTemp = SearchParameter(xmlDoc, "ProcessesCheckSeconds")
            If sTemp = "**Error**" Then
                ParameterError = True
            End If

            sTemp = SearchParameter(xmlDoc, "ServicesCheck")
            If sTemp = "**Error**" Then
                ParameterError = True
            End If

            sTemp = SearchParameter(xmlDoc, "ServicesCheckSeconds")
            If sTemp = "**Error**" Then
                ParameterError = True
            End If

            sTemp = SearchParameter(xmlDoc, "MediumValueCheck")
            If sTemp = "**Error**" Then
                ParameterError = True
            End If

            sTemp = SearchParameter(xmlDoc, "MediumValueCheckSeconds")
            If sTemp = "**Error**" Then
                ParameterError = True
            End If

            '// put all the values into the parameters
            If Not Simulate And Not ParameterError Then

                ' Text is converted implicitly: "True" or "False" for flags, digits for seconds. A
                ' value that does not convert throws, leaves the fields assigned before it
                ' changed, and makes Import return False.
                HardwareCheck = SearchParameter(xmlDoc, "HardwareCheck")
                HardwareCheckSeconds = SearchParameter(xmlDoc, "HardwareCheckSeconds")

                SoftwareCheck = SearchParameter(xmlDoc, "SoftwareCheck")
                SoftwareCheckSeconds = SearchParameter(xmlDoc, "SoftwareCheckSeconds")

                ProcessesCheck = SearchParameter(xmlDoc, "ProcessesCheck")
                ProcessesCheckSeconds = SearchParameter(xmlDoc, "ProcessesCheckSeconds")

                ServicesCheck = SearchParameter(xmlDoc, "ServicesCheck")
                ServicesCheckSeconds = SearchParameter(xmlDoc, "ServicesCheckSeconds")

                MediumValueCheck = SearchParameter(xmlDoc, "MediumValueCheck")
                MediumValueCheckSeconds = SearchParameter(xmlDoc, "MediumValueCheckSeconds")

            End If

            ' Example: all ten present with Simulate True returns True while leaving every field
            ' as it was.
            Import = (Not ParameterError)

        Catch ex As Exception
            ' The Catch does not assign Import, so any exception yields False.
            Log(ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Builds a _Name element holding the ten current settings as text children, in the same order
    ''' the registry writer uses, so the result can be read back by Import.
    ''' </summary>
    Function Export() As XmlElement
        Try
            Dim xmlDoc As New System.Xml.XmlDocument()
            Dim xmlroot As XmlElement
            ' The root is created in a temporary document but never appended to it. A caller
            ' placing it into another document has to import the node first, because XmlDocument
            ' rejects nodes owned by a different document.
            xmlroot = xmlDoc.CreateElement(_Name)
            CreateAppendElement(xmlroot, "HardwareCheck", HardwareCheck)
            CreateAppendElement(xmlroot, "HardwareCheckSeconds", HardwareCheckSeconds)
            CreateAppendElement(xmlroot, "SoftwareCheck", SoftwareCheck)
            CreateAppendElement(xmlroot, "SoftwareCheckSeconds", SoftwareCheckSeconds)
            CreateAppendElement(xmlroot, "ProcessesCheck", ProcessesCheck)
            CreateAppendElement(xmlroot, "ProcessesCheckSeconds", ProcessesCheckSeconds)
            CreateAppendElement(xmlroot, "ServicesCheck", ServicesCheck)
            CreateAppendElement(xmlroot, "ServicesCheckSeconds", ServicesCheckSeconds)
            CreateAppendElement(xmlroot, "MediumValueCheck", MediumValueCheck)
            CreateAppendElement(xmlroot, "MediumValueCheckSeconds", MediumValueCheckSeconds)

            Export = xmlroot

        Catch ex As Exception
            ' A failure shows a message box instead of logging, and Export then returns Nothing.
            MsgBox(ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Runs a WQL query against the root\CIMV2 namespace and returns the resulting collection, or
    ''' Nothing after logging when the query fails. Callers must check for Nothing.
    ''' </summary>
    Public Function ExecuteWMIQuery(ByVal wmiQuery As String) As System.Management.ManagementObjectCollection
        Dim wmiCol As ManagementObjectCollection
        Dim wmi As ManagementObjectSearcher = Nothing

        Try
            wmi = New ManagementObjectSearcher("root\CIMV2", wmiQuery)

            ' Get runs the query synchronously and returns the collection that is handed back to
            ' the caller.
            wmiCol = wmi.Get()

            Return wmiCol
        Catch ex As Exception
            Log(ex.ToString)
            Return Nothing
        Finally
            ' The Finally block disposes the searcher on both the success path and the failure
            ' path, after the return value has already been chosen.
            If Not wmi Is Nothing Then wmi.Dispose()
        End Try
    End Function

End Module
