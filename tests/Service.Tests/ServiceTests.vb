Imports System.IO
Imports System.Text.RegularExpressions
Imports PelveNia.Common

''' <summary>
''' One test per service job (S1-S8). S1 runs PelveNia.exe under mono-service; the others run the
''' service's modules in this AppDomain, whose entry assembly is PelveNia (ServiceHost). S5-S8 sit
''' behind the edition: each test sets the Pro edition itself, as DoWork does for a valid licence.
''' </summary>
Public Class ServiceTests

    Private Shared Sub SetEdition(ByVal Edition As clsLiceance.Version)
        clsLiceance.HMVersion = Edition
        clsFeatureLockUnlock.HMVersion = Edition
    End Sub

    Private Shared Function LogText() As String
        Dim LogFile As String = Path.Combine(ServiceHost.Dir, "log.txt")
        Return IIf(File.Exists(LogFile), File.ReadAllText(LogFile), "")
    End Function

    <Fact>
    Public Sub S1_RunsUnderMonoServiceInTheFreeEditionAndStopsOnSigterm()
        Dim LockFile As String = Path.Combine(Path.GetTempPath(), "pelvenia-service-test.lock")
        Dim Offset As Integer = LogText().Length
        File.Delete(LockFile)
        Process.Start("mono-service", "-l:" & LockFile & " -d:" & ServiceHost.Dir & " PelveNia.exe").WaitForExit()
        For i As Integer = 1 To 100
            If LogText().Substring(Offset).Contains("PelveNia Free version") Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Dim Pid As String = File.ReadAllText(LockFile).Trim()
        Assert.Contains("Registration information can not be validate starting PelveNia Free version", LogText().Substring(Offset))
        Process.Start("kill", "-TERM " & Pid).WaitForExit()
        For i As Integer = 1 To 150
            If Not Directory.Exists("/proc/" & Pid) Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Assert.False(Directory.Exists("/proc/" & Pid))
        Assert.Contains("PelveNia service stopped", LogText().Substring(Offset))
    End Sub

    <Fact>
    Public Sub S2_APlugInResultIsWrittenToTheLogAndSentToTheServer()
        ServiceHost.Start()
        PelveNia.Logging.VerboseLogging = True
        Try
            ' The plug-ins' own join: <entry assembly>.Logging.Log2DB by reflection.
            Reflection.Assembly.GetEntryAssembly.GetType("PelveNia.Logging").GetMethod("Log2DB").Invoke(Nothing, New Object() {"host", "CheckDisk", 2, "disk / is full", New String(,) {{"FreeSpace", "Number", "12"}}})
            Assert.Contains("Actually logging: host - CheckDisk=Critical - disk / is full", LogText())
            Assert.Contains("<Value>12</Value>", ServiceHost.WaitForCall("Log", "disk / is full"))
        Finally
            PelveNia.Logging.VerboseLogging = False
        End Try
    End Sub

    Private Shared Function WaitForText(ByVal FileName As String, ByVal Text As String) As String
        For i As Integer = 1 To 100
            If File.Exists(FileName) AndAlso File.ReadAllText(FileName).Contains(Text) Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Return IIf(File.Exists(FileName), File.ReadAllText(FileName), "")
    End Function

    <Fact>
    Public Sub S3_AFailureIsNotifiedByLogFileEMailNetSendAndScript()
        ServiceHost.Start()
        Dim Marker As String = Path.GetTempFileName() : File.Delete(Marker)
        Dim Script As String = Path.GetTempFileName()
        File.WriteAllText(Script, "echo ""$1"" > " & Marker & vbLf)
        Dim CheckName As String = "CheckDisk" & Guid.NewGuid.ToString("N")
        Dim Subject As String = "host - " & CheckName & ": CRITICAL"
        With PelveNia.ProcessNotification.NotifProcEngObj
            .Rule = 1
            .LoggingFile = Path.GetTempFileName()
        End With
        With PelveNia.ProcessNotification.EmailNotifObj
            .Enabled = True
            .SMTPServer = "127.0.0.1"
            .ReceiverAddress = "administrator@localhost"
        End With
        With PelveNia.ProcessNotification.NETSENDNotifObj
            .Enabled = True
            .ReceiverAddress = "adminpc"
        End With
        With PelveNia.ProcessNotification.ScriptNotifObj
            .Enabled = True
            .ScriptPath = "/bin/sh"
            .ScriptArguments = Script & " %S %M"
        End With
        Try
            ' The plug-ins' own join: <entry assembly>.ProcessNotification by reflection.
            Reflection.Assembly.GetEntryAssembly.GetType("PelveNia.ProcessNotification").GetMethod("ProcessNotificationEngine").Invoke(Nothing, New Object() {"host", CheckName, 2, 2, Now, CheckName & " disk / is full", False})
            Assert.Contains(Subject, File.ReadAllText(PelveNia.ProcessNotification.NotifProcEngObj.LoggingFile))
            Assert.Equal(Subject, File.ReadAllText(Marker).Trim())
            Assert.Contains("Subject: " & Subject, WaitForText("/var/lib/pelvenia-smtp/mail/mailbox", Subject))
            Assert.Contains("adminpc" & vbTab & CheckName & " disk / is full", WaitForText("/var/lib/pelvenia-outside/netsend-messages.txt", CheckName))
        Finally
            PelveNia.ProcessNotification.EmailNotifObj.LoadDefaultParameters()
            PelveNia.ProcessNotification.NETSENDNotifObj.LoadDefaultParameters()
            PelveNia.ProcessNotification.ScriptNotifObj.LoadDefaultParameters()
            PelveNia.ProcessNotification.NotifProcEngObj.LoadDefaultParameters()
        End Try
    End Sub

    <Fact>
    Public Sub S3_AFailureIsNotifiedBySMSThroughTheGatewayBehindTheProxy()
        ServiceHost.Start()
        Dim Key As String = "HKLM\SOFTWARE\PelveNia\CheckForUpdate\"
        Dim OldAddress As String = "", OldPort As String = ""
        RegistryFunctions.ReadValue(Key & "ProxyAddress", OldAddress)
        RegistryFunctions.ReadValue(Key & "ProxyPort", OldPort)
        RegistryFunctions.WriteStringValue(Key & "ProxyAddress", "127.0.0.1")
        RegistryFunctions.WriteStringValue(Key & "ProxyPort", "3128")
        Dim CheckName As String = "CheckDisk" & Guid.NewGuid.ToString("N")
        Try
            ' The notifier reads the proxy when the service creates it.
            PelveNia.ProcessNotification.SMSNotifObj = New Notifications.NotifClasses.SMS
            With PelveNia.ProcessNotification.SMSNotifObj
                .Enabled = True
                .SMSUsername = "pelvenia"
                .SMSPassword = "sms-secret"
                .SMSAPIID = "3141592"
                .SMSReceiverNumber = "4915550001"
            End With
            PelveNia.ProcessNotification.NotifProcEngObj.Rule = 1
            Reflection.Assembly.GetEntryAssembly.GetType("PelveNia.ProcessNotification").GetMethod("ProcessNotificationEngineSMS").Invoke(Nothing, New Object() {"host", CheckName, 2, 2, Now, "disk / is full", False})
            Assert.Contains("4915550001" & vbTab & "host - " & CheckName & ": CRITICAL disk / is full", WaitForText("/var/lib/pelvenia-outside/sms-messages.txt", CheckName))
        Finally
            RegistryFunctions.WriteStringValue(Key & "ProxyAddress", OldAddress)
            RegistryFunctions.WriteStringValue(Key & "ProxyPort", OldPort)
            PelveNia.ProcessNotification.SMSNotifObj = New Notifications.NotifClasses.SMS
            PelveNia.ProcessNotification.NotifProcEngObj.LoadDefaultParameters()
        End Try
    End Sub

    <Fact>
    Public Sub S4_AProcessActionFromTheServerKillsTheProcessAndReportsDone()
        ServiceHost.Start()
        Dim Sleeper As Process = Process.Start("sleep", "300")
        Dim ConfigFile As String = Path.GetTempFileName()
        File.WriteAllText(ConfigFile, "<Config><Actions><Action_0><ID>7</ID><HostName>" & Environment.MachineName & "</HostName><Type>Process</Type><Command>Kill</Command><CommandArgs>" & Sleeper.Id & "</CommandArgs></Action_0><NoOfAction>0</NoOfAction></Actions></Config>")
        ' The import add-on hands every downloaded file to <entry assembly>.Importer.
        PelveNia.Importer.ImportConfiguration(ConfigFile)
        Assert.True(Sleeper.WaitForExit(10000))
        Dim Sent As String = ServiceHost.WaitForCall("LogActionResult", "<CommandArgs>" & Sleeper.Id & "</CommandArgs>")
        Assert.Contains("<Result>1</Result>", Sent)
    End Sub

    <Fact>
    Public Sub S5_TheConfigurationFromTheServerIsImportedAtStartup()
        ServiceHost.Start()
        SetEdition(clsLiceance.Version.Pro)
        ServiceHost.Configuration = "<Config><NotificationRules><Rule>3</Rule><TimeOut>5 Hour</TimeOut><LoggingFile></LoggingFile></NotificationRules></Config>"
        Dim Key As String = "HKLM\SOFTWARE\PelveNia\AddOn\ImportConfiguration\"
        Dim OldServer As String = "", OldEnabled As String = "False"
        RegistryFunctions.ReadValue(Key & "ConfigServer", OldServer)
        RegistryFunctions.ReadValue(Key & "CheckEnabled", OldEnabled)
        RegistryFunctions.WriteStringValue(Key & "ConfigServer", ServiceHost.ServerName)
        RegistryFunctions.WriteStringValue(Key & "ForceAtStartup", "True")
        Try
            PelveNia.Module1.objImportConfig = New AddOn.ImportConfiguration
            Assert.True(PelveNia.Module1.objImportConfig.CheckImport())
            Assert.Equal(3, PelveNia.ProcessNotification.NotifProcEngObj.Rule)
            Assert.Equal("5 Hour", PelveNia.ProcessNotification.NotifProcEngObj.TimeOut)
            Dim Stored As String = ""
            RegistryFunctions.ReadValue("HKLM\SOFTWARE\PelveNia\Notification\NotificationRule", Stored)
            Assert.Equal("3", Stored)
        Finally
            RegistryFunctions.WriteStringValue(Key & "ConfigServer", OldServer)
            RegistryFunctions.WriteStringValue(Key & "CheckEnabled", OldEnabled)
            PelveNia.ProcessNotification.NotifProcEngObj.LoadDefaultParameters()
            PelveNia.ProcessNotification.NotifProcEngObj.SaveParameters()
            PelveNia.Module1.objImportConfig = Nothing
            SetEdition(clsLiceance.Version.Free)
        End Try
    End Sub

    <Fact>
    Public Sub S6_TheHardwareInventoryIsSentOnItsTimer()
        ServiceHost.Start()
        SetEdition(clsLiceance.Version.Pro)
        Dim AssetMgmt As New AddOn.AssetMgmt
        PelveNia.Module1.objAssetMgmt = AssetMgmt
        Try
            AssetMgmt.LoadDefaultParameters()
            AssetMgmt.EnabledSoftwareCheck = False
            AssetMgmt.EnabledProcessesCheck = False
            AssetMgmt.EnabledServicesCheck = False
            AssetMgmt.EnabledMediumValueCheck = False
            AssetMgmt.SaveParameters()
            RegistryFunctions.WriteStringValue("HKLM\SOFTWARE\PelveNia\AddOn\AssetMgmt\HardwareCheckSeconds", "1")
            AssetMgmt.StartCheck()
            Dim Sent As String = ServiceHost.WaitForCall("LogAssets", "<HWName>Processor</HWName>")
            Assert.NotNull(Sent)
            Assert.Contains("<CheckName>Hardware</CheckName>", Sent)
        Finally
            AssetMgmt.StopCheck()
            AssetMgmt.LoadDefaultParameters()
            AssetMgmt.SaveParameters()
            PelveNia.Module1.objAssetMgmt = Nothing
            SetEdition(clsLiceance.Version.Free)
        End Try
    End Sub

    <Fact>
    Public Sub S7_TheVNCServerStartsWithTheStoredPasswordAndStops()
        SetEdition(clsLiceance.Version.Pro)
        If Environment.GetEnvironmentVariable("DISPLAY") = "" Then Environment.SetEnvironmentVariable("DISPLAY", ":99")
        Dim OldPassword As String, OldRunOnStartup As Boolean
        Using Console As New clsVNC
            OldPassword = Console.Password : OldRunOnStartup = Console.RunVNCOnStartup
            Console.Password = "pelvenia"
            Console.RunVNCOnStartup = True
            Console.WriteParameters()
        End Using
        Try
            Using objVNC As New clsVNC
                Assert.True(objVNC.RunVNCOnStartup)
                objVNC.Password = objVNC.Password
                objVNC.StartVNCServer()
                Assert.Equal("", objVNC.ErrorMessage)
                Using Client As New Net.Sockets.TcpClient("127.0.0.1", 5900)
                    Dim Banner(11) As Byte
                    Client.GetStream().Read(Banner, 0, 12)
                    Assert.StartsWith("RFB 003.", Text.Encoding.ASCII.GetString(Banner))
                End Using
                objVNC.StopVNCServer()
                Assert.Equal("", objVNC.ErrorMessage)
                Assert.False(File.Exists(Path.Combine(ServiceHost.Dir, "vnc.pid")))
            End Using
        Finally
            Using Console As New clsVNC
                Console.Password = OldPassword
                Console.RunVNCOnStartup = OldRunOnStartup
                Console.WriteParameters()
            End Using
            SetEdition(clsLiceance.Version.Free)
        End Try
    End Sub

    <Fact>
    Public Sub S8_TheHostRegistersItsGroupAndSystemWithTheServer()
        ServiceHost.Start()
        SetEdition(clsLiceance.Version.Pro)
        Try
            PelveNia.Logging.LogConfigGroup("4.0.0.0")
            Dim Sent As String = ServiceHost.WaitForCall("ConfigGroupLog", "<HMClientVersion>4.0.0.0</HMClientVersion>")
            Assert.Matches("<OSName>[^<]+</OSName>", Sent)
            Assert.Contains("<Hostname>", Sent)
        Finally
            SetEdition(clsLiceance.Version.Free)
        End Try
    End Sub

End Class
