' Adapts the plugin to the host's Check_Plugin interface. The constructor creates a timer that
' does not fire and sets defaults: a 600-second check interval, checks enabled, logging off, and
' en-US date formatting. Each read-only property calls a matching Get function or CheckIcon.
' StartCheck and StopCheck arm and disarm the timer. CheckNow loads parameters lazily on its first
' call before running a check.
Imports PluginMGMT
Imports HM_Plugin.CheckNetwork
Imports System
Imports System.Math
Imports System.Management
Imports System.Xml
Imports System.Threading
Imports System.Windows.Forms
Imports System.Reflection

Public Class CheckPlugin
    Implements Check_Plugin

    Public Sub New()
        ' A due time and period of -1 leave the timer disarmed, so TimerFire cannot run until
        ' TimerStart changes it.
        CheckTimer = New System.Threading.Timer(New TimerCallback(AddressOf TimerFire), Nothing, -1, -1)
        Dim newAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetEntryAssembly
        ' CallerNamespace takes the name of the process's entry assembly, not the name of this
        ' plugin assembly.
        CallerNamespace = newAssembly.GetName.Name
        ' LastTime starts one day before construction rather than at the current time.
        LastTime = DateAdd(DateInterval.Day, -1, Now)
        LastResult = 0
        _VerboseLogging = False
        LoadedParameters = False
        CheckSeconds = 600
        CheckEnabled = True
        LoggingEnabled = False
        ' False ignores the user's overrides, so date formatting uses the stock en-US pattern
        ' whatever the machine's culture is.
        myDTFI = New System.Globalization.CultureInfo("en-US", False).DateTimeFormat
        Hostname = System.Environment.MachineName.ToString()
    End Sub

    Public Property Name() As String Implements Check_Plugin.Name
        Get
            Return _Name
        End Get
        Set(ByVal Value As String)
            _Name = Value
        End Set
    End Property

    Public ReadOnly Property LastStatus() As Integer Implements Check_Plugin.LastStatus
        Get
            LastStatus = GetLastStatus()
        End Get
    End Property

    Public ReadOnly Property LastStatusDetails() As String Implements Check_Plugin.LastStatusDetails
        Get
            LastStatusDetails = GetLastStatusDetails()
        End Get
    End Property

    Public ReadOnly Property LastCheckTime() As Date Implements Check_Plugin.LastCheckTime
        Get
            LastCheckTime = GetLastCheckTime()
        End Get
    End Property

    Public ReadOnly Property Icon() As Image Implements Check_Plugin.Icon
        Get
            Icon = CheckIcon()
        End Get
    End Property

    Public ReadOnly Property FieldsList() As String(,) Implements Check_Plugin.FieldsList
        Get
            FieldsList = GetFieldsList()
        End Get
    End Property

    Public Property VerboseLogging() As Boolean Implements Check_Plugin.VerboseLogging
        Get
            VerboseLogging = _VerboseLogging
        End Get
        Set(ByVal Value As Boolean)
            _VerboseLogging = Value
        End Set
    End Property

    Public Sub About() Implements Check_Plugin.About
        Dim plugin_info As New frmAbout
        plugin_info.ShowDialog()
    End Sub

    Public Sub Configure() Implements Check_Plugin.Configure
        Dim plugin_conf As New FrmConfigure
        plugin_conf.ShowDialog()
    End Sub

    ''' <summary>
    ''' No value is assigned to the function, so callers always receive the Integer default 0.
    ''' </summary>
    Public Function CheckNow() As Integer Implements Check_Plugin.CheckNow
        ' ReadValues runs only while LoadedParameters is False.
        If Not LoadedParameters Then : ReadValues() : End If

        RunCheck(True)
    End Function

    Public Sub StartCheck() Implements Check_Plugin.StartCheck
        GetHostname()
        TimerStart()
    End Sub

    Public Sub StopCheck() Implements Check_Plugin.StopCheck
        TimerStop()
    End Sub

    Public Function ImportParameters(ByVal FileName As String, Optional ByVal Simulate As Boolean = False) As Boolean _
                    Implements Check_Plugin.ImportParameters

        Dim rVal As Boolean = Import(FileName, Simulate)

        ' Values are persisted only after a real (not simulated) import that succeeded; a
        ' simulated import only reports whether the file would load.
        If ((Not Simulate) And (rVal)) Then : WriteValues() : End If

        Return rVal
    End Function

    Public Function ExportParameters() As System.Xml.XmlElement Implements Check_Plugin.ExportParameters
        Return Export()
    End Function

End Class
