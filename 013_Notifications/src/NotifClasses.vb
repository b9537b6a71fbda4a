' Stores the settings for the notification engine and for four delivery channels (e-mail, net send
' messages, an HTTP SMS gateway and an external script), and sends messages through each channel.
' Each nested class keeps its settings in private fields. It offers LoadDefaultParameters to reset
' them, ReadParameters and SaveParameters to mirror them to registry values, and an XML import
' that validates a document before applying it. The channel classes also have a Notify(Subject,
' MessageString) sender, an Icon and a routine that deletes their registry values. Registry, XML,
' image and error-log access all go through the helpers ReadValue, WriteStringValue, DeleteValue,
' SearchParameter, GetImage and TextFileLogging.
Option Explicit On

Imports System.Threading
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports System.Drawing
Imports System.Drawing.Bitmap
Imports GsmLink

Imports System.Xml
Imports System.IO

''' <summary>
''' A container only. The nested classes share no fields, and each one reads and writes its own
''' settings.
''' </summary>
Public Class NotifClasses
    ''' <summary>
    ''' General engine settings: the rule number, the timeout text and an optional log file path,
    ''' plus a logger that appends to that file.
    ''' </summary>
    Public Class ProcessEngine
        ''' <summary>
        ''' Saved to the registry as text through CStr and parsed back with CInt on XML import.
        ''' </summary>
        Private _NotificationRule As Integer = 1
        ''' <summary>
        ''' Free text such as "3 Hour". Nothing in this class parses it, so its format is whatever
        ''' readers of TimeOut expect.
        ''' </summary>
        Private _NotificationTimeOut As String = "3 Hour"
        ''' <summary>
        ''' An empty path turns logging off, because Log returns at once.
        ''' </summary>
        Private _LoggingFile As String = ""

        ''' <summary>
        ''' Restores the same values as the field initialisers, so a new instance and a reset one
        ''' match. Keep both lists in step when adding a setting.
        ''' </summary>
        Public Sub LoadDefaultParameters()
            _NotificationRule = 1
            _NotificationTimeOut = "3 Hour"
            _LoggingFile = ""
        End Sub

        ''' <summary>
        ''' Reads the values in a fixed order and returns False at the first failed read, without
        ''' trying the rest.
        ''' </summary>
        Public Function ReadParameters() As Boolean
            If Not ReadValue("HKLM\SOFTWARE\PelveNia\Notification\NotificationRule", _NotificationRule) Then Return False
            If Not ReadValue("HKLM\SOFTWARE\PelveNia\Notification\NotificationTimeOut", _NotificationTimeOut) Then Return False
            If Not ReadValue("HKLM\SOFTWARE\PelveNia\Notification\LoggingFile", _LoggingFile) Then Return False

            Return True
        End Function

        ''' <summary>
        ''' Writes every value as a string (the rule 1 becomes "1") and returns False at the first
        ''' failed write, skipping the values after it.
        ''' </summary>
        Public Function SaveParameters() As Boolean
            If Not WriteStringValue("HKLM\SOFTWARE\PelveNia\Notification\NotificationRule", CStr(_NotificationRule)) Then Return False
            If Not WriteStringValue("HKLM\SOFTWARE\PelveNia\Notification\NotificationTimeOut", _NotificationTimeOut) Then Return False
            If Not WriteStringValue("HKLM\SOFTWARE\PelveNia\Notification\LoggingFile", _LoggingFile) Then Return False

            Return True
        End Function

        Public Property Rule() As Integer
            Get
                Return _NotificationRule
            End Get
            Set(ByVal value As Integer)
                _NotificationRule = value
            End Set
        End Property

        Public Property TimeOut() As String
            Get
                Return _NotificationTimeOut
            End Get
            Set(ByVal value As String)
                _NotificationTimeOut = value
            End Set
        End Property

        Public Property LoggingFile() As String
            Get
                Return _LoggingFile
            End Get
            Set(ByVal value As String)
                _LoggingFile = value
            End Set
        End Property

        ''' <summary>
        ''' Appends three lines to the log file: the current date and time, the message, and a
        ''' dashed separator. Any failure, such as a bad path or a locked file, is swallowed, so
        ''' logging never interrupts the caller.
        ''' </summary>
        Public Sub Log(ByVal Message As String)
            Try
                If _LoggingFile = "" Then Return
                'Using the FileSystemObject object
                Dim FS
                Dim TextStream

                FS = CreateObject("Scripting.FileSystemObject")
                ' Mode 8 of the FileSystemObject opens the file for appending, and True creates it
                ' if it does not exist yet.
                TextStream = FS.OpenTextFile(_LoggingFile, 8, True)
                TextStream.writeline(Now)
                TextStream.writeline(Message)
                TextStream.writeline("------------------------------------------------------------------------")
                TextStream.Close()

            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Two-pass import. First, each path is looked up and compared with the "**Error**" result.
        ''' Then, only if none gave that result and Simulate is False, the paths are looked up again
        ''' and assigned. With Simulate True the call only reports whether the document is complete
        ''' and changes nothing. An exception is logged and the function ends with its default
        ''' False.
        ''' </summary>
        Public Function ImportParameters(ByRef doc As XmlDocument, Optional ByVal Simulate As Boolean = False) As Boolean
            Try
                Dim Error_Present As Boolean = False

                Dim Str As String = SearchParameter(doc, "NotificationRules/Rule")
                If Str = "**Error**" Then Error_Present = True

                Str = SearchParameter(doc, "NotificationRules/TimeOut")
                If Str = "**Error**" Then Error_Present = True

                Str = SearchParameter(doc, "NotificationRules/LoggingFile")
                If Str = "**Error**" Then Error_Present = True

                ' One bad path blocks every assignment below, so an incomplete document leaves all
                ' three settings as they were.
                If Not Simulate And Not Error_Present Then
                    ' CInt throws on non-numeric text such as "abc". The Catch logs it, and the
                    ' function then returns False.
                    _NotificationRule = CInt(SearchParameter(doc, "NotificationRules/Rule"))
                    _NotificationTimeOut = SearchParameter(doc, "NotificationRules/TimeOut")
                    _LoggingFile = SearchParameter(doc, "NotificationRules/LoggingFile")
                End If

                Return Not Error_Present
            Catch ex As Exception
                TextFileLogging(ex.ToString)
            End Try
        End Function
    End Class

    ''' <summary>
    ''' E-mail channel that sends HTML mail through System.Web.Mail, using a fixed sender, one
    ''' receiver, an SMTP server and optional SMTP authentication.
    ''' </summary>
    Public Class EMail
        Private _SMTPSenderAddress As String = "PelveNia@mydomain.com"
        Private _SMTPSenderName As String = "PelveNia"
        Private _SMTPReceiverAddress As String = "Administrator@mydomain.com"
        Private _SMTPServer As String = "[my smtp server address]"
        ''' <summary>
        ''' When True, Notify adds the authentication configuration fields built from the username
        ''' and password below.
        ''' </summary>
        Private _SMTPAuthenticated As Boolean = False
        Private _SMTPAuthUsername As String = ""
        Private _SMTPAuthPassword As String = ""
        ''' <summary>
        ''' Notify does not check this flag. It only records whether the channel is switched on.
        ''' </summary>
        Private _SMTPEnabled As Boolean = False

        ''' <summary>
        ''' Same values as the field initialisers.
        ''' </summary>
        Public Sub LoadDefaultParameters()
            _SMTPSenderAddress = "PelveNia@mydomain.com"
            _SMTPSenderName = "PelveNia"
            _SMTPReceiverAddress = "Administrator@mydomain.com"
            _SMTPServer = "[my smtp server address]"
            _SMTPAuthenticated = False
            _SMTPAuthUsername = ""
            _SMTPAuthPassword = ""
            _SMTPEnabled = False
        End Sub

        ''' <summary>
        ''' The Boolean fields go through the same ReadValue call as the strings. Reading stops with
        ''' False at the first value that fails.
        ''' </summary>
        Public Function ReadParameters() As Boolean
            If Not ReadValue("HKLM\SOFTWARE\PelveNia\Notification\SMTPSenderAddress", _SMTPSenderAddress) Then Return False
            If Not ReadValue("HKLM\SOFTWARE\PelveNia\Notification\SMTPSenderName", _SMTPSenderName) Then Return False
            If Not ReadValue("HKLM\SOFTWARE\PelveNia\Notification\SMTPReceiverAddress", _SMTPReceiverAddress) Then Return False
            If Not ReadValue("HKLM\SOFTWARE\PelveNia\Notification\SMTPServer", _SMTPServer) Then Return False
            If Not ReadValue("HKLM\SOFTWARE\PelveNia\Notification\SMTPAuthenticated", _SMTPAuthenticated) Then Return False
            If Not ReadValue("HKLM\SOFTWARE\PelveNia\Notification\SMTPAuthUsername", _SMTPAuthUsername) Then Return False
            If Not ReadValue("HKLM\SOFTWARE\PelveNia\Notification\SMTPAuthPassword", _SMTPAuthPassword) Then Return False
            If Not ReadValue("HKLM\SOFTWARE\PelveNia\Notification\SMTPEnabled", _SMTPEnabled) Then Return False

            Return True
        End Function

        ''' <summary>
        ''' Booleans are saved with CStr, which gives "True" or "False"; CBool accepts that text
        ''' again on XML import.
        ''' </summary>
        Public Function SaveParameters() As Boolean
            If Not WriteStringValue("HKLM\SOFTWARE\PelveNia\Notification\SMTPSenderAddress", _SMTPSenderAddress) Then Return False
            If Not WriteStringValue("HKLM\SOFTWARE\PelveNia\Notification\SMTPSenderName", _SMTPSenderName) Then Return False
            If Not WriteStringValue("HKLM\SOFTWARE\PelveNia\Notification\SMTPReceiverAddress", _SMTPReceiverAddress) Then Return False
            If Not WriteStringValue("HKLM\SOFTWARE\PelveNia\Notification\SMTPServer", _SMTPServer) Then Return False
            If Not WriteStringValue("HKLM\SOFTWARE\PelveNia\Notification\SMTPAuthenticated", CStr(_SMTPAuthenticated)) Then Return False
            If Not WriteStringValue("HKLM\SOFTWARE\PelveNia\Notification\SMTPAuthUsername", _SMTPAuthUsername) Then Return False
            If Not WriteStringValue("HKLM\SOFTWARE\PelveNia\Notification\SMTPAuthPassword", _SMTPAuthPassword) Then Return False
            If Not WriteStringValue("HKLM\SOFTWARE\PelveNia\Notification\SMTPEnabled", CStr(_SMTPEnabled)) Then Return False

            Return True
        End Function

        ''' <summary>
        ''' Builds a centred HTML body, addresses the message, adds authentication fields when
        ''' enabled, sends through the configured server and returns True. Any exception during
        ''' building or sending is logged and turns into False.
        ''' </summary>
        Public Function Notify(ByVal Subject As String, ByVal MessageString As String) As Boolean
            Dim mail As New System.Web.Mail.MailMessage()

            Try
                ' Each CRLF becomes <br>, so "Disk full" and "Server A" on two lines show as two
                ' lines in the mail. Other characters, such as < or &, go into the HTML unchanged.
                Dim mailBody As String = "<html><p align='center'><font face='tahoma' size='2'>" & _
                                         MessageString.Replace(vbCrLf, "<br>") & _
                                         "<br><br>Visit&nbsp;" & _
                                         "<a href='http://www.sysnotify.example'>http://www.sysnotify.example</a></font></p></html>"

                mail.To = _SMTPReceiverAddress
                ' Puts the display name in double quotes before the address in angle brackets.
                ' With the name Alerts the From text reads "Alerts" followed by the address in <>.
                mail.From = """" & _SMTPSenderName & """ <" & _SMTPSenderAddress & ">"
                mail.Subject = Subject
                mail.Body = mailBody
                mail.BodyFormat = Web.Mail.MailFormat.Html

                'Add mailer information
                mail.Headers.Add("X-Mailer", "PelveNia (http://www.sysnotify.example)")

                ' These are CDO configuration fields, which System.Web.Mail passes to the CDO
                ' transport. The value 1 for smtpauthenticate selects basic authentication with
                ' the given user name and password.
                If _SMTPAuthenticated Then
                    mail.Fields.Add("http://schemas.microsoft.com/cdo/configuration/smtpauthenticate", "1")
                    mail.Fields.Add("http://schemas.microsoft.com/cdo/configuration/sendusername", _SMTPAuthUsername)
                    mail.Fields.Add("http://schemas.microsoft.com/cdo/configuration/sendpassword", _SMTPAuthPassword)
                End If

                ' SmtpMail.SmtpServer is a shared, process-wide setting. Assigning it just before
                ' each Send makes this instance's server the one used.
                System.Web.Mail.SmtpMail.SmtpServer = _SMTPServer
                System.Web.Mail.SmtpMail.Send(mail)
                Return True
            Catch ex As Exception
                TextFileLogging(ex.ToString())
                Return False
            End Try
        End Function

        Public Property SenderAddress() As String
            Get
                Return _SMTPSenderAddress
            End Get
            Set(ByVal value As String)
                _SMTPSenderAddress = value
            End Set
        End Property

        Public Property SenderName() As String
            Get
                Return _SMTPSenderName
            End Get
            Set(ByVal value As String)
                _SMTPSenderName = value
            End Set
        End Property

        Public Property ReceiverAddress() As String
            Get
                Return _SMTPReceiverAddress
            End Get
            Set(ByVal value As String)
                _SMTPReceiverAddress = value
            End Set
        End Property

        Public Property SMTPServer() As String
            Get
                Return _SMTPServer
            End Get
            Set(ByVal value As String)
                _SMTPServer = value
            End Set
        End Property

        Public Property SMTPAuthenticated() As Boolean
            Get
                Return _SMTPAuthenticated
            End Get
            Set(ByVal value As Boolean)
                _SMTPAuthenticated = value
            End Set
        End Property

        Public Property AuthUsername() As String
            Get
                Return _SMTPAuthUsername
            End Get
            Set(ByVal value As String)
                _SMTPAuthUsername = value
            End Set
        End Property

        Public Property AuthPassword() As String
            Get
                Return _SMTPAuthPassword
            End Get
            Set(ByVal value As String)
                _SMTPAuthPassword = value
            End Set
        End Property

        Public Property Enabled() As Boolean
            Get
                Return _SMTPEnabled
            End Get
            Set(ByVal value As Boolean)
                _SMTPEnabled = value
            End Set
        End Property

        ''' <summary>
        ''' GetImage loads the icon by file name each time the property is read.
        ''' </summary>
        Public ReadOnly Property Icon() As Image
            Get
                Return GetImage("EmailNotification.ico")
            End Get
        End Property

        ''' <summary>
        ''' Removes the eight registry values that SaveParameters writes. The results of DeleteValue
        ''' are not checked.
        ''' </summary>
        Public Sub DeleteParameters()
            DeleteValue("HKLM\SOFTWARE\PelveNia\Notification\SMTPSenderAddress")
            DeleteValue("HKLM\SOFTWARE\PelveNia\Notification\SMTPSenderName")
            DeleteValue("HKLM\SOFTWARE\PelveNia\Notification\SMTPReceiverAddress")
            DeleteValue("HKLM\SOFTWARE\PelveNia\Notification\SMTPServer")
            DeleteValue("HKLM\SOFTWARE\PelveNia\Notification\SMTPAuthenticated")
            DeleteValue("HKLM\SOFTWARE\PelveNia\Notification\SMTPAuthUsername")
            DeleteValue("HKLM\SOFTWARE\PelveNia\Notification\SMTPAuthPassword")
            DeleteValue("HKLM\SOFTWARE\PelveNia\Notification\SMTPEnabled")
        End Sub

        ''' <summary>
        ''' Uses the same two-pass scheme as the engine import, over eight NotificationEMail paths.
        ''' Nothing is assigned unless all eight are present and Simulate is False.
        ''' </summary>
        Public Function ImportParameters(ByRef doc As XmlDocument, Optional ByVal Simulate As Boolean = False) As Boolean
            Try
                Dim Error_Present As Boolean = False

                Dim Str As String = SearchParameter(doc, "NotificationEMail/Enabled")
                If Str = "**Error**" Then Error_Present = True

                Str = SearchParameter(doc, "NotificationEMail/SenderAddress")
                If Str = "**Error**" Then Error_Present = True

                Str = SearchParameter(doc, "NotificationEMail/SenderName")
                If Str = "**Error**" Then Error_Present = True

                Str = SearchParameter(doc, "NotificationEMail/ReceiverAddress")
                If Str = "**Error**" Then Error_Present = True

                Str = SearchParameter(doc, "NotificationEMail/SMTPServer")
                If Str = "**Error**" Then Error_Present = True

                Str = SearchParameter(doc, "NotificationEMail/SMTPAuthenticated")
                If Str = "**Error**" Then Error_Present = True

                Str = SearchParameter(doc, "NotificationEMail/AuthUsername")
                If Str = "**Error**" Then Error_Present = True

                Str = SearchParameter(doc, "NotificationEMail/AuthPassword")
                If Str = "**Error**" Then Error_Present = True

                If Not Simulate And Not Error_Present Then
                    ' CBool accepts "True", "False" or numeric text. A value such as "yes" throws
                    ' into the Catch, which logs it, and the function returns False.
                    _SMTPEnabled = CBool(SearchParameter(doc, "NotificationEMail/Enabled"))
                    _SMTPSenderAddress = SearchParameter(doc, "NotificationEMail/SenderAddress")
                    _SMTPSenderName = SearchParameter(doc, "NotificationEMail/SenderName")
                    _SMTPReceiverAddress = SearchParameter(doc, "NotificationEMail/ReceiverAddress")
                    _SMTPServer = SearchParameter(doc, "NotificationEMail/SMTPServer")
                    _SMTPAuthenticated = CBool(SearchParameter(doc, "NotificationEMail/SMTPAuthenticated"))
                    _SMTPAuthUsername = SearchParameter(doc, "NotificationEMail/AuthUsername")
                    _SMTPAuthPassword = SearchParameter(doc, "NotificationEMail/AuthPassword")
                End If

                Return Not Error_Present
            Catch ex As Exception
                TextFileLogging(ex.ToString)
            End Try
        End Function
    End Class

    ''' <summary>
    ''' Channel that shows a message on a network host by running the Windows net send command.
    ''' </summary>
    Public Class NETSEND
        Private _NETSENDReceiverAddress As String = "localhost"
        Private _NETSENDEnabled As Boolean = False

        Public Sub LoadDefaultParameters()
            _NETSENDReceiverAddress = "localhost"
            _NETSENDEnabled = False
        End Sub

        Public Function ReadParameters() As Boolean
            If Not ReadValue("HKLM\SOFTWARE\PelveNia\Notification\NETSENDReceiverAddress", _NETSENDReceiverAddress) Then Return False
            If Not ReadValue("HKLM\SOFTWARE\PelveNia\Notification\NETSENDEnabled", _NETSENDEnabled) Then Return False

            Return True
        End Function

        Public Function SaveParameters() As Boolean
            If Not WriteStringValue("HKLM\SOFTWARE\PelveNia\Notification\NETSENDReceiverAddress", _NETSENDReceiverAddress) Then Return False
            If Not WriteStringValue("HKLM\SOFTWARE\PelveNia\Notification\NETSENDEnabled", CStr(_NETSENDEnabled)) Then Return False

            Return True
        End Function

        ''' <summary>
        ''' Sends only the message text, and Subject is not used. Double quotes become apostrophes
        ''' so the text stays one quoted argument: Disk "C" full runs net send localhost "Disk 'C'
        ''' full". True means the command was started, not that the message arrived, because the
        ''' process is neither awaited nor checked.
        ''' </summary>
        Public Function Notify(ByVal Subject As String, ByVal MessageString As String) As Boolean
            Try
                ' A blank or whitespace-only receiver returns False without starting any process.
                If Trim(_NETSENDReceiverAddress) = "" Then Return False

                ' Starts the command hidden. The process ID that Shell returns is kept but not
                ' used.
                Dim PID As Long = Shell("net send " & _NETSENDReceiverAddress & " " & Chr(34) & Replace(MessageString, Chr(34), "'") & Chr(34), AppWinStyle.Hide)

                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        Public Property ReceiverAddress() As String
            Get
                Return _NETSENDReceiverAddress
            End Get
            Set(ByVal value As String)
                _NETSENDReceiverAddress = value
            End Set
        End Property

        Public Property Enabled() As Boolean
            Get
                Return _NETSENDEnabled
            End Get
            Set(ByVal value As Boolean)
                _NETSENDEnabled = value
            End Set
        End Property

        Public ReadOnly Property Icon() As Image
            Get
                Return GetImage("NETSENDNotification.ico")
            End Get
        End Property

        ''' <summary>
        ''' Removes both NETSEND registry values. The results of DeleteValue are not checked.
        ''' </summary>
        Public Function DeleteParameter() As Boolean
            DeleteValue("HKLM\SOFTWARE\PelveNia\Notification\NETSENDReceiverAddress")
            DeleteValue("HKLM\SOFTWARE\PelveNia\Notification\NETSENDEnabled")
        End Function

        ''' <summary>
        ''' Same two-pass scheme over the NotificationNETSEND paths. Enabled goes through CBool, so
        ''' text it cannot convert ends in the logging Catch.
        ''' </summary>
        Public Function ImportParameters(ByRef doc As XmlDocument, Optional ByVal Simulate As Boolean = False) As Boolean
            Try
                Dim Error_Present As Boolean = False

                Dim Str As String = SearchParameter(doc, "NotificationNETSEND/Enabled")
                If Str = "**Error**" Then Error_Present = True

                Str = SearchParameter(doc, "NotificationNETSEND/ReceiverAddress")
                If Str = "**Error**" Then Error_Present = True

                If Not Simulate And Not Error_Present Then
                    _NETSENDEnabled = CBool(SearchParameter(doc, "NotificationNETSEND/Enabled"))
                    _NETSENDReceiverAddress = SearchParameter(doc, "NotificationNETSEND/ReceiverAddress")
                End If

                Return Not Error_Present
            Catch ex As Exception
                TextFileLogging(ex.ToString)
            End Try
        End Function
    End Class

    ''' <summary>
    ''' SMS channel that calls an HTTP gateway with a user name, password, API ID and receiver
    ''' number. It can route the call through a proxy whose settings come from a separate registry
    ''' group.
    ''' </summary>
    Public Class SMS
        Private _SMSReceiverNumber As String = ""
        Private _SMSuserName As String = ""
        Private _SMSPassword As String = ""
        Private _SMSAPIID As String = ""
        Private _SMSEnabled As Boolean = False
        ''' <summary>
        ''' Text of the last gateway error, exposed read-only through SMSErrorMessage.
        ''' </summary>
        Private _SMSErrorMessage As String = ""
        ''' <summary>
        ''' The proxy fields are filled only by the constructor. LoadDefaultParameters,
        ''' ReadParameters, SaveParameters and the import all leave them unchanged.
        ''' </summary>
        Private _ProxyAuthenticated As Boolean = False
        Private _ProxyAddress As String = ""
        Private _ProxyPort As String = ""
        Private _ProxyUser As String = ""
        Private _ProxyPassword As String = ""
        Private device As GsmDevice

        ''' <summary>
        ''' Loads the proxy settings once per instance, so later registry changes reach only objects
        ''' created afterwards.
        ''' </summary>
        Public Sub New()
            ReadProxyParameter()
        End Sub

        ''' <summary>
        ''' Resets the SMS credentials, the receiver, the flag and the last error, but not the proxy
        ''' fields.
        ''' </summary>
        Public Sub LoadDefaultParameters()
            _SMSReceiverNumber = ""
            _SMSuserName = ""
            _SMSPassword = ""
            _SMSAPIID = ""
            _SMSErrorMessage = ""
            _SMSEnabled = False
        End Sub

        Public Function ReadParameters() As Boolean
            If Not ReadValue("HKLM\SOFTWARE\PelveNia\Notification\SMSReceiverNumber", _SMSReceiverNumber) Then Return False
            If Not ReadValue("HKLM\SOFTWARE\PelveNia\Notification\SMSUserName", _SMSuserName) Then Return False
            If Not ReadValue("HKLM\SOFTWARE\PelveNia\Notification\SMSPassword", _SMSPassword) Then Return False
            If Not ReadValue("HKLM\SOFTWARE\PelveNia\Notification\SMSAPIID", _SMSAPIID) Then Return False
            If Not ReadValue("HKLM\SOFTWARE\PelveNia\Notification\SMSEnabled", _SMSEnabled) Then Return False

            Return True
        End Function

        Public Function SaveParameters() As Boolean
            If Not WriteStringValue("HKLM\SOFTWARE\PelveNia\Notification\SMSReceiverNumber", _SMSReceiverNumber) Then Return False
            If Not WriteStringValue("HKLM\SOFTWARE\PelveNia\Notification\SMSUserName", _SMSuserName) Then Return False
            If Not WriteStringValue("HKLM\SOFTWARE\PelveNia\Notification\SMSPassword", _SMSPassword) Then Return False
            If Not WriteStringValue("HKLM\SOFTWARE\PelveNia\Notification\SMSAPIID", _SMSAPIID) Then Return False
            If Not WriteStringValue("HKLM\SOFTWARE\PelveNia\Notification\SMSEnabled", CStr(_SMSEnabled)) Then Return False

            Return True
        End Function

        ''' <summary>
        ''' Reads the proxy settings from the CheckForUpdate registry group. Each read's result is
        ''' ignored, so a missing value does not stop construction.
        ''' </summary>
        Private Function ReadProxyParameter()
            If Not ReadValue("HKLM\SOFTWARE\PelveNia\CheckForUpdate\ProxyAuthenticated", _ProxyAuthenticated) Then
            End If

            If Not ReadValue("HKLM\SOFTWARE\PelveNia\CheckForUpdate\ProxyAddress", _ProxyAddress) Then
            End If

            If Not ReadValue("HKLM\SOFTWARE\PelveNia\CheckForUpdate\ProxyPort", _ProxyPort) Then
            End If

            If Not ReadValue("HKLM\SOFTWARE\PelveNia\CheckForUpdate\ProxyUser", _ProxyUser) Then
            End If

            If Not ReadValue("HKLM\SOFTWARE\PelveNia\CheckForUpdate\ProxyPassword", _ProxyPassword) Then
            End If
        End Function

        ''' <summary>
        ''' Sends Subject and MessageString, joined by a space, in one HTTP GET. The query string
        ''' carries the credentials, API ID and receiver. A reply starting with "ID" returns True.
        ''' Any other reply, or any network or proxy failure, throws an Exception instead of
        ''' returning False, so callers must catch it.
        ''' </summary>
        Public Function Notify(ByVal Subject As String, ByVal MessageString As String) As Boolean
            ' Goes through the property and returns False for a blank receiver before any request
            ' is made.
            If Trim(SMSReceiverNumber) = "" Then Return False

            Dim strURL As String
            ' Each %name% token is replaced by its field value in the Replace calls below.
            Dim strData As String = "?user=%SMSuserName%&password=%SMSPassword%&api_id=%SMSAPIID%&to=%SMSReceiverNumber%&text=%Message%"

            strData = strData.Replace("%SMSuserName%", _SMSuserName)
            strData = strData.Replace("%SMSPassword%", _SMSPassword)
            strData = strData.Replace("%SMSAPIID%", _SMSAPIID)
            strData = strData.Replace("%SMSReceiverNumber%", _SMSReceiverNumber)
            ' With Subject "Alert" and message "Disk full" the query ends in text=Alert Disk full.
            strData = strData.Replace("%Message%", Subject + " " + MessageString)
            Dim sr As StreamReader
            Dim req As System.Net.WebRequest = Nothing
            Dim resp As System.Net.WebResponse = Nothing
            sr = Nothing
            Dim result As String = ""

            strURL = "http://api.clickatell.com/http/sendmsg"

            Try
                ' The query string starts with "?", so it is joined directly to the endpoint path.
                req = System.Net.WebRequest.Create(strURL + strData)

                'if proxy information
                If Trim(_ProxyAddress) <> "" And Trim(_ProxyPort) <> "" Then
                    Dim myProxy As New System.Net.WebProxy(_ProxyAddress, CInt(_ProxyPort))
                    req.Proxy = myProxy
                    'if authenticated proxy
                    If _ProxyAuthenticated Then
                        Dim Identity As New System.Net.NetworkCredential(_ProxyUser, _ProxyPassword)
                        req.Proxy.Credentials = Identity
                    End If
                End If

                ' Blocks until the gateway answers. The whole response body is then read into
                ' result for the checks after the Try.
                resp = req.GetResponse()

                sr = New StreamReader(resp.GetResponseStream())

                result = sr.ReadToEnd()

                ' Releases the reader, request and response on the success path. The Catch below
                ' does the same for whichever of them existed when the failure happened.
                sr.Close()
                req.Abort()
                resp.Close()

                sr = Nothing
                req = Nothing
                resp = Nothing


            Catch e As Exception

                If Not sr Is Nothing Then
                    sr.Close()
                    sr = Nothing
                End If

                If Not req Is Nothing Then
                    req.Abort()
                    req = Nothing
                End If

                If Not resp Is Nothing Then
                    resp.Close()
                    resp = Nothing
                End If

                ' Throws again as a plain Exception that carries only the original message. The
                ' original exception type and stack trace are not kept.
                Notify = False
                Throw New Exception(e.Message)
            End Try

            ' Success is recognised only by the "ID" prefix of the gateway reply.
            If result.StartsWith("ID") Then
                Return True
            Else
                ' Strips "ERR:" and trims, so "ERR: 105" becomes "105", which maps to "Invalid
                ' destination address". That text is stored in SMSErrorMessage and thrown.
                result = result.Replace("ERR:", "").Trim.ToString
                _SMSErrorMessage = ErrorToString(result)
                Notify = False
                Throw New Exception(_SMSErrorMessage)
            End If

        End Function

        ''' <summary>
        ''' Turns a gateway error code into readable text by an exact match on the trimmed code. An
        ''' unlisted code, or one followed by more text such as "105, extra", matches no Case and
        ''' returns Nothing.
        ''' </summary>
        Private Function ErrorToString(ByVal ErrCode) As String
            Select Case ErrCode.ToString.Trim
                Case "001"
                    Return "Authentication failed"
                Case "002"
                    Return "Unknown username or password"
                Case "003"
                    Return "Session ID expired"
                Case "004"
                    Return "Account frozen"
                Case "005"
                    Return "Missing session ID"
                Case "101"
                    Return "Invalid or missing parameters"
                Case "102"
                    Return "Invalid user data header"
                Case "103"
                    Return "Unknown API message ID"
                Case "104"
                    Return "Unknown client message ID"
                Case "105"
                    Return "Invalid destination address"
                Case "106"
                    Return "Invalid source address"
                Case "107"
                    Return "Empty message"
                Case "108"
                    Return "Invalid or missing API ID"
                Case "109"
                    Return "Missing message ID"
                Case "110"
                    Return "Error with email message"
                Case "111"
                    Return "Invalid protocol"
                Case "112"
                    Return "Invalid message type"
                Case "113"
                    Return "Maximum message parts exceeded"
                Case "114"
                    Return "Cannot route message"
                Case "115"
                    Return "Message expired"
                Case "116"
                    Return "Invalid Unicode data"
                Case "120"
                    Return "Invalid delivery time"
                Case "201"
                    Return "Invalid batch ID"
                Case "202"
                    Return "No credit left"
                Case "302"
                    Return "Max allowed credit"
            End Select
        End Function

        Public Function TestPhone() As String
        End Function

        Public Property SMSReceiverNumber() As String
            Get
                Return _SMSReceiverNumber
            End Get
            Set(ByVal value As String)
                _SMSReceiverNumber = value
            End Set
        End Property

        Public Property SMSUsername() As String
            Get
                Return _SMSuserName
            End Get
            Set(ByVal value As String)
                _SMSuserName = value
            End Set
        End Property

        Public Property SMSPassword() As String
            Get
                Return _SMSPassword
            End Get
            Set(ByVal value As String)
                _SMSPassword = value
            End Set
        End Property

        Public Property SMSAPIID() As String
            Get
                Return _SMSAPIID
            End Get
            Set(ByVal value As String)
                _SMSAPIID = value
            End Set
        End Property

        ''' <summary>
        ''' Set only by a Notify whose reply lacks the "ID" prefix. LoadDefaultParameters clears it.
        ''' </summary>
        Public ReadOnly Property SMSErrorMessage() As String
            Get
                Return _SMSErrorMessage
            End Get
        End Property

        Public Property Enabled() As Boolean
            Get
                Return _SMSEnabled
            End Get
            Set(ByVal value As Boolean)
                _SMSEnabled = value
            End Set
        End Property

        Public ReadOnly Property Icon() As Image
            Get
                Return GetImage("SMSNotification.ico")
            End Get
        End Property

        ''' <summary>
        ''' Removes the five SMS registry values. The proxy values in their separate group are left
        ''' in place.
        ''' </summary>
        Public Function DeleteParameters() As Boolean
            DeleteValue("HKLM\SOFTWARE\PelveNia\Notification\SMSReceiverNumber")
            DeleteValue("HKLM\SOFTWARE\PelveNia\Notification\SMSUserName")
            DeleteValue("HKLM\SOFTWARE\PelveNia\Notification\SMSPassword")
            DeleteValue("HKLM\SOFTWARE\PelveNia\Notification\SMSAPIID")
            DeleteValue("HKLM\SOFTWARE\PelveNia\Notification\SMSEnabled")
        End Function

        ''' <summary>
        ''' Same two-pass scheme over the NotificationSMS paths, although this class names it
        ''' ImportParameter. The proxy settings are not part of the import.
        ''' </summary>
        Public Function ImportParameter(ByRef doc As XmlDocument, Optional ByVal Simulate As Boolean = False) As Boolean
            Try
                Dim Error_Present As Boolean = False

                Dim Str As String = SearchParameter(doc, "NotificationSMS/Enabled")
                If Str = "**Error**" Then Error_Present = True

                Str = SearchParameter(doc, "NotificationSMS/SMSUserName")
                If Str = "**Error**" Then Error_Present = True

                Str = SearchParameter(doc, "NotificationSMS/SMSPassword")
                If Str = "**Error**" Then Error_Present = True

                Str = SearchParameter(doc, "NotificationSMS/SMSAPIID")
                If Str = "**Error**" Then Error_Present = True

                Str = SearchParameter(doc, "NotificationSMS/SMSReceiverNumber")
                If Str = "**Error**" Then Error_Present = True

                If Not Simulate And Not Error_Present Then
                    _SMSEnabled = CBool(SearchParameter(doc, "NotificationSMS/Enabled"))
                    _SMSuserName = SearchParameter(doc, "NotificationSMS/SMSUserName")
                    _SMSPassword = SearchParameter(doc, "NotificationSMS/SMSPassword")
                    _SMSAPIID = SearchParameter(doc, "NotificationSMS/SMSAPIID")
                    _SMSReceiverNumber = SearchParameter(doc, "NotificationSMS/SMSReceiverNumber")
                End If

                Return Not Error_Present
            Catch ex As Exception
                TextFileLogging(ex.ToString)
            End Try
        End Function
    End Class

    ''' <summary>
    ''' Channel that runs an external program. Its argument line is built from a template in which
    ''' %S stands for the subject and %M for the message.
    ''' </summary>
    Public Class Script
        Private _ScriptPath As String = ""
        ''' <summary>
        ''' Text that replaces every CRLF in the finished argument line. The default, vbCrLf, leaves
        ''' line breaks unchanged.
        ''' </summary>
        Private _ScriptCRLFSymbol As String = vbCrLf
        Private _ScriptArguments As String = ""
        Private _ScriptEnabled As Boolean = False

        Public Sub LoadDefaultParameters()
            _ScriptPath = ""
            _ScriptArguments = ""
            _ScriptEnabled = False
            _ScriptCRLFSymbol = vbCrLf
        End Sub

        Public Function ReadParameters() As Boolean
            If Not ReadValue("HKLM\SOFTWARE\PelveNia\Notification\ScriptPath", _ScriptPath) Then Return False
            If Not ReadValue("HKLM\SOFTWARE\PelveNia\Notification\ScriptArguments", _ScriptArguments) Then Return False
            If Not ReadValue("HKLM\SOFTWARE\PelveNia\Notification\ScriptEnabled", _ScriptEnabled) Then Return False
            If Not ReadValue("HKLM\SOFTWARE\PelveNia\Notification\ScriptCRLFSymbol", _ScriptCRLFSymbol) Then Return False

            Return True
        End Function

        Public Function SaveParameters() As Boolean
            If Not WriteStringValue("HKLM\SOFTWARE\PelveNia\Notification\ScriptPath", _ScriptPath) Then Return False
            If Not WriteStringValue("HKLM\SOFTWARE\PelveNia\Notification\ScriptArguments", _ScriptArguments) Then Return False
            If Not WriteStringValue("HKLM\SOFTWARE\PelveNia\Notification\ScriptEnabled", CStr(_ScriptEnabled)) Then Return False
            If Not WriteStringValue("HKLM\SOFTWARE\PelveNia\Notification\ScriptCRLFSymbol", _ScriptCRLFSymbol) Then Return False

            Return True
        End Function

        ''' <summary>
        ''' Builds the argument line, starts the program hidden and waits up to one second. If the
        ''' program has exited by then the result is True; if not, it is killed and the result is
        ''' False. An exception, such as a missing program, is logged and gives False. Enabled is
        ''' not checked here.
        ''' </summary>
        Public Function Notify(ByVal Subject As String, ByVal MessageString As String) As Boolean
            Try
                ' A blank path returns False before any process is created.
                If Trim(_ScriptPath) = "" Then Return False

                'Declare variables
                Dim p As New Process()
                Dim SP As String
                Dim SA As String

                SP = _ScriptPath
                SA = _ScriptArguments
                ' %S is replaced before %M, each value in double quotes with its own double quotes
                ' changed to apostrophes. The template %S %M with subject Alert and message Disk
                ' "C" full gives "Alert" "Disk 'C' full". Because %S goes first, a subject
                ' containing the text %M has that token replaced by the message as well.
                SA = SA.Replace("%S", """" & Replace(Subject, Chr(34), "'") & """")
                SA = SA.Replace("%M", """" & Replace(MessageString, Chr(34), "'") & """")
                ' Runs after substitution, so line breaks inside the subject or message are
                ' replaced too. With the symbol " | ", a two-line message "a" and "b" becomes "a |
                ' b".
                SA = SA.Replace(vbCrLf, _ScriptCRLFSymbol)

                p.StartInfo.FileName = SP
                p.StartInfo.Arguments = Chr(34) & SA & Chr(34)
                p.StartInfo.Arguments = SA
                'Set up default start settings
                p.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
                p.StartInfo.CreateNoWindow = True

                p.Start()
                ' One second is the whole time limit, so a script that is still running after it
                ' counts as a failure.
                p.WaitForExit(1000) 'thats a "wait" function using milliseconds as parameter
                If Not p.HasExited Then
                    ' It has not exited, kill it
                    p.Kill()
                    Return False
                End If

                Return True

            Catch ex As Exception
                TextFileLogging(ex.Message)
                Return False
            End Try
        End Function

        Public Property ScriptPath() As String
            Get
                Return _ScriptPath
            End Get
            Set(ByVal value As String)
                _ScriptPath = value
            End Set
        End Property

        Public Property ScriptArguments() As String
            Get
                Return _ScriptArguments
            End Get
            Set(ByVal value As String)
                _ScriptArguments = value
            End Set
        End Property

        Public Property ScriptCRLFSymbol() As String
            Get
                Return _ScriptCRLFSymbol
            End Get
            Set(ByVal value As String)
                _ScriptCRLFSymbol = value
            End Set
        End Property

        Public Property Enabled() As Boolean
            Get
                Return _ScriptEnabled
            End Get
            Set(ByVal value As Boolean)
                _ScriptEnabled = value
            End Set
        End Property

        Public ReadOnly Property Icon() As Image
            Get
                Return GetImage("ScriptNotification.ico")
            End Get
        End Property

        ''' <summary>
        ''' Removes the four Script registry values. The results of DeleteValue are not checked.
        ''' </summary>
        Public Function DeleteParameters()
            DeleteValue("HKLM\SOFTWARE\PelveNia\Notification\ScriptPath")
            DeleteValue("HKLM\SOFTWARE\PelveNia\Notification\ScriptArguments")
            DeleteValue("HKLM\SOFTWARE\PelveNia\Notification\ScriptEnabled")
            DeleteValue("HKLM\SOFTWARE\PelveNia\Notification\ScriptCRLFSymbol")
        End Function

        ''' <summary>
        ''' Same two-pass scheme over the NotificationScript paths, including the CRLF symbol.
        ''' Nothing is assigned unless all four paths give a value other than "**Error**".
        ''' </summary>
        Public Function ImportParameters(ByRef doc As XmlDocument, Optional ByVal Simulate As Boolean = False) As Boolean
            Try
                Dim Error_Present As Boolean = False

                Dim Str As String = SearchParameter(doc, "NotificationScript/Enabled")
                If Str = "**Error**" Then Error_Present = True

                Str = SearchParameter(doc, "NotificationScript/ScriptPath")
                If Str = "**Error**" Then Error_Present = True

                Str = SearchParameter(doc, "NotificationScript/ScriptArguments")
                If Str = "**Error**" Then Error_Present = True

                Str = SearchParameter(doc, "NotificationScript/ScriptCRLFSymbol")
                If Str = "**Error**" Then Error_Present = True

                If Not Simulate And Not Error_Present Then
                    _ScriptEnabled = CBool(SearchParameter(doc, "NotificationScript/Enabled"))
                    _ScriptPath = SearchParameter(doc, "NotificationScript/ScriptPath")
                    _ScriptArguments = SearchParameter(doc, "NotificationScript/ScriptArguments")
                    _ScriptCRLFSymbol = SearchParameter(doc, "NotificationScript/ScriptCRLFSymbol")
                End If

                Return Not Error_Present
            Catch ex As Exception
                TextFileLogging(ex.ToString)
            End Try
        End Function
    End Class
End Class
