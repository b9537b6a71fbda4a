' Adapts the backup check to the PluginMGMT.Check_Plugin interface used by the host. The
' constructor sets defaults and creates a timer that stays idle until StartCheck arms it through
' TimerStart, and StopCheck disarms it again. Status, details, check time, icon, field list and
' export are all read from Module1, so this class keeps little state of its own beyond the name
' and the verbose flag. CheckNow runs one check on demand and loads the stored settings first if
' they are not loaded yet.
Imports System.Threading
Imports Microsoft.Win32
Imports System
Imports System.Runtime.InteropServices
Public Class CheckPlugin
    Implements PluginMGMT.Check_Plugin


    Public Overloads Property Name() As String Implements PluginMGMT.Check_Plugin.Name
        Get
            Return CType(_Name, String)
        End Get
        Set(ByVal Value As String)
            _Name = Value
        End Set
    End Property


    Sub New()
        ' Both due time and period are Infinite, so the timer exists but does not fire until it is
        ' changed.
        CheckTimer = New Timer(AddressOf TimerFire, Nothing, Timeout.Infinite, Timeout.Infinite)
        ' Takes the name of the host's entry executable, not of this plugin's own assembly.
        CallerNamespace = System.Reflection.Assembly.GetEntryAssembly.GetName.Name
        LastTime = DateAdd(DateInterval.Day, -1, Now)
        LastResult = 0
        _VerboseLogging = False
        LoadedParameters = False
        CheckSeconds = 60
        CheckEnabled = True
        LoggingEnabled = False
        ' US English date format with user overrides turned off, so dates come out the same
        ' whatever the machine's regional settings are.
        myDTFI = New System.Globalization.CultureInfo("en-US", False).DateTimeFormat
        Hostname = System.Environment.MachineName.ToString
    End Sub

    Public ReadOnly Property LastStatus() As Integer Implements PluginMGMT.Check_Plugin.LastStatus
        Get
            Return Module1.GetLastStatus
        End Get
    End Property

    Public ReadOnly Property LastStatusDetails() As String Implements PluginMGMT.Check_Plugin.LastStatusDetails
        Get
            Return Module1.GetLastStatusDetails
        End Get
    End Property

    Public ReadOnly Property LastCheckTime() As Date Implements PluginMGMT.Check_Plugin.LastCheckTime
        Get
            Return Module1.GetLastCheckTime
        End Get
    End Property

    Public ReadOnly Property Icon() As System.Drawing.Image Implements PluginMGMT.Check_Plugin.Icon
        Get
            Return Module1.CheckIcon()
        End Get
    End Property


    Public ReadOnly Property FieldsList() As String(,) Implements PluginMGMT.Check_Plugin.FieldsList
        Get
            Return Module1.GetFieldsList()
        End Get
    End Property

    Public Property VerboseLogging() As Boolean Implements PluginMGMT.Check_Plugin.VerboseLogging
        Get
            Return _VerboseLogging
        End Get
        Set(ByVal Value As Boolean)
            _VerboseLogging = Value
        End Set
    End Property

    Public Sub About() Implements PluginMGMT.Check_Plugin.About
        Dim dlg As New frmAbout
        dlg.ShowDialog()
    End Sub

    Public Sub Configure() Implements PluginMGMT.Check_Plugin.Configure
        Dim dlg As New FrmConfigure
        dlg.ShowDialog()
    End Sub

    Public Function CheckNow() As Integer Implements PluginMGMT.Check_Plugin.CheckNow
        'perform check
        If Not LoadedParameters Then
            ' Stored settings are read here only while LoadedParameters is still False.
            Module1.ReadValues()
        End If
        Module1.RunCheck(True)
        ' Nothing converts to 0 for an Integer return, so this always returns 0.
        Return Nothing
    End Function

    Public Sub StartCheck() Implements PluginMGMT.Check_Plugin.StartCheck
        'Start Thread check
        GetHostname()
        TimerStart()
    End Sub

    Public Sub StopCheck() Implements PluginMGMT.Check_Plugin.StopCheck
        'Stop Thread Check
        TimerStop()
    End Sub

    Public Function ImportParameters(ByVal FileName As String, Optional ByVal Simulate As Boolean = False _
                                     ) As Boolean Implements PluginMGMT.Check_Plugin.ImportParameters
        Dim res As Boolean
        ' Res and res name the same variable, since Visual Basic ignores case in names.
        Res = Import(FileName, Simulate)
        ' Settings are saved only after a real import that succeeded; a simulated run only returns
        ' Import's result.
        If Not Simulate And Res Then
            Module1.WriteValues()
        End If
        Return (res)
    End Function

    Public Function ExportParameters() As System.Xml.XmlElement Implements PluginMGMT.Check_Plugin.ExportParameters
        Return (Module1.Export())
    End Function
End Class
