Imports PelveNia.Common.clsGeneric
Imports PelveNia.Common

Imports System.Threading
Imports System.EventLog
Imports PluginMGMT

''' <summary>
''' Runs the service work on its own thread: DoWork starts everything and StopWork ends that thread.
''' </summary>
Public Class Worker


    'private member used to hold the Thread that will be running our
    'main worker method
    Private m_thMain As System.Threading.Thread
    'private member used to tell our main loop when to bail out
    Private m_booMustStop As Boolean = False
    Dim objVNC As New clsVNC
    '########################################################################################
    '                    Method: StopWork() - Public
    '
    'Description: This method should be called when you want to stop
    '               the service from processing any more work.
    'Called By:
    'Calls:        Thread.Join
    'Parameters:    None
    'Returns:       Nothing
    '########################################################################################
    Public Sub StopWork()
        Try
            'indicate that our main worker method must stop
            Me.m_booMustStop = True
            If Not m_thMain Is Nothing Then
                'wait for the main worker thread to stop, up to the
                'maximum amount of time we give a service to process
                'a Stop, Shutdown, or Init command
                If Not m_thMain.Join(100) Then
                    ' When StopWork is called from DoWork, m_thMain is the calling thread itself.
                    ' Join cannot succeed, so the thread aborts itself. The abort lands in the
                    ' Catch below and is raised again on leaving it, reaching DoWork's own
                    ' handler.
                    m_thMain.Abort()
                End If
            End If
        Catch abort As System.Threading.ThreadAbortException
            'Thread terminated normal
            objVNC.Dispose()
            ' These two steps run only on a thread that is itself being aborted.
            m_thMain = Nothing
        Catch ex As Exception
            TextFileLogging("Service:" & ex.ToString)
            EventLogging(ex.ToString, "Medium", 204)
        End Try
    End Sub
    '########################################################################################
    '                    Method: DoWork() - Public
    '
    'Description: This method should loop to perform the Service tasks and
    '               will be executed on a dedicated thread.  It runs when a Start
    '               Service is called.  It needs to check the m_booMustStop variable
    '               frequently to determine when it should return.  If your work
    '               involves some looping, walking collection lists, etc, then
    '               check this variable regularly in your loop to see whether a
    '               command has been recieved from the service to exit.  If so,
    '               free resources and exit the functions.
    'Called By:   started by mainService (Service Class modual)
    'Calls:        Nothing
    'Parameters:   None
    'Returns:       Nothing

    '########################################################################################
    '########################################################################################
    Public Sub DoWork()

        ' Order matters: the licence decides the edition, and the edition gates both the
        ' Pro add-ons and which plugins start.
        Try
            Dim id As Integer
            Dim LiceanceRead As Boolean = False

            ' Stored so that StopWork can join or abort this thread. Before this point StopWork
            ' only sets the flag.
            m_thMain = Thread.CurrentThread()
            m_thMain.Name = "Worker Thread"

            ' The host name must be read before the licence check, because the server-side check
            ' passes it to IsValid.
            SetHostnameParameter()
            m_HostName = ReadHostName

            Common.clsLiceance.Initialize()

            ' Client side needs the licence to be both unexpired and registered. Server side
            ' depends on a configured config server; without one the licence stays unread.
            If clsLiceance.LiceanceVerificationAt = PelveNia.Common.clsLiceance.VerificationAt.Local Then
                If clsLiceance.IsExpired = False And clsLiceance.IsRegistred = True Then
                    LiceanceRead = True
                End If
            Else
                If SetupLoggerService() Then
                    Try
                        ' Any web service failure is treated as an invalid licence, so the service
                        ' falls back to the Free edition.
                        LiceanceRead = objHMLogger.IsValid(m_HostName)
                    Catch ex As Exception
                        LiceanceRead = False
                        TextFileLogging("Web service gives error when retriving Registration Info " & vbCrLf & ex.Message)
                    End Try

                End If
            End If


            ' Valid client-side licence → Lite, valid server-side → Pro, otherwise
            ' Free. clsFeatureLockUnlock is kept equal because CheckFeature gates each plugin
            ' below.
            If LiceanceRead Then
                If clsLiceance.LiceanceVerificationAt = clsLiceance.VerificationAt.Local Then
                    clsLiceance.HMVersion = clsLiceance.Version.Lite
                    clsFeatureLockUnlock.HMVersion = clsLiceance.Version.Lite
                ElseIf clsLiceance.LiceanceVerificationAt = clsLiceance.VerificationAt.Server Then
                    clsLiceance.HMVersion = Common.clsLiceance.Version.Pro
                    clsFeatureLockUnlock.HMVersion = clsLiceance.Version.Pro
                End If

            Else
                clsLiceance.HMVersion = clsLiceance.Version.Free
                clsFeatureLockUnlock.HMVersion = clsLiceance.Version.Free
                TextFileLogging("Registration information can not be validate starting PelveNia Free version !!")
            End If

            ' A plugin that fails to load ends the process through ErrorLoadingPlugin.
            PluginMgmtObj = New PluginEngine
            PluginMgmtObj.LoadPlugins()

            'LOAD DEFAULT AND PREVIOUS PARAMETERS IF PREVIOUSLY READ PARAMETERS IN FROM REGISTRY IF PRESENT
            If Not ProcessNotification.NotifProcEngObj.ReadParameters() Then ProcessNotification.NotifProcEngObj.LoadDefaultParameters()
            ' Notification settings are loaded before plugins start, so the first alerts already
            ' use the stored or default settings.
            If Not ProcessNotification.EmailNotifObj.ReadParameters() Then ProcessNotification.EmailNotifObj.LoadDefaultParameters()
            If Not ProcessNotification.SMSNotifObj.ReadParameters() Then ProcessNotification.SMSNotifObj.LoadDefaultParameters()
            If Not ProcessNotification.NETSENDNotifObj.ReadParameters() Then ProcessNotification.NETSENDNotifObj.LoadDefaultParameters()
            If Not ProcessNotification.ScriptNotifObj.ReadParameters() Then ProcessNotification.ScriptNotifObj.LoadDefaultParameters()

            If Common.clsLiceance.HMVersion = clsLiceance.Version.Pro Then

                ' CheckImport runs while DoReset is False; it becomes True only after the import.
                DoReset = False

                objAssetMgmt = New AddOn.AssetMgmt
                objImportConfig = New AddOn.ImportConfiguration

                'Loading configuration XML files into registry
                objImportConfig.CheckImport()
                DoReset = True
                'Start checks

                AddOn.ImportConfiguration.StartCheck()
                objAssetMgmt.StartCheck()
                LogConfigGroup(Version)
                Dim act As New ActionManager
                act.LogLastSystemAction()
                act = Nothing
                Try
                    If objVNC.RunVNCOnStartup Then
                        Dim Password As String = objVNC.Password
                        objVNC.Password = Password
                        objVNC.StartVNCServer()
                    End If
                    ' Checked even when VNC was not started on startup.
                    If objVNC.ErrorMessage <> "" Then
                        TextFileLogging(objVNC.ErrorMessage)
                    End If
                Catch ex As Exception
                    TextFileLogging(ex.ToString)
                End Try

            End If
            'Start Plugins
            For id = 0 To PluginMgmtObj.Plugins.Count - 1
                Try
                    ' Plugins the current edition does not unlock are skipped. Each plugin has its
                    ' own Try, so one failure does not stop the rest.
                    If clsFeatureLockUnlock.CheckFeature(PluginMgmtObj.Plugins.Item(id).Name) Then
                        PluginMgmtObj.Plugins.Item(id).VerboseLogging = VerboseLogging
                        PluginMgmtObj.Plugins.Item(id).StartCheck()
                    End If

                Catch ex As Exception
                    EventLogging(ex.ToString, "Medium", 204)
                    TextFileLogging("PluginStartCheck Service:" & ex.ToString)
                End Try
            Next

            ' DoWork does not loop: once every plugin is started it ends its own thread through
            ' StopWork.
            StopWork()
        Catch abort As System.Threading.ThreadAbortException
            'Thread terminated normal
        Catch ex As Exception
            TextFileLogging("Service:" & ex.ToString)
            EventLogging(ex.ToString, "Medium", 204)
            StopWork()
        End Try
    End Sub

    ''' <summary>
    ''' Returns False with LoggingEnabled False when no config server is set.
    ''' </summary>
    Private Function SetupLoggerService() As Boolean
        Try
            ' Assigns the module-level ConfigServer.
            ConfigServer = ReadConfigServer()
            If ConfigServer = "" Then
                LoggingEnabled = False
                Return False
            End If
            ReadProxyParameters()

            objHMLogger = New HMLogger.Service(ConfigServer)

            LoggingEnabled = True
            ' Parses as (Trim(x) = "") = False, i.e. both address and port are non-blank.
            If Trim(_ProxyAddress) = "" = False And Trim(_ProxyPort) = "" = False Then
                ' A non-numeric port throws here and the function returns False, even though
                ' objHMLogger and LoggingEnabled are already set.
                Dim proxyServer As New Net.WebProxy(_ProxyAddress, CInt(_ProxyPort))
                objHMLogger.Proxy = proxyServer
                If _ProxyAuthenticated = True Then
                    Dim nc As New Net.NetworkCredential(_ProxyUser, _ProxyPassword)
                    objHMLogger.Proxy.Credentials = nc
                End If
            End If
            Return True
        Catch ex As Exception
            TextFileLogging(ex.ToString)
            Return False
        End Try
    End Function

End Class
