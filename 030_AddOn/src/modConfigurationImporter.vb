' Manages importing configuration from a remote server. ImportConfiguration exposes the check
' settings as properties over shared state, runs a one-time startup import in CheckImport, and
' drives a timer through StartCheck and StopCheck. Downloads go through clsConfigImporter, which
' reads proxy settings from the registry, requests the configuration for Hostname over HTTP,
' parses the reply as XML and saves it in the application's base directory. The downloader reports
' back through its return string: a file path on success, "NoUpdate" when the server sent an empty
' reply, or an empty string when the request failed. DownloadConfigFile turns the last two into
' exceptions.
Imports System.Net
Imports System.Text
Imports System.Net.NetworkInformation
Imports System.IO
Imports System.Data.Odbc
Imports System.Drawing.Imaging
Imports System.Drawing
Imports System.Net.Mail
Imports System.Xml
Imports System.Runtime.InteropServices
Public Class ImportConfiguration

    ''' <summary>
    ''' _Name also forms part of the registry path written by CheckImport, so it should be set
    ''' before that runs.
    ''' </summary>
    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal Value As String)
            _Name = Value
        End Set
    End Property

    Shared Sub StartCheck()
        TimerStart()
    End Sub

    Shared Sub StopCheck()
        TimerStop()
    End Sub

    ''' <summary>
    ''' With Simulate True, only ImportConfig runs and nothing is persisted. Otherwise WriteValues
    ''' runs only when the import reports success.
    ''' </summary>
    Function ImportParameters(ByVal FileName As String, Optional ByVal Simulate As Boolean = False) As Boolean
        Dim Result As Boolean
        Result = ImportConfig(FileName, Simulate)
        If Simulate = False And Result = True Then
            WriteValues()
        End If
        Return Result
    End Function

    Function ExportParameters() As XmlElement
        Return Export()
    End Function

    Property Enabled() As Boolean
        Get
            Return CheckEnabled
        End Get
        Set(ByVal Value As Boolean)
            CheckEnabled = Value
        End Set
    End Property

    Property CheckUrl() As String
        Get
            Return ConfigServer
        End Get
        Set(ByVal Value As String)
            ConfigServer = Value
        End Set
    End Property

    Property CheckMinutes() As Integer
        Get
            ' The division is floating point and is converted back to Integer on return, so 600
            ' seconds gives 10, and 90 seconds gives 1.5, which rounds to 2.
            Return CheckSeconds / 60
        End Get
        Set(ByVal Value As Integer)
            ' Only the upper bound is checked. For example, 1440 stores 86400 seconds, and 30
            ' stores 1800.
            If Value > 1440 Then
                Throw New System.ArgumentException("CheckMinutes can not greater then 1440 (1 Day) !!")
            End If
            CheckSeconds = Value * 60
        End Set
    End Property

    Property ImportWhenServiceStart() As Boolean
        Get
            Return ForceAtStartUp
        End Get
        Set(ByVal Value As Boolean)
            ForceAtStartUp = Value
        End Set
    End Property

    Property ConfigurationName() As String
        Get
            Return defaultConfiguration
        End Get
        Set(ByVal Value As String)
            defaultConfiguration = Value
        End Set
    End Property

    Property AliasForHostName() As String
        Get
            Return HostNameAlias
        End Get
        Set(ByVal Value As String)
            HostNameAlias = Value
        End Set
    End Property

    Property PrefixForHostName() As String
        Get
            Return HostnamePrefix
        End Get
        Set(ByVal Value As String)
            HostnamePrefix = Value
        End Set
    End Property

    Function ReadParameters() As Boolean
        ReadValues()
        Return True
    End Function

    Function SaveParameters() As Boolean
        WriteValues()
    End Function

    Sub LoadDefaultParameters()
        ConfigServer = ""
        ' 14400 seconds is 240 minutes through CheckMinutes. This differs from the 600 seconds set
        ' by the constructor.
        CheckSeconds = 14400
        CheckEnabled = False
        ForceAtStartUp = False
        DefaultConfiguration = ""
    End Sub

