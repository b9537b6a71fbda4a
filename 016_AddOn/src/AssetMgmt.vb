Imports System.Management
Imports System.Threading
Imports System.Xml
Imports Microsoft.Win32

''' <summary>
''' The asset management add-on: the host creates it, calls StartCheck and StopCheck, and the console
''' reads and writes its settings. The inventory comes from WMI and the registry and goes to the
''' host's Logging.LogAssets through clsGeneric.
''' </summary>
Public Class AssetMgmt

    Sub New()
        CallerNamespace = System.Reflection.Assembly.GetEntryAssembly.GetName.Name
        myDTFI = New System.Globalization.CultureInfo("en-US", False).DateTimeFormat
        HardwareCheckTimer = New Timer(AddressOf HardwareTimerFire, Nothing, Timeout.Infinite, Timeout.Infinite)
        SoftwareCheckTimer = New Timer(AddressOf SoftwareTimerFire, Nothing, Timeout.Infinite, Timeout.Infinite)
        ProcessesCheckTimer = New Timer(AddressOf ProcessesTimerFire, Nothing, Timeout.Infinite, Timeout.Infinite)
        ServicesCheckTimer = New Timer(AddressOf ServicesTimerFire, Nothing, Timeout.Infinite, Timeout.Infinite)
        MediumValueCheckTimer = New Timer(AddressOf MediumValueTimerFire, Nothing, Timeout.Infinite, Timeout.Infinite)
    End Sub

    Sub StartCheck()
        TimerStart()
    End Sub

    Sub StopCheck()
        TimerStop()
    End Sub

    ''' <summary>
    ''' Volume serial number of the first local disk, or "" when WMI gives none.
    ''' </summary>
    Public Shared Function GetHDDSerialNo() As String
        Try
            For Each Disk As ManagementObject In ExecuteWMIQuery("Select VolumeSerialNumber from Win32_LogicalDisk Where DriveType = 3")
                Return Disk("VolumeSerialNumber").ToString()
            Next
        Catch ex As Exception
        End Try
        Return ""
    End Function

    Public Shared Function ExecuteWMIQuery(ByVal wmiQuery As String) As ManagementObjectCollection
        Return Module1.ExecuteWMIQuery(wmiQuery)
    End Function

