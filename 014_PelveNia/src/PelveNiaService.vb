Imports System.ServiceProcess
Imports PelveNia.Common

<Assembly: System.Reflection.AssemblyVersion("4.0.0.0")>
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("Service.Tests")>

''' <summary>
''' The service "PelveNia" (run by mono-service): OnStart hands Worker.DoWork its own thread and
''' returns; OnStop and OnShutdown end it and every check it started.
''' </summary>
Public Class PelveNiaService
    Inherits ServiceBase

    Private m_Worker As New Worker

    Public Sub New()
        ServiceName = "PelveNia"
        CanShutdown = True
    End Sub

    Shared Sub Main()
        ServiceBase.Run(New PelveNiaService)
    End Sub

    ''' <summary>
    ''' A start parameter -v or -verbose turns on verbose logging, as in the console.
    ''' </summary>
    Protected Overrides Sub OnStart(ByVal args() As String)
        Version = System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString
        For Each Arg As String In args
            If UCase(Arg) = "-V" Or UCase(Arg) = "-VERBOSE" Then VerboseLogging = True
        Next
        TextFileLogging("Starting PelveNia service " & Version)
        Dim WorkThread As New Threading.Thread(AddressOf m_Worker.DoWork)
        WorkThread.Start()
    End Sub

    Protected Overrides Sub OnStop()
        StopChecks()
    End Sub

    Protected Overrides Sub OnShutdown()
        StopChecks()
    End Sub

    Private Sub StopChecks()
        m_Worker.StopWork()
        If Not PluginMgmtObj Is Nothing Then
            For id As Integer = 0 To PluginMgmtObj.Plugins.Count - 1
                Try
                    PluginMgmtObj.Plugins.Item(id).StopCheck()
                Catch ex As Exception
                    TextFileLogging("PluginStopCheck Service:" & ex.ToString)
                End Try
            Next
        End If
        If Not objImportConfig Is Nothing Then AddOn.ImportConfiguration.StopCheck()
        If Not objAssetMgmt Is Nothing Then objAssetMgmt.StopCheck()
        TextFileLogging("PelveNia service stopped")
    End Sub

End Class
