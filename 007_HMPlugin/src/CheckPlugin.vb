Imports System.Threading
Imports System.Globalization
Imports System.Reflection
''' <summary>
''' Exposes the page fault check to the host through the PluginMGMT.Check_Plugin interface.
''' </summary>
Public Class CheckPlugin
    Implements PluginMGMT.Check_Plugin


    Sub New()

        ' Infinite due time and period keep the timer idle until TimerStart arms it.
        CheckTimer = New System.Threading.Timer(AddressOf TimerFire, Nothing, Timeout.Infinite, Timeout.Infinite)
        ' This is the name of the host executable's assembly, not this plugin's.
        CallerNamespace = System.Reflection.Assembly.GetEntryAssembly().GetName.Name
        ' Define Some Initial Default Values
        LastTime = DateAdd(DateInterval.Day, -1, Now)
        LastResult = 0
        _VerboseLogging = False
        ' False makes the first CheckNow read the stored settings before checking.
        LoadedParameters = False
        ' CheckSeconds is also the divisor that turns the page fault change into a per-second
        ' rate, so it must not be zero.
        CheckSeconds = 600
        CheckEnabled = True
        LoggingEnabled = False
        '  Clear the DateTimeFormatInfo for en-US.  
        myDTFI = New CultureInfo("en-US", False).DateTimeFormat
        ' Name will describe Check Type
        _Name = "CheckDisk"
        Hostname = System.Environment.MachineName.ToString
        Return
    End Sub

#Region " Plugin base Info properties "

    ' Each Plugin should have Name Property
    Public Property Name() As String Implements PluginMGMT.Check_Plugin.Name
        Get
            Return _Name
        End Get
        Set(ByVal Value As String)
            _Name = Value
        End Set
    End Property


    ' Used by the web Interface

    ' Each Plugin should have LastStatus Property
    Public ReadOnly Property LastStatus() As Integer Implements PluginMGMT.Check_Plugin.LastStatus
        Get
            Return GetLastStatus()
        End Get
    End Property

    ' Each Plugin should have last result details Property
    Public ReadOnly Property LastStatusDetails() As String Implements PluginMGMT.Check_Plugin.LastStatusDetails
        Get
            Return GetLastStatusDetails()
        End Get
    End Property

    ' Each Plugin should have last Check time Property
    Public ReadOnly Property LastCheckTime() As System.DateTime Implements PluginMGMT.Check_Plugin.LastCheckTime
        Get
            Return GetLastCheckTime()
        End Get
    End Property

    ' Each Plugin should have an Icon which will show up in the webinterface
    Public ReadOnly Property Icon() As Drawing.Image Implements PluginMGMT.Check_Plugin.Icon
        Get
            Return CheckIcon()
        End Get
    End Property
#End Region
#Region " Plugin Config properties / Import / Export "

    ' Each Plugin should have an fields list Property
    Public ReadOnly Property FieldsList() As String(,) Implements PluginMGMT.Check_Plugin.FieldsList
        Get
            Return GetFieldsList()
        End Get
    End Property

    ' Allow turning on or off debug logging
    Public Property VerboseLogging() As Boolean Implements PluginMGMT.Check_Plugin.VerboseLogging
        Get
            Return _VerboseLogging
        End Get
        Set(ByVal Value As Boolean)
            _VerboseLogging = Value
        End Set
    End Property
#End Region
#Region " Exposed Methods "

    ' Show the About box

    Sub About() Implements PluginMGMT.Check_Plugin.About
        Dim frm As New frmAbout
        ' Modal, so this call blocks until the user closes the box.
        frm.ShowDialog()
    End Sub


    ' Used by the webinterface:

    ' Show the Configure box

    Sub Configure() Implements PluginMGMT.Check_Plugin.Configure
        Dim Configform As New FrmConfigure
        Configform.ShowDialog()
    End Sub


    ' Perform Check (in process)

    Function CheckNow() As Integer Implements PluginMGMT.Check_Plugin.CheckNow
        ' Settings are loaded lazily, once, before the first in-process check.
        If Not LoadedParameters Then ReadValues()
        RunCheck(True)
    End Function


    ' Starts periodic check using timer

    Sub StartCheck() Implements PluginMGMT.Check_Plugin.StartCheck
        TimerStart()
    End Sub


    ' Stops periodic check using timer

    Public Sub StopCheck() Implements PluginMGMT.Check_Plugin.StopCheck
        TimerStop()
    End Sub


    ' Imports parameters from config file

    ' Simulate provides a dry run with returning true if running silent. False, if settings are needed.
    ' The Gui will check the return value, notify the user or ignore it as needed.
    Function ImportParameters(ByVal FileName As String, Optional ByVal Simulate As Boolean = False) As Boolean Implements PluginMGMT.Check_Plugin.ImportParameters
        ' With Simulate set this is a dry run, and the result only tells the GUI whether settings
        ' are needed.
        Dim ReturnVal As Boolean = Import(FileName, Simulate)
        ' Settings are persisted only for a real import that succeeded.
        If Not Simulate And ReturnVal Then WriteValues()
        Return ReturnVal
    End Function


    ' Exports parameters to configuration file

    Function ExportParameters() As System.Xml.XmlElement Implements PluginMGMT.Check_Plugin.ExportParameters
        Return Export()
    End Function

#End Region
End Class
