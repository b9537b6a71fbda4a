' Holds the settings for several notification channels (process engine, e-mail, SMS, script and
' NETSEND) and sends e-mail and SMS messages. Each settings class keeps its values in private
' fields that start at built-in defaults. LoadData fills the class's private DataSet, and
' ReadParameters then copies matching Parameter/Value rows into those fields. SaveParameters calls
' clsPlugins.DeleteValue for the same host or config name and plugin, then inserts one row per
' field through NotificationBase.WriteValue. Call LoadData before ReadParameters, because
' ReadParameters only looks at the DataSet that LoadData cached.
Imports System.Data
Imports System.Net
Imports System.Net.Mail
Imports System.IO
Imports System.Web.HttpUtility


''' <summary>
''' Container for the per-channel settings classes; each nested class keeps its own fields and its
''' own cached DataSet, so loading one channel does not affect another.
''' </summary>
Public Class NotifClasses

    ''' <summary>
    ''' Process-wide notification settings: a rule number, a timeout text and a logging file path,
    ''' persisted as three Parameter/Value rows.
    ''' </summary>
    Public Class ProcessEngine
        Inherits NotificationBase

        ''' <summary>
        ''' These initial values must stay the same as those in LoadDefaultParameters, because a
        ''' fresh instance and a reset instance are expected to hold the same settings.
        ''' </summary>
        Dim _NotificationRule As Integer = 1
        Dim _NotificationTimeOut As String = "3 Hour"
        Dim _LoggingFile As String = ""

        ''' <summary>
        ''' Set only by LoadData; until then it is Nothing, and every ReadValue call returns False.
        ''' </summary>
        Dim dSet As DataSet

        ''' <summary>
        ''' Puts all fields back to their initial values without touching the database or the cached
        ''' DataSet.
        ''' </summary>
        Public Sub LoadDefaultParameters()
            _NotificationRule = 1
            _NotificationTimeOut = "3 Hour"

            _LoggingFile = ""
        End Sub
        ''' <summary>
        ''' Reads keys in a fixed order and stops at the first one it cannot find. Fields read
        ''' before that point keep the stored values, and the rest keep their current values. For
        ''' example, if NotificationTimeOut is missing, the rule is updated, the timeout and logging
        ''' file stay unchanged, and the function returns False.
        ''' </summary>
        Public Function ReadParameters() As Boolean
            ' ReadValue takes a String ByRef, so VB converts the Integer field to text on the way
            ' in and converts back on return: a stored "3" becomes 3. Text that cannot convert
            ' raises an error here, outside ReadValue's Try.
            If Not (ReadValue("NotificationRule", _NotificationRule, dSet)) Then Return False
            If Not (ReadValue("NotificationTimeOut", _NotificationTimeOut, dSet)) Then Return False
            If Not (ReadValue("LoggingFile", _LoggingFile, dSet)) Then Return False
            Return True
        End Function

        ''' <summary>
        ''' Returns False at the first insert that fails. Rows written before it stay in the
        ''' database, and later parameters are not written, so a later ReadParameters stops at the
        ''' first missing key.
        ''' </summary>
        Public Function SaveParameters(ByVal HostName As String, ByVal PluginName As String, ByVal ConfigType As String, Optional ByVal ConfigName As String = "") As Boolean

            ' Runs before any insert and has no Try, so an exception here leaves SaveParameters
            ' with nothing written.
            clsPlugins.DeleteValue(HostName, PluginName, ConfigType, ConfigName)

            ' CStr(1) stores "1", which the Integer copy-back in ReadParameters turns back into 1.
            If Not (WriteValue(HostName, PluginName, "NotificationRule", CStr(_NotificationRule), ConfigType, ConfigName)) Then Return False
            If Not (WriteValue(HostName, PluginName, "NotificationTimeOut", _NotificationTimeOut, ConfigType, ConfigName)) Then Return False
            If Not (WriteValue(HostName, PluginName, "LoggingFile", _LoggingFile, ConfigType, ConfigName)) Then Return False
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
        ''' Queries the rows for this plugin and caches them for ReadParameters. A "Clients" type
        ''' selects by ClientName; any other type selects by ConfigName.
        ''' </summary>
        Public Sub LoadData(ByVal ConFigType As String, ByVal PluginName As String, Optional ByVal GroupName As String = "", Optional ByVal ClientName As String = "", Optional ByVal ConfigName As String = "")
            dSet = LoadNotificationData(ConFigType, PluginName, GroupName, ClientName, ConfigName)
        End Sub

    End Class


    ''' <summary>
    ''' E-mail channel: SMTP sender, receiver, server and optional credentials, plus Notify, which
    ''' sends one HTML message built from these fields.
    ''' </summary>
    Public Class EMail
        Inherits NotificationBase

        Dim _SMTPSenderAddress As String = "PelveNia@mydomain.com"
        Dim _SMTPSenderName As String = "PelveNia"
        Dim _SMTPReceiverAddress As String = "Administrator@mydomain.com"
        Dim _SMTPServer As String = "[my smtp server address]"
        Dim _SMTPAuthenticated As Boolean = False
        Dim _SMTPAuthUsername As String = ""
        Dim _SMTPAuthPassword As String = ""
        ''' <summary>
        ''' Stored and persisted like the other settings, but Notify does not read it, so callers
        ''' decide whether to send.
        ''' </summary>
        Dim _SMTPEnabled As Boolean = False

        Dim dSet As DataSet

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
        Public Function ReadParameters() As Boolean
            If Not (ReadValue("SMTPSenderAddress", _SMTPSenderAddress, dSet)) Then Return False
            If Not (ReadValue("SMTPSenderName", _SMTPSenderName, dSet)) Then Return False
            If Not (ReadValue("SMTPReceiverAddress", _SMTPReceiverAddress, dSet)) Then Return False
            If Not (ReadValue("SMTPServer", _SMTPServer, dSet)) Then Return False
            ' A stored "True" or "False" converts back to the Boolean field when ReadValue
            ' returns, the same way the Integer in ProcessEngine does.
            If Not (ReadValue("SMTPAuthenticated", _SMTPAuthenticated, dSet)) Then Return False
            If Not (ReadValue("SMTPAuthUsername", _SMTPAuthUsername, dSet)) Then Return False
            If Not (ReadValue("SMTPAuthPassword", _SMTPAuthPassword, dSet)) Then Return False
            If Not (ReadValue("SMTPEnabled", _SMTPEnabled, dSet)) Then Return False
            Return True
        End Function

        Public Function SaveParameters(ByVal HostName As String, ByVal PluginName As String, ByVal ConfigType As String, Optional ByVal ConfigName As String = "") As Boolean

            clsPlugins.DeleteValue(HostName, PluginName, ConfigType, ConfigName)

            If Not (WriteValue(HostName, PluginName, "SMTPSenderAddress", _SMTPSenderAddress, ConfigType, ConfigName)) Then Return False
            If Not (WriteValue(HostName, PluginName, "SMTPSenderName", _SMTPSenderName, ConfigType, ConfigName)) Then Return False
            If Not (WriteValue(HostName, PluginName, "SMTPReceiverAddress", _SMTPReceiverAddress, ConfigType, ConfigName)) Then Return False
            If Not (WriteValue(HostName, PluginName, "SMTPServer", _SMTPServer, ConfigType, ConfigName)) Then Return False
            ' CStr on a Boolean gives "True" or "False", the text that ReadParameters converts
            ' back.
            If Not (WriteValue(HostName, PluginName, "SMTPAuthenticated", CStr(_SMTPAuthenticated), ConfigType, ConfigName)) Then Return False
            If Not (WriteValue(HostName, PluginName, "SMTPAuthUsername", _SMTPAuthUsername, ConfigType, ConfigName)) Then Return False
            If Not (WriteValue(HostName, PluginName, "SMTPAuthPassword", _SMTPAuthPassword, ConfigType, ConfigName)) Then Return False
            If Not (WriteValue(HostName, PluginName, "SMTPEnabled", CStr(_SMTPEnabled), ConfigType, ConfigName)) Then Return False
            Return True
        End Function

        ''' <summary>
        ''' Builds an HTML message from the current fields and sends it synchronously; it returns
        ''' True on success and False on any exception, such as a bad address, an unreachable server
        ''' or a Nothing MessageString, and the exception detail is discarded.
        ''' </summary>
        Public Function Notify(ByVal Subject As String, ByVal MessageString As String) As Boolean

            Dim mailMsg As MailMessage = Nothing
            Dim Body As String = ""
            Try

                ' Only CR+LF pairs become line breaks: "Disk low" & vbCrLf & "C:" gives "Disk
                ' low<br>C:". A lone LF stays in the text, where HTML rendering shows it as a
                ' space. The message text is otherwise inserted as it is, so any markup in it is
                ' interpreted.
                Body = "<html><p align='center'><font face='tahoma' size='2'>" & MessageString.Replace(vbCrLf, "<br>") & "<br><br>Visit&nbsp;<a href='http://www.product-site.example'>http://www.product-site.example</a></font></p></html>"


                mailMsg = New MailMessage
                With mailMsg
                    ' MailAddress throws on a malformed or empty sender address, and the Catch
                    ' below turns that into False.
                    .From = New MailAddress(_SMTPSenderAddress, _SMTPSenderName)
                    .To.Add(New MailAddress(_SMTPReceiverAddress))
                    .Subject = Subject
                    .Body = Body
                    .IsBodyHtml = True
                    ' Custom header added to every message sent by this method.
                    .Headers.Add("X-Mailer", "PelveNia (http://www.product-site.example)")
                End With

                ' Only the host is set, so port, SSL and timeout come from SmtpClient defaults or
                ' the application configuration.
                Dim SMTPServer As New SmtpClient With {.Host = _SMTPServer}

                ' Credentials are attached only when authentication is turned on; otherwise the
                ' stored username and password are ignored for this send.
                If _SMTPAuthenticated Then
                    SMTPServer.Credentials = New NetworkCredential(_SMTPAuthUsername, _SMTPAuthPassword)
                End If

                SMTPServer.Send(mailMsg)
                Return True
            Catch ex As Exception
                Return False
            End Try


        End Function
        ''' <summary>
        ''' Same lookup as ProcessEngine.LoadData; the cached rows are read by ReadParameters below.
        ''' </summary>
        Public Sub LoadData(ByVal ConFigType As String, ByVal PluginName As String, Optional ByVal GroupName As String = "", Optional ByVal ClientName As String = "", Optional ByVal ConfigName As String = "")
            dSet = LoadNotificationData(ConFigType, PluginName, GroupName, ClientName, ConfigName)
        End Sub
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
    End Class

    ''' <summary>
    ''' SMS channel settings and a test send through an HTTP gateway, with gateway error codes
    ''' turned into readable text.
    ''' </summary>
    Public Class SMS
        Inherits NotificationBase

        Dim _SMSReceiverNumber As String = ""
        Dim _SMSuserName As String = ""
        Dim _SMSPassword As String = ""
        Dim _SMSAPIID As String = ""
        Dim _SMSEnabled As Boolean = False

        Dim dSet As DataSet

        Public Property SMSRecieverNumber() As String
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
        Public Property SMSEnabled() As Boolean
            Get
                Return _SMSEnabled
            End Get
            Set(ByVal value As Boolean)
                _SMSEnabled = value
            End Set
        End Property
        Public Sub LoadDefaultParameters()
            _SMSReceiverNumber = ""
            _SMSuserName = ""
            _SMSPassword = ""
            _SMSAPIID = ""
            _SMSEnabled = False
        End Sub
        Public Function ReadParameters() As Boolean
            ' The keys read here must match those written in SaveParameters exactly, because
            ' ReadValue finds rows by comparing the Parameter column with this name.
            If Not (ReadValue("SMSReceiverNumber", _SMSReceiverNumber, dSet)) Then Return False
            If Not (ReadValue("SMSUserName", _SMSuserName, dSet)) Then Return False
            If Not (ReadValue("SMSPassword", _SMSPassword, dSet)) Then Return False
            If Not (ReadValue("SMSAPIID", _SMSAPIID, dSet)) Then Return False
            If Not (ReadValue("SMSEnabled", _SMSEnabled, dSet)) Then Return False
            Return True
        End Function

        Public Function SaveParameters(ByVal HostName As String, ByVal PluginName As String, ByVal ConfigType As String, Optional ByVal ConfigName As String = "") As Boolean

            clsPlugins.DeleteValue(HostName, PluginName, ConfigType, ConfigName)

            If Not (WriteValue(HostName, PluginName, "SMSReceiverNumber", _SMSReceiverNumber, ConfigType, ConfigName)) Then Return False
            If Not (WriteValue(HostName, PluginName, "SMSUserName", _SMSuserName, ConfigType, ConfigName)) Then Return False
            If Not (WriteValue(HostName, PluginName, "SMSPassword", _SMSPassword, ConfigType, ConfigName)) Then Return False
            If Not (WriteValue(HostName, PluginName, "SMSAPIID", _SMSAPIID, ConfigType, ConfigName)) Then Return False
            If Not (WriteValue(HostName, PluginName, "SMSEnabled", CStr(_SMSEnabled), ConfigType, ConfigName)) Then Return False
            Return True
        End Function

        Public Sub LoadData(ByVal ConFigType As String, ByVal PluginName As String, Optional ByVal GroupName As String = "", Optional ByVal ClientName As String = "", Optional ByVal ConfigName As String = "")
            dSet = LoadNotificationData(ConFigType, PluginName, GroupName, ClientName, ConfigName)
        End Sub

        ''' <summary>
        ''' Takes credentials and receiver as arguments instead of reading the fields, so callers
        ''' can test values that have not been saved yet. It returns a message for display rather
        ''' than a success flag.
        ''' </summary>
        Public Function Notify(ByVal user As String, ByVal password As String, ByVal api_id As String, ByVal Msgto As String, ByVal MessageString As String) As String
            Try
                ' A receiver that is empty or only spaces returns a prompt at once, without any
                ' network call.
                If Trim(Msgto) = "" Then
                    Return "Please enter the receiver number"
                End If

                Dim myClient As New WebClient
                ' WebClient appends these pairs to the request URL as a query string and
                ' URL-encodes their values.
                myClient.QueryString.Add("user", user)
                myClient.QueryString.Add("password", password)
                myClient.QueryString.Add("api_id", api_id)
                myClient.QueryString.Add("to", Msgto)
                myClient.QueryString.Add("text", MessageString)

                Dim strUrl As String = "http://api.clickatell.com/http/sendmsg"
                Dim dataStream As Stream
                ' Sends an HTTP GET and returns the response body as a stream; network or HTTP
                ' errors throw and go to the Catch, which returns the exception message.
                dataStream = myClient.OpenRead(strUrl)

                Dim reader As New StreamReader(dataStream)
                Dim msg As String

                msg = reader.ReadToEnd

                dataStream.Close()
                reader.Close()


                ' A body starting with "ID" counts as success. Any other body is treated as an
                ' error reply.
                If msg.StartsWith("ID") Then
                    Return "Test message Sent SuccessFully !!"
                Else
                    ' Strips the error prefix and surrounding spaces before the lookup: a body of
                    ' "ERR: 001" becomes "001", which maps to "Authentication failed". A body with
                    ' anything after the code does not match a case and maps to "Unknown Error".
                    msg = msg.Replace("ERR:", "").Trim.ToString()
                    Return "Test message failed with error - " + ErrorToString(msg)
                End If

            Catch ex As Exception
                Return ex.Message
            End Try
        End Function

        ''' <summary>
        ''' The parameter has no declared type, so it is an Object; ToString and Trim turn it into
        ''' the text that is compared.
        ''' </summary>
        Private Function ErrorToString(ByVal ErrCode) As String

            ' Matching is exact text, so "1" does not match "001" and falls through to "Unknown
            ' Error".
            Select Case ErrCode.ToString().Trim()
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
                Case Else
                    Return "Unknown Error"
            End Select

        End Function

    End Class

    ''' <summary>
    ''' Script channel settings: a path, an argument string, an enabled flag and a line-break
    ''' symbol, all stored as Parameter/Value rows.
    ''' </summary>
    Public Class Script
        Inherits NotificationBase

        Dim _ScriptPath As String = ""
        ''' <summary>
        ''' Has no public property, but it is still read and saved with the other fields, so its
        ''' stored value survives a load and save.
        ''' </summary>
        Dim _ScriptCRLFSymbol As String = vbCrLf
        Dim _ScriptArguments As String = ""
        Dim _ScriptEnabled As Boolean = False

        Dim dSet As DataSet

        Public Sub LoadDefaultParameters()
            _ScriptPath = ""
            _ScriptCRLFSymbol = vbCrLf
            _ScriptArguments = ""
            _ScriptEnabled = False
        End Sub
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
        Public Property ScriptEnabled() As Boolean
            Get
                Return _ScriptEnabled
            End Get
            Set(ByVal value As Boolean)
                _ScriptEnabled = value
            End Set
        End Property
        ''' <summary>
        ''' The line-break symbol is read last, so a record without it still loads path, arguments
        ''' and flag, yet returns False.
        ''' </summary>
        Public Function ReadParameters() As Boolean
            If Not (ReadValue("ScriptPath", _ScriptPath, dSet)) Then Return False
            If Not (ReadValue("ScriptArguments", _ScriptArguments, dSet)) Then Return False
            If Not (ReadValue("ScriptEnabled", _ScriptEnabled, dSet)) Then Return False
            If Not (ReadValue("ScriptCRLFSymbol", _ScriptCRLFSymbol, dSet)) Then Return False
            Return True
        End Function
        Public Function SaveParameters(ByVal HostName As String, ByVal PluginName As String, ByVal ConfigType As String, Optional ByVal ConfigName As String = "") As Boolean

            clsPlugins.DeleteValue(HostName, PluginName, ConfigType, ConfigName)

            If Not (WriteValue(HostName, PluginName, "ScriptPath", _ScriptPath, ConfigType, ConfigName)) Then Return False
            If Not (WriteValue(HostName, PluginName, "ScriptArguments", _ScriptArguments, ConfigType, ConfigName)) Then Return False
            If Not (WriteValue(HostName, PluginName, "ScriptEnabled", CStr(_ScriptEnabled), ConfigType, ConfigName)) Then Return False
            ' Written last, matching the read order, so a failure here leaves the other three rows
            ' in place.
            If Not (WriteValue(HostName, PluginName, "ScriptCRLFSymbol", _ScriptCRLFSymbol, ConfigType, ConfigName)) Then Return False
            Return True
        End Function

        Public Sub LoadData(ByVal ConFigType As String, ByVal PluginName As String, Optional ByVal GroupName As String = "", Optional ByVal ClientName As String = "", Optional ByVal ConfigName As String = "")
            dSet = LoadNotificationData(ConFigType, PluginName, GroupName, ClientName, ConfigName)
        End Sub

    End Class

    ''' <summary>
    ''' NETSEND channel settings: a receiver address defaulting to localhost and an enabled flag.
    ''' </summary>
    Public Class NETSEND
        Inherits NotificationBase

        Private _NETSENDReceiverAddress As String = "localhost"
        Dim _NETSENDEnabled As Boolean = False

        Dim dSet As DataSet

        Public Sub LoadDefaultParameters()
            _NETSENDReceiverAddress = "localhost"
            _NETSENDEnabled = False
        End Sub
        Public Property ReceiverAddress() As String
            Get
                Return _NETSENDReceiverAddress
            End Get
            Set(ByVal value As String)
                _NETSENDReceiverAddress = value
            End Set
        End Property

        Public Property NETSENDEnabled() As Boolean
            Get
                Return _NETSENDEnabled
            End Get
            Set(ByVal value As Boolean)
                _NETSENDEnabled = value
            End Set
        End Property
        Public Function ReadParameters() As Boolean
            ' If the address key is missing, the flag is not read at all and keeps its current
            ' value.
            If Not (ReadValue("NETSENDReceiverAddress", _NETSENDReceiverAddress, dSet)) Then Return False
            If Not (ReadValue("NETSENDEnabled", _NETSENDEnabled, dSet)) Then Return False
            Return True
        End Function
        Public Function SaveParameters(ByVal HostName As String, ByVal PluginName As String, ByVal ConfigType As String, Optional ByVal ConfigName As String = "") As Boolean

            clsPlugins.DeleteValue(HostName, PluginName, ConfigType, ConfigName)

            If Not (WriteValue(HostName, PluginName, "NETSENDReceiverAddress", _NETSENDReceiverAddress, ConfigType, ConfigName)) Then Return False
            If Not (WriteValue(HostName, PluginName, "NETSENDEnabled", CStr(_NETSENDEnabled), ConfigType, ConfigName)) Then Return False
            Return True
        End Function

        Public Sub LoadData(ByVal ConFigType As String, ByVal PluginName As String, Optional ByVal GroupName As String = "", Optional ByVal ClientName As String = "", Optional ByVal ConfigName As String = "")
            dSet = LoadNotificationData(ConFigType, PluginName, GroupName, ClientName, ConfigName)
        End Sub
    End Class

End Class

''' <summary>
''' Shared database helpers for the settings classes. They build SQL text, run it through
''' clsDBTransaction, and read Parameter/Value pairs back from a DataSet.
''' </summary>
Public Class NotificationBase
    ''' <summary>
    ''' Doubles each single quote so a value stays inside its SQL string literal: O'Brien becomes
    ''' O''Brien. Nothing passes through as Nothing, which then joins as an empty string.
    ''' </summary>
    Private Shared Function SqlText(ByVal value As String) As String
        If value Is Nothing Then Return value
        Return value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Inserts one Parameter/Value row and returns True only if the insert ran without an
    ''' exception. Errors are swallowed, so the caller sees only False.
    ''' </summary>
    Protected Function WriteValue(ByVal HostName As String, ByVal PluginName As String, ByVal Parameter As String, ByVal Value As String, ByVal ConfigType As String, Optional ByVal ConfigName As String = "") As Boolean
        Dim IER As Boolean = False
        'Write a parameter value pair into the database
        Dim db As clsDBTransaction
        Dim qry As String

        Try
            ' A "Clients" type writes a row keyed by HostName and ignores ConfigName; any other
            ' type writes a row keyed by ConfigName and ignores HostName.
            If ConfigType = "Clients" Then
                ' The Values list is positional, so it depends on the table's column order: key,
                ' plugin, parameter, value.
                qry = "Insert Into ClientConfig Values('" & SqlText(HostName) & "', '" & SqlText(PluginName) & "', '" & SqlText(Parameter) & "', '" & SqlText(Value) & "')"
            Else
                qry = "Insert Into ConfigType Values('" & SqlText(ConfigName) & "', '" & SqlText(PluginName) & "', '" & SqlText(Parameter) & "', '" & SqlText(Value) & "')"
            End If

            db = New clsDBTransaction
            db.ExecuteNonQuery(qry)

            IER = True

        Catch ex As Exception

        End Try
        Return IER

    End Function
    ''' <summary>
    ''' Scans the first table of the DataSet for a row whose Parameter equals KeyName and copies
    ''' that row's Value into KeyValue. It returns False when no row matches, or when the scan
    ''' throws because the DataSet is Nothing, has no table or holds a null Value. In those cases
    ''' KeyValue is left unchanged.
    ''' </summary>
    Protected Function ReadValue(ByVal KeyName As String, ByRef KeyValue As String, ByVal dSet As DataSet) As Boolean
        Dim IER As Boolean = False
        'Read data from the DataSet
        Try
            ' Only Tables(0) is examined, whatever name LoadNotificationData gave it.
            For Each Row As DataRow In dSet.Tables(0).Rows()
                If Row("Parameter") = KeyName Then
                    KeyValue = CStr(Row("Value"))
                    IER = True
                    ' The first matching row wins; later duplicates of the same parameter are
                    ' ignored.
                    Exit For
                End If
            Next

        Catch ex As Exception

        End Try

        Return IER
    End Function

    ''' <summary>
    ''' Removes every row for one key and plugin in the table chosen by ConfigType. Unlike
    ''' WriteValue it has no Try, so database errors reach the caller.
    ''' </summary>
    Protected Sub DeleteValue(ByVal HostName As String, ByVal PluginName As String, ByVal ConfigType As String, Optional ByVal ConfigName As String = "")

        Dim qry As String
        If ConfigType = "Clients" Then

            ' The Convert to varchar(500) compares only the first 500 characters of the column, so
            ' longer keys that share those characters match together.
            qry = "Delete From ClientConfig Where Convert(varchar(500),HostName)='" & SqlText(HostName) & "' And Convert(varchar(500),PlugName)='" & SqlText(PluginName) & "'"

        Else

            qry = "Delete From ConfigType Where Convert(varchar(500),ConfigName)='" & SqlText(ConfigName) & "' And Convert(varchar(500),PlugName)='" & SqlText(PluginName) & "'"
        End If
        Dim db As New clsDBTransaction
        db.ExecuteNonQuery(qry)
    End Sub

    ''' <summary>
    ''' Builds and runs a SELECT for one plugin's Parameter/Value rows and returns the DataSet for
    ''' ReadValue to scan. GroupName has no effect on the query.
    ''' </summary>
    Protected Function LoadNotificationData(ByVal ConFigType As String, ByVal PluginName As String, Optional ByVal GroupName As String = "", Optional ByVal ClientName As String = "", Optional ByVal ConfigName As String = "") As DataSet

        Dim dSet As DataSet = Nothing

        Dim qry As String
        If ConFigType = "Clients" Then

            ' For clients the filter uses ClientName, not a host name argument, so callers must
            ' pass the host there.
            qry = "Select HostName,PlugName, Parameter, Value " & _
            " From ClientConfig" & _
            " Where Convert(varchar(500),ClientConfig.HostName)='" & SqlText(ClientName) & "'" & _
            "  And Convert(varchar(500),ClientConfig.PlugName)= '" & SqlText(PluginName) & "'"


        Else
            qry = "Select ConfigName, PlugName,Parameter,Value" & _
            " From ConfigType" & _
            " Where Convert(varchar(500),ConfigName)='" & SqlText(ConfigName) & "'" & _
            " And Convert(varchar(500),PlugName)='" & SqlText(PluginName) & "'"

        End If

        Dim db As New clsDBTransaction
        ' The DataSet is returned as GetData gives it; no check for an empty result is made here,
        ' and a DataSet without matching rows makes every ReadValue return False.
        dSet = db.GetData(qry, "Table")


        Return dSet
    End Function
End Class