#Region "CheckImport"
    ''' <summary>
    ''' Returns True both when there is nothing to do and after a forced import. It returns False
    ''' only when an exception was caught and logged.
    ''' </summary>
    Function CheckImport() As Boolean
        Dim Result As Boolean = False
        Try
            GetHostname()
            ReadValues()
            ' With no server configured, the import is skipped and reported as success.
            If ConfigServer = "" Then
                Result = True
                Exit Try
            End If
            If ForceAtStartUp = False Then
                Result = True
                Exit Try
            End If
            If ForceAtStartUp = True Then
                ' An empty configuration name is temporarily replaced by "Default" for RunCheck,
                ' then restored so the stored setting stays empty.
                If defaultConfiguration = "" Then
                    defaultConfiguration = "Default"
                End If
                RunCheck(False)
                If defaultConfiguration = "Default" Then
                    defaultConfiguration = ""
                End If
                ' Writing False to the registry and clearing the flag makes the forced import
                ' happen once, not at every start.
                WriteStringValue("HKEY_LOCAL_MACHINE\SOFTWARE\PelveNia\AddOn\" & _Name & "\ForceAtStartup", False)
                ForceAtStartUp = False
                Result = True
            End If
        Catch e As Exception
            Log(e.ToString)
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Returns the saved file path. It throws when the server name is empty, when the server
    ''' answered with nothing ("NoUpdate"), or when the download failed (empty result).
    ''' </summary>
    Function DownloadConfigFile(ByVal ServerName As String, Optional ByVal ConfigName As String = "") As String
        If ServerName = "" Then
            Throw New ArgumentException("Specify Server Name")
        End If
        Dim Result As String = ""
        Dim Loader As New clsConfigImporter
        Result = Loader.DownLoadConfiguration(ServerName, ConfigName, "HMInterfaceConfigFile.XML")
        If Result <> "" Then
            If Result <> "NoUpdate" Then
                Return Result
            Else
                Throw New Exception("No Update found for the current Client on Server")
            End If

        Else
            Throw New Exception("Can not download configuration from Server")
        End If
    End Function

    Sub New()
        ' Due time and period are both Infinite, so TimerFire is not called until the timer is
        ' changed.
        CheckTimer = New Threading.Timer(AddressOf TimerFire, Nothing, Threading.Timeout.Infinite, Threading.Timeout.Infinite)
        CallerNameSpace = System.Reflection.Assembly.GetEntryAssembly.GetName.Name
        Hostname = "Localhost"
        LoadedParameters = False
        CheckSeconds = 600
        CheckEnabled = True
        ' useUserOverride False keeps date formatting fixed to en-US regardless of the machine's
        ' user settings.
        myDTFI = New System.Globalization.CultureInfo("en-US", False).DateTimeFormat
    End Sub

#End Region


End Class

Friend Class clsConfigImporter


#Region "HttpDownload"
    ''' <summary>
    ''' Proxy settings, filled from the registry by ReadProxyParameter before each download.
    ''' </summary>
    Dim _ProxyAuthenticated As Boolean = False
    Dim _ProxyAddress As String = ""
    Dim _ProxyPort As String = ""
    Dim _ProxyUser As String = ""
    Dim _ProxyPassword As String = ""
    Dim CheckForUpdate As Boolean = False
    ''' <summary>
    ''' Maps the ByRef path from DownloadConfigurationFile to the result. On success it is the saved
    ''' file path. If the path is unchanged, the reply was empty, giving "NoUpdate". If the path was
    ''' replaced by the exception text, the result stays "". Exceptions before the download also
    ''' give "".
    ''' </summary>
    Function DownLoadConfiguration(ByVal ConfigServer As String, Optional ByVal DefaultConfiguration As String = "", Optional ByVal configFileName As String = "") As String
        Dim Result As String = ""
        Try
            ReadProxyParameter()
            Dim DownloadToPath As String = System.AppDomain.CurrentDomain.BaseDirectory.ToString
            Dim oldPath As String = DownloadToPath
            ' An empty name falls back to "HMConfig.XML". DownloadConfigFile always passes its own
            ' name.
            If configFileName = "" Then
                configFileName = "HMConfig.XML"
            End If
            If DownloadConfigurationFile(Hostname, ConfigServer, DownloadToPath, DefaultConfiguration, configFileName) = True Then
                Result = DownloadToPath
            Else
                If oldPath = DownloadToPath Then
                    Result = "NoUpdate"
                End If
            End If
        Catch e As Exception
            Log(e.ToString)
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' On success, DownloadToPath is replaced by the full saved path. On an exception, it is
    ''' replaced by the exception text and False is returned. On an empty reply, it is left as
    ''' passed and False is returned.
    ''' </summary>
    Private Function DownloadConfigurationFile(ByVal Hostname As String, ByVal ConfigServer As String, ByRef DownloadToPath As String, ByVal DefaultConfiguration As String, ByVal configFileName As String) As Boolean
        Dim GetStringUrl As String
        Dim Success As Boolean = False
        Dim responseToString As String

        Dim UrlRequest As System.Net.WebRequest = Nothing
        Dim UrlResponse As System.Net.WebResponse = Nothing
        Dim FileStm As FileStream = Nothing
        Dim STReader As StreamReader = Nothing

        Try

            ' The query always carries HostName, and adds ConfigurationName only when one was
            ' given.
            If DefaultConfiguration <> "" Then
                GetStringUrl = "http://" & ConfigServer & "/HMLogger/GetConfiguration.aspx?HostName=" & Hostname & "&ConfigurationName=" & DefaultConfiguration
            Else
                GetStringUrl = "http://" & ConfigServer & "/HMLogger/GetConfiguration.aspx?HostName=" & Hostname
            End If

            UrlRequest = System.Net.WebRequest.Create(GetStringUrl)

            ' A proxy is used only when both address and port are non-blank. A non-numeric port
            ' makes CInt throw, which lands in the Catch block.
            If Trim(_ProxyAddress) <> "" And Trim(_ProxyPort) <> "" Then
                Dim wp As New System.Net.WebProxy(_ProxyAddress, CInt(_ProxyPort))
                UrlRequest.Proxy = wp
                ' Credentials are attached only when the registry flag says the proxy needs
                ' authentication.
                If _ProxyAuthenticated Then
                    Dim wpc As New NetworkCredential(_ProxyUser, _ProxyPassword)
                    UrlRequest.Proxy.Credentials = wpc

                End If
            End If

            UrlResponse = UrlRequest.GetResponse
            ' The response body is decoded as UTF-8 regardless of any charset the server declares.
            STReader = New StreamReader(UrlResponse.GetResponseStream, System.Text.Encoding.UTF8)
            responseToString = STReader.ReadToEnd

            If responseToString <> "" Then
                Dim filepath As String
                filepath = Path.Combine(DownloadToPath, configFileName)
                ' Any earlier copy is removed before the new XML is written to the same name.
                If File.Exists(filepath) Then
                    File.Delete(filepath)
                End If
                Dim xmldoc As New XmlDocument
                ' With no resolver, external DTDs and entities referenced by the downloaded XML
                ' are not fetched.
                xmldoc.XmlResolver = Nothing
                ' Parsing and re-saving means only well-formed XML reaches disk. Malformed content
                ' throws and goes to the Catch block.
                xmldoc.LoadXml(responseToString)
                xmldoc.Save(filepath)
                DownloadToPath = filepath
                Success = True
            End If

            UrlRequest.Abort()
            UrlResponse.Close()
            If Not FileStm Is Nothing Then
                FileStm.Close()
                FileStm = Nothing
            End If

            STReader.Close()

            UrlRequest = Nothing
            UrlResponse = Nothing
            FileStm = Nothing
            STReader = Nothing


        Catch e As Exception

            ' Each object is released only if it was created before the failure, since the
            ' exception can occur at any step.
            If Not UrlRequest Is Nothing Then
                UrlRequest.Abort()
                UrlRequest = Nothing
            End If

            If Not UrlResponse Is Nothing Then
                UrlResponse.Close()
                UrlResponse = Nothing
            End If

            If Not FileStm Is Nothing Then
                FileStm.Close()
                FileStm = Nothing
            End If

            If Not STReader Is Nothing Then
                STReader.Close()
                STReader = Nothing
            End If

            DownloadToPath = e.ToString
            Success = False
            ' The URL is logged with the exception so the failing request can be identified.
            Log(e.ToString & vbCrLf & "URL: " & GetStringUrl)

        End Try

        Return Success

    End Function

    ''' <summary>
    ''' Passes each proxy field to ReadValue with its registry path under the update-check key. It
    ''' is called at the start of every DownLoadConfiguration, so registry changes apply to the next
    ''' download.
    ''' </summary>
    Private Function ReadProxyParameter()
        Dim RegKey As String

        RegKey = "HKLM\SOFTWARE\PelveNia\CheckForUpdate\ProxyAuthenticated"
        ReadValue(RegKey, _ProxyAuthenticated)

        RegKey = "HKLM\SOFTWARE\PelveNia\CheckForUpdate\ProxyAddress"
        ReadValue(RegKey, _ProxyAddress)

        RegKey = "HKLM\SOFTWARE\PelveNia\CheckForUpdate\ProxyPort"
        ReadValue(RegKey, _ProxyPort)

        RegKey = "HKLM\SOFTWARE\PelveNia\CheckForUpdate\ProxyUser"
        ReadValue(RegKey, _ProxyUser)

        RegKey = "HKLM\SOFTWARE\PelveNia\CheckForUpdate\ProxyPassword"
        ReadValue(RegKey, _ProxyPassword)


    End Function
#End Region
End Class