#Region "Settings"
    Function ReadParameters() As Boolean
        ReadValues_AssetMgmt()
        Return LoadedParameters
    End Function

    Function SaveParameters() As Boolean
        WriteValues_AssetMgmt()
        Return True
    End Function

    Sub LoadDefaultParameters()
        HardwareCheck = True : SoftwareCheck = True : ProcessesCheck = True : ServicesCheck = True : MediumValueCheck = True
        HardwareCheckSeconds = 14400 : SoftwareCheckSeconds = 14400 : ProcessesCheckSeconds = 14400
        ServicesCheckSeconds = 14400 : MediumValueCheckSeconds = 14400
    End Sub

    Function ImportParameters(ByVal FileName As String, Optional ByVal Simulate As Boolean = False) As Boolean
        Dim Result As Boolean = Import(FileName, Simulate)
        If Simulate = False And Result = True Then WriteValues_AssetMgmt()
        Return Result
    End Function

    Function ExportParameters() As XmlElement
        Return Export()
    End Function

    ''' <summary>
    ''' The host's stored inventory for "Hardware" or "Software", or Nothing.
    ''' </summary>
    Function GetData(ByVal CheckName As String) As DataTable
        Dim dSet As DataSet = New clsGeneric().GetLogData(CheckName)
        If dSet Is Nothing OrElse dSet.Tables.Count = 0 Then Return Nothing
        Return dSet.Tables(0)
    End Function

    Property EnabledHardwareCheck() As Boolean
        Get
            Return HardwareCheck
        End Get
        Set(ByVal Value As Boolean)
            HardwareCheck = Value
        End Set
    End Property

    Property EnabledSoftwareCheck() As Boolean
        Get
            Return SoftwareCheck
        End Get
        Set(ByVal Value As Boolean)
            SoftwareCheck = Value
        End Set
    End Property

    Property EnabledProcessesCheck() As Boolean
        Get
            Return ProcessesCheck
        End Get
        Set(ByVal Value As Boolean)
            ProcessesCheck = Value
        End Set
    End Property

    Property EnabledServicesCheck() As Boolean
        Get
            Return ServicesCheck
        End Get
        Set(ByVal Value As Boolean)
            ServicesCheck = Value
        End Set
    End Property

    Property EnabledMediumValueCheck() As Boolean
        Get
            Return MediumValueCheck
        End Get
        Set(ByVal Value As Boolean)
            MediumValueCheck = Value
        End Set
    End Property

    Property CheckMinutesHardware() As Integer
        Get
            Return HardwareCheckSeconds / 60
        End Get
        Set(ByVal Value As Integer)
            HardwareCheckSeconds = Value * 60
        End Set
    End Property

    Property CheckMinutesSoftware() As Integer
        Get
            Return SoftwareCheckSeconds / 60
        End Get
        Set(ByVal Value As Integer)
            SoftwareCheckSeconds = Value * 60
        End Set
    End Property

    Property CheckMinutesProcesses() As Integer
        Get
            Return ProcessesCheckSeconds / 60
        End Get
        Set(ByVal Value As Integer)
            ProcessesCheckSeconds = Value * 60
        End Set
    End Property

    Property CheckMinutesServices() As Integer
        Get
            Return ServicesCheckSeconds / 60
        End Get
        Set(ByVal Value As Integer)
            ServicesCheckSeconds = Value * 60
        End Set
    End Property

    Property CheckMinutesMediumValue() As Integer
        Get
            Return MediumValueCheckSeconds / 60
        End Get
        Set(ByVal Value As Integer)
            MediumValueCheckSeconds = Value * 60
        End Set
    End Property
#End Region

#Region "Inventory"
    ''' <summary>
    ''' A one-table DataSet with the given columns, all text.
    ''' </summary>
    Private Shared Function NewTable(ByVal TableName As String, ByVal ParamArray Columns() As String) As DataTable
        Dim dSet As New DataSet
        Dim Table As DataTable = dSet.Tables.Add(TableName)
        For Each Column As String In Columns
            Table.Columns.Add(Column, GetType(String))
        Next
        Return Table
    End Function

    Private Shared Function Text(ByVal Row As ManagementBaseObject, ByVal PropertyName As String) As String
        Dim Value As Object = Row(PropertyName)
        If Value Is Nothing Then Return ""
        Return Value.ToString()
    End Function

    Public Class Hardware
        Sub CheckHardware()
            Dim Table As DataTable = NewTable("Hardware", "HWName", "HWInfo", "Notes")
            For Each Row As ManagementObject In ExecuteWMIQuery("Select Name, NumberOfLogicalProcessors from Win32_Processor")
                Table.Rows.Add("Processor", Text(Row, "Name"), Text(Row, "NumberOfLogicalProcessors") & " logical processors")
            Next
            For Each Row As ManagementObject In ExecuteWMIQuery("Select Manufacturer, Model, TotalPhysicalMemory from Win32_ComputerSystem")
                Table.Rows.Add("Computer", Text(Row, "Manufacturer") & " " & Text(Row, "Model"), "")
                Table.Rows.Add("Memory", Text(Row, "TotalPhysicalMemory"), "bytes")
            Next
            For Each Row As ManagementObject In ExecuteWMIQuery("Select Caption, Version from Win32_OperatingSystem")
                Table.Rows.Add("Operating System", Text(Row, "Caption"), Text(Row, "Version"))
            Next
            For Each Row As ManagementObject In ExecuteWMIQuery("Select DeviceID, Size from Win32_LogicalDisk Where DriveType = 3")
                Table.Rows.Add("Disk " & Text(Row, "DeviceID"), Text(Row, "Size"), "bytes")
            Next
            For Each Row As ManagementObject In ExecuteWMIQuery("Select Name, MACAddress from Win32_NetworkAdapter")
                Table.Rows.Add("Network Adapter", Text(Row, "Name"), Text(Row, "MACAddress"))
            Next
            Call New clsGeneric().LogAssets("Hardware", Table.DataSet)
        End Sub
    End Class

    ''' <summary>
    ''' Installed programs as the registry's Uninstall keys list them; names starting with KB are
    ''' hot fixes.
    ''' </summary>
    Public Class Software
        Sub CheckSoftware()
            Dim Table As DataTable = NewTable("Software", "SWName", "Producer", "Version", "Notes", "IsHotFix")
            Dim Uninstall As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall")
            If Not Uninstall Is Nothing Then
                For Each KeyName As String In Uninstall.GetSubKeyNames()
                    Dim Program As RegistryKey = Uninstall.OpenSubKey(KeyName)
                    Dim Name As String = CStr(Program.GetValue("DisplayName", ""))
                    If Name <> "" Then
                        Table.Rows.Add(Name, CStr(Program.GetValue("Publisher", "")), CStr(Program.GetValue("DisplayVersion", "")), "", CStr(Name Like "KB*" Or KeyName Like "KB*"))
                    End If
                Next
            End If
            Call New clsGeneric().LogAssets("Software", Table.DataSet)
        End Sub
    End Class

    Public Class Processes
        Sub CheckProcesses()
            Dim Table As DataTable = NewTable("Processes", "ProcessName", "PageFault", "MemoryUsage", "CPUUsage", "ProcessID")
            For Each Row As ManagementObject In ExecuteWMIQuery("Select Name, PageFaults, WorkingSetSize, UserModeTime, KernelModeTime, ProcessId from Win32_Process")
                ' CPU time in seconds: the WMI times count 100-nanosecond units.
                Dim CPUSeconds As Double = (CDbl(Text(Row, "UserModeTime")) + CDbl(Text(Row, "KernelModeTime"))) / 10000000.0
                Table.Rows.Add(Text(Row, "Name"), Text(Row, "PageFaults"), Text(Row, "WorkingSetSize"), CPUSeconds.ToString("0.##", Globalization.CultureInfo.InvariantCulture), Text(Row, "ProcessId"))
            Next
            Call New clsGeneric().LogAssets("Processes", Table.DataSet)
        End Sub
    End Class

    Public Class Services
        Sub CheckServices()
            Dim Table As DataTable = NewTable("Services", "ServiceName", "Description", "Status", "StartUpType")
            For Each Row As ManagementObject In ExecuteWMIQuery("Select Name, Description, State, StartMode from Win32_Service")
                Table.Rows.Add(Text(Row, "Name"), Text(Row, "Description"), Text(Row, "State"), Text(Row, "StartMode"))
            Next
            Call New clsGeneric().LogAssets("Services", Table.DataSet)
        End Sub
    End Class

    ''' <summary>
    ''' One utilisation value (or one per disk) sent as a UtilizationInfo row. The medium values
    ''' average three samples taken a second apart.
    ''' </summary>
    Public Class Utilization
        Private Const Samples As Integer = 3

        Sub CheckUtilization(ByVal ValueType As String)
            Dim Table As DataTable = NewTable("UtilizationInfo", "ValueType", "Value", "ID")
            Select Case ValueType
                Case "CPUMediumUtilization"
                    Table.Rows.Add(ValueType, Medium(AddressOf CPULoad).ToString("0"), "0")
                Case "TotalRAM"
                    For Each Row As ManagementObject In ExecuteWMIQuery("Select TotalVisibleMemorySize from Win32_OperatingSystem")
                        Table.Rows.Add(ValueType, Text(Row, "TotalVisibleMemorySize"), "0")
                    Next
                Case "CurrentRAMUtilization"
                    Table.Rows.Add(ValueType, RAMLoad().ToString("0"), "0")
                Case "MediumRAMUtilization"
                    Table.Rows.Add(ValueType, Medium(AddressOf RAMLoad).ToString("0"), "0")
                Case "MediumNetworkTraffic"
                    Table.Rows.Add(ValueType, Medium(AddressOf NetworkBytesPerSecond).ToString("0"), "0")
                Case "TotalHD", "HDFreeSpace"
                    For Each Row As ManagementObject In ExecuteWMIQuery("Select DeviceID, Size, FreeSpace from Win32_LogicalDisk Where DriveType = 3")
                        Table.Rows.Add(ValueType, Text(Row, IIf(ValueType = "TotalHD", "Size", "FreeSpace")), Text(Row, "DeviceID"))
                    Next
                Case "HMServiceStartTime"
                    Table.Rows.Add(ValueType, Process.GetCurrentProcess().StartTime.ToString(myDTFI), "0")
            End Select
            Call New clsGeneric().LogAssets("UtilizationInfo", Table.DataSet)
        End Sub

        Private Function Medium(ByVal Sample As Func(Of Double)) As Double
            Dim Sum As Double = 0
            For i As Integer = 1 To Samples
                Sum += Sample()
                If i < Samples Then Thread.Sleep(1000)
            Next
            Return Sum / Samples
        End Function

        Private Function CPULoad() As Double
            Dim Sum As Double = 0, Count As Integer = 0
            For Each Row As ManagementObject In ExecuteWMIQuery("Select LoadPercentage from Win32_Processor")
                Sum += CDbl(Text(Row, "LoadPercentage")) : Count += 1
            Next
            Return IIf(Count = 0, 0, Sum / Count)
        End Function

        Private Function RAMLoad() As Double
            For Each Row As ManagementObject In ExecuteWMIQuery("Select TotalVisibleMemorySize, FreePhysicalMemory from Win32_OperatingSystem")
                Dim Total As Double = CDbl(Text(Row, "TotalVisibleMemorySize"))
                Return (Total - CDbl(Text(Row, "FreePhysicalMemory"))) * 100 / Total
            Next
            Return 0
        End Function

        ''' <summary>
        ''' Bytes per second over all interfaces, from two readings of the raw counters.
        ''' </summary>
        Private Function NetworkBytesPerSecond() As Double
            Dim Before As Double = NetworkBytes()
            Thread.Sleep(1000)
            Return NetworkBytes() - Before
        End Function

        Private Function NetworkBytes() As Double
            Dim Sum As Double = 0
            For Each Row As ManagementObject In ExecuteWMIQuery("Select BytesTotalPersec from Win32_PerfRawData_Tcpip_NetworkInterface")
                Sum += CDbl(Text(Row, "BytesTotalPersec"))
            Next
            Return Sum
        End Function
    End Class
#End Region

End Class
