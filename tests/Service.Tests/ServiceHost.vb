Imports System.IO
Imports System.Net
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Makes PelveNia.exe the entry assembly of the test AppDomain (its Main returns at once outside
''' mono-service), so the add-ons' reflection joins reach the service's own modules; and listens on
''' 127.0.0.1 as the agents' server (ConfigServer): GetConfiguration.aspx answers Configuration,
''' Service.asmx records each SOAP call and answers "Success".
''' </summary>
Module ServiceHost
    Public ReadOnly Dir As String = AppDomain.CurrentDomain.BaseDirectory
    Public Configuration As String = "<Config/>"
    Public ReadOnly Calls As New List(Of String)
    Private m_Listener As HttpListener
    Public ServerName As String

    Sub Start()
        If Reflection.Assembly.GetEntryAssembly() Is Nothing Then AppDomain.CurrentDomain.ExecuteAssembly(Path.Combine(Dir, "PelveNia.exe"))
        If m_Listener Is Nothing Then
            Dim Probe As New Sockets.TcpListener(IPAddress.Loopback, 0)
            Probe.Start() : ServerName = "127.0.0.1:" & CType(Probe.LocalEndpoint, IPEndPoint).Port : Probe.Stop()
            m_Listener = New HttpListener
            m_Listener.Prefixes.Add("http://" & ServerName & "/")
            m_Listener.Start()
            Dim Serve As New Thread(AddressOf ServeRequests) With {.IsBackground = True}
            Serve.Start()
        End If
        ' What SetupLoggerService does for a configured server.
        PelveNia.Logging.LoggingEnabled = True
        PelveNia.Module1.objHMLogger = New PelveNia.HMLogger.Service(ServerName)
        PelveNia.Module1.m_HostName = PelveNia.Common.clsGeneric.ReadHostName()
        SyncLock Calls : Calls.Clear() : End SyncLock
    End Sub

    Private Sub ServeRequests()
        Do
            Dim Context As HttpListenerContext = m_Listener.GetContext()
            Dim Body As String = New StreamReader(Context.Request.InputStream).ReadToEnd()
            Dim Answer As String = Configuration
            If Context.Request.Url.AbsolutePath.EndsWith("Service.asmx") Then
                Dim Action As String = Context.Request.Headers("SOAPAction").Trim(""""c).Replace("http://tempuri.org/", "")
                SyncLock Calls : Calls.Add(Action & " " & Body) : End SyncLock
                Dim Result As String = IIf(Action = "IsValid", "false", "Success")
                Answer = "<?xml version=""1.0"" encoding=""utf-8""?><soap:Envelope xmlns:soap=""http://schemas.xmlsoap.org/soap/envelope/""><soap:Body><" & Action & "Response xmlns=""http://tempuri.org/""><" & Action & "Result>" & Result & "</" & Action & "Result></" & Action & "Response></soap:Body></soap:Envelope>"
                Context.Response.ContentType = "text/xml; charset=utf-8"
            End If
            Dim Bytes() As Byte = Text.Encoding.UTF8.GetBytes(Answer)
            Context.Response.OutputStream.Write(Bytes, 0, Bytes.Length)
            Context.Response.Close()
        Loop
    End Sub

    ''' <summary>
    ''' The first recorded call of Action whose body holds Text, waiting up to Seconds for it.
    ''' </summary>
    Function WaitForCall(ByVal Action As String, ByVal Text As String, Optional ByVal Seconds As Integer = 20) As String
        For i As Integer = 1 To Seconds * 10
            SyncLock Calls
                For Each C As String In Calls
                    If C.StartsWith(Action & " ") AndAlso C.Contains(Text) Then Return C
                Next
            End SyncLock
            Thread.Sleep(100)
        Next
        Return Nothing
    End Function
End Module
