Imports System.Xml

''' <summary>
''' The VNC add-on: runs x11vnc on this machine's display with the stored password, and a VNC
''' viewer. Settings live under HKLM\SOFTWARE\PelveNia\AddOn\VNC; failures go to ErrorMessage.
''' A server started here keeps running after Dispose; StopVNCServer stops it from any instance.
''' </summary>
Public Class clsVNC
    Implements IDisposable

    Private Const RegPath As String = "HKLM\SOFTWARE\PelveNia\AddOn\VNC\"
    Private m_Password As String = ""
    Private m_RunVNCOnStartup As Boolean = False
    Private m_ErrorMessage As String = ""
    Private m_Viewer As Process = Nothing

    Public Sub New()
        RegistryFunctions.ReadValue(RegPath & "Password", m_Password)
        RegistryFunctions.ReadValue(RegPath & "RunOnStartup", m_RunVNCOnStartup)
    End Sub

    Private ReadOnly Property PasswordFile() As String
        Get
            Return IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "vnc.passwd")
        End Get
    End Property

    Private ReadOnly Property PidFile() As String
        Get
            Return IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "vnc.pid")
        End Get
    End Property

    ''' <summary>
    ''' Setting the password also writes it to the server's password file.
    ''' </summary>
    Public Property Password() As String
        Get
            Return m_Password
        End Get
        Set(ByVal Value As String)
            m_Password = Value
            If Run("x11vnc", "-storepasswd " & Quote(Value) & " " & Quote(PasswordFile), True) Is Nothing Then
                m_ErrorMessage = "Could not store the VNC Server password"
            End If
        End Set
    End Property

    Public Property RunVNCOnStartup() As Boolean
        Get
            Return m_RunVNCOnStartup
        End Get
        Set(ByVal Value As Boolean)
            m_RunVNCOnStartup = Value
        End Set
    End Property

    Public Property ErrorMessage() As String
        Get
            Return m_ErrorMessage
        End Get
        Set(ByVal Value As String)
            m_ErrorMessage = Value
        End Set
    End Property

    Public Sub StartVNCServer()
        If Not IO.File.Exists(PasswordFile) Then
            m_ErrorMessage = "VNC Server password is not set"
            Exit Sub
        End If
        StopVNCServer()
        Dim Server As Process = Run("x11vnc", "-display " & Display() & " -rfbauth " & Quote(PasswordFile) & " -forever -shared -localhost -quiet", False)
        If Server Is Nothing OrElse Server.WaitForExit(1500) Then
            m_ErrorMessage = "VNC Server could not be started on display " & Display()
        Else
            IO.File.WriteAllText(PidFile, Server.Id.ToString())
        End If
    End Sub

    Public Sub StopVNCServer()
        Try
            If Not IO.File.Exists(PidFile) Then Exit Sub
            Dim Server As Process = Process.GetProcessById(CInt(IO.File.ReadAllText(PidFile)))
            If Server.ProcessName.StartsWith("x11vnc") Then
                Server.Kill()
                Server.WaitForExit(5000)
            End If
        Catch ex As ArgumentException
            ' Already gone.
        Catch ex As Exception
            m_ErrorMessage = "VNC Server could not be stopped: " & ex.Message
            Exit Sub
        End Try
        IO.File.Delete(PidFile)
    End Sub

    Public Sub StartVNCViewer()
        m_Viewer = Run("xtigervncviewer", "-passwd " & Quote(PasswordFile) & " 127.0.0.1", False)
        If m_Viewer Is Nothing Then m_ErrorMessage = "VNC Viewer could not be started"
    End Sub

    Public Sub StopVNCViewer()
        Try
            If Not m_Viewer Is Nothing AndAlso Not m_Viewer.HasExited Then m_Viewer.Kill()
            m_Viewer = Nothing
        Catch ex As Exception
            m_ErrorMessage = "VNC Viewer could not be stopped: " & ex.Message
        End Try
    End Sub

    Public Sub WriteParameters()
        RegistryFunctions.WriteStringValue(RegPath & "Password", m_Password)
        RegistryFunctions.WriteStringValue(RegPath & "RunOnStartup", CStr(m_RunVNCOnStartup))
    End Sub

    Public Function Export() As XmlElement
        Dim Doc As New XmlDocument
        Dim Root As XmlElement = Doc.CreateElement("VNC")
        XMLFunctions.XMLFunction.CreateAppendElement(Root, "Password", m_Password)
        XMLFunctions.XMLFunction.CreateAppendElement(Root, "RunOnStartup", CStr(m_RunVNCOnStartup))
        Return Root
    End Function

    ''' <summary>
    ''' True when the file holds both VNC settings; they are applied unless Simulate.
    ''' </summary>
    Public Function Import(ByVal FileName As String, Optional ByVal Simulate As Boolean = False) As Boolean
        Try
            Dim Doc As New XmlDocument
            Doc.XmlResolver = Nothing
            Doc.Load(FileName)
            Dim NewPassword As String = XMLFunctions.XMLFunction.SearchParameter(Doc, "VNC/Password")
            Dim RunOnStartup As String = XMLFunctions.XMLFunction.SearchParameter(Doc, "VNC/RunOnStartup")
            If NewPassword = "**Error**" Or RunOnStartup = "**Error**" Then Return False
            If Not Simulate Then
                Password = NewPassword
                m_RunVNCOnStartup = CBool(RunOnStartup)
            End If
            Return True
        Catch ex As Exception
            m_ErrorMessage = ex.Message
            Return False
        End Try
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not m_Viewer Is Nothing Then m_Viewer.Dispose()
        m_Viewer = Nothing
    End Sub

    Private Shared Function Display() As String
        Dim Value As String = Environment.GetEnvironmentVariable("DISPLAY")
        If Value = "" Then Value = ":0"
        Return Value
    End Function

    Private Shared Function Quote(ByVal Value As String) As String
        Return """" & Value.Replace("""", "\""") & """"
    End Function

    ''' <summary>
    ''' Starts a program; with Wait, Nothing unless it ends with code 0.
    ''' </summary>
    Private Shared Function Run(ByVal FileName As String, ByVal Arguments As String, ByVal Wait As Boolean) As Process
        Try
            Dim Info As New ProcessStartInfo(FileName, Arguments)
            Info.UseShellExecute = False
            Info.RedirectStandardOutput = Wait
            Info.RedirectStandardError = Wait
            Dim P As Process = Process.Start(Info)
            If Wait Then
                P.StandardOutput.ReadToEnd()
                P.WaitForExit()
                If P.ExitCode <> 0 Then Return Nothing
            End If
            Return P
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

End Class
