' Stores SQL Server logging settings in module-wide fields, moves them to and from the registry
' and an XML document, and writes check results into tables named after each check. The settings
' are filled by MSSQLReadValues or MSSQLImport, and ConnectionString builds the connection text
' from them. The three logging routines share MSSQLConn, which StartConn opens on demand and
' StopConn closes after each call when Priv_MSSQLStayConnected is False. Each logging routine
' sends one parameterized command. When the server reports error 208, the routine creates the
' table with its schema routine and runs the same command again. Caught failures are written with
' TextFileLogging, shown in message boxes or kept in MSSQLLastLog instead of being rethrown.
Imports System.Xml

Module MSSQL

    ''' <summary>
    ''' Connection settings shared by every routine here; they are filled from the registry by
    ''' MSSQLReadValues or from XML by MSSQLImport.
    ''' </summary>
    Public Priv_MSSQLServerName As String = ""
    Public Priv_MSSQLDatabase As String = ""
    Public Priv_MSSQLLogin As String = ""
    Public Priv_MSSQLPassword As String = ""
    Public Priv_MSSQLUseIntegratedSecurity As Boolean = False
    ''' <summary>
    ''' When False, each logging call closes MSSQLConn through StopConn after its command; the
    ''' default keeps the connection open between calls.
    ''' </summary>
    Public Priv_MSSQLStayConnected As Boolean = True
    ''' <summary>
    ''' A single connection reused by the three logging routines; StartConn sets its connection
    ''' string each time it opens it.
    ''' </summary>
    Private MSSQLConn As New SqlClient.SqlConnection
    ''' <summary>
    ''' Holds the text of the latest caught exception; MSSQLTestConnection returns it in its failure
    ''' message.
    ''' </summary>
    Private MSSQLLastLog As String = ""

    ''' <summary>
    ''' Loads the six settings in order and stops at the first ReadValue that returns False, so
    ''' later fields keep their previous values; any exception is logged and reported as False.
    ''' </summary>
    Public Function MSSQLReadValues() As Boolean
        Try

            If ReadValue("HKLM\SOFTWARE\PelveNia\DBLogging\MSSQL\ServerName", Priv_MSSQLServerName) = False Then
                Return False
            End If

            If ReadValue("HKLM\SOFTWARE\PelveNia\DBLogging\MSSQL\Database", Priv_MSSQLDatabase) = False Then
                Return False
            End If

            If ReadValue("HKLM\SOFTWARE\PelveNia\DBLogging\MSSQL\Login", Priv_MSSQLLogin) = False Then
                Return False
            End If

            If ReadValue("HKLM\SOFTWARE\PelveNia\DBLogging\MSSQL\Password", Priv_MSSQLPassword) = False Then
                Return False
            End If

            If ReadValue("HKLM\SOFTWARE\PelveNia\DBLogging\MSSQL\UseIntegratedSecurity", Priv_MSSQLUseIntegratedSecurity) = False Then
                Return False
            End If

            If ReadValue("HKLM\SOFTWARE\PelveNia\DBLogging\MSSQL\StayConnected", Priv_MSSQLStayConnected) = False Then
                Return False
            End If

            Return True

        Catch ex As Exception

            TextFileLogging(ex.ToString)
            Return False

        End Try

    End Function

    ''' <summary>
    ''' Writes the six settings plus the module-wide Priv_Type and Priv_Enabled, stopping at the
    ''' first write that returns False; the Boolean settings also go through WriteStringValue.
    ''' </summary>
    Public Function MSSQLWriteValues() As Boolean

        Try

            If WriteStringValue("HKLM\SOFTWARE\PelveNia\DBLogging\MSSQL\ServerName", Priv_MSSQLServerName) = False Then
                Return False
            End If

            If WriteStringValue("HKLM\SOFTWARE\PelveNia\DBLogging\MSSQL\Database", Priv_MSSQLDatabase) = False Then
                Return False
            End If

            If WriteStringValue("HKLM\SOFTWARE\PelveNia\DBLogging\MSSQL\Login", Priv_MSSQLLogin) = False Then
                Return False
            End If

            If WriteStringValue("HKLM\SOFTWARE\PelveNia\DBLogging\MSSQL\Password", Priv_MSSQLPassword) = False Then
                Return False
            End If

            If WriteStringValue("HKLM\SOFTWARE\PelveNia\DBLogging\MSSQL\UseIntegratedSecurity", Priv_MSSQLUseIntegratedSecurity) = False Then
                Return False
            End If

            If WriteStringValue("HKLM\SOFTWARE\PelveNia\DBLogging\MSSQL\StayConnected", Priv_MSSQLStayConnected) = False Then
                Return False
            End If

            If WriteStringValue("HKLM\SOFTWARE\PelveNia\DBLogging\Type", Priv_Type) = False Then
                Return False
            End If

            If WriteStringValue("HKLM\SOFTWARE\PelveNia\DBLogging\Enabled", Priv_Enabled) = False Then
                Return False
            End If

            Return True

        Catch ex As Exception

            TextFileLogging(ex.ToString)
            Return False

        End Try

    End Function

    ''' <summary>
    ''' Checks all six MSSQL parameters before touching any field, so a file missing one leaves the
    ''' settings unchanged; with Simulate set it only reports whether the file is complete. Returns
    ''' True when every parameter was found.
    ''' </summary>
    Public Function MSSQLImport(ByVal FileName As String, Optional ByVal Simulate As Boolean = False) As Boolean

        Try

            Dim mydoc As New XmlDocument

            'Import XML
            mydoc.Load(FileName)

            Dim InvalidParameter As Boolean = False

            'Search Imported Parameters
            Dim mynode As String = SearchParameter(mydoc, "MSSQLServerName")
            ' SearchParameter signals a missing parameter with the "**Error**" marker; the flag is
            ' never cleared afterwards, so one missing entry fails the whole import.
            If mynode = "**Error**" Then InvalidParameter = True

            mynode = SearchParameter(mydoc, "MSSQLDatabase")
            If mynode = "**Error**" Then InvalidParameter = True

            mynode = SearchParameter(mydoc, "MSSQLLogin")
            If mynode = "**Error**" Then InvalidParameter = True

            mynode = SearchParameter(mydoc, "MSSQLPassword")
            If mynode = "**Error**" Then InvalidParameter = True

            mynode = SearchParameter(mydoc, "MSSQLUseIntegratedSecurity")
            If mynode = "**Error**" Then InvalidParameter = True

            mynode = SearchParameter(mydoc, "MSSQLStayConnected")
            If mynode = "**Error**" Then InvalidParameter = True

            ' Each value is searched again here instead of being kept from the checks above; the
            ' two Boolean fields take the string through VB's implicit conversion, and text that
            ' can't convert raises an exception handled below.
            If Simulate = False And InvalidParameter = False Then

                Priv_MSSQLServerName = SearchParameter(mydoc, "MSSQLServerName")
                Priv_MSSQLDatabase = SearchParameter(mydoc, "MSSQLDatabase")
                Priv_MSSQLLogin = SearchParameter(mydoc, "MSSQLLogin")
                Priv_MSSQLPassword = SearchParameter(mydoc, "MSSQLPassword")
                Priv_MSSQLUseIntegratedSecurity = SearchParameter(mydoc, "MSSQLUseIntegratedSecurity")
                Priv_MSSQLStayConnected = SearchParameter(mydoc, "MSSQLStayConnected")

            End If

            If InvalidParameter = True Then
                Return False
            Else
                Return True
            End If

        Catch ex As Exception

            ' After showing the error the function ends without a Return, so the caller gets the
            ' Boolean default False.
            MsgBox(ex.ToString)

        End Try

    End Function

    ''' <summary>
    ''' Builds a DBLogging element holding Enabled, Type and the six MSSQL settings. The element
    ''' belongs to a new XmlDocument, so a caller must import it into its own document before
    ''' appending it. Returns Nothing after showing an error.
    ''' </summary>
    Public Function MSSQLExport() As XmlElement

        Try

            Dim MSSQLDoc As New XmlDocument

            'Config Elements
            Dim DBLoggingNode As XmlElement = MSSQLDoc.CreateElement("DBLogging")

            CreateAppendElement(DBLoggingNode, "DBLoggingEnabled", Priv_Enabled)
            CreateAppendElement(DBLoggingNode, "DBLoggingType", Priv_Type)
            CreateAppendElement(DBLoggingNode, "MSSQLServerName", Priv_MSSQLServerName)
            CreateAppendElement(DBLoggingNode, "MSSQLDatabase", Priv_MSSQLDatabase)
            CreateAppendElement(DBLoggingNode, "MSSQLLogin", Priv_MSSQLLogin)
            CreateAppendElement(DBLoggingNode, "MSSQLPassword", Priv_MSSQLPassword)
            CreateAppendElement(DBLoggingNode, "MSSQLUseIntegratedSecurity", Priv_MSSQLUseIntegratedSecurity)
            CreateAppendElement(DBLoggingNode, "MSSQLStayConnected", Priv_MSSQLStayConnected)

            Return DBLoggingNode

        Catch ex As Exception

            MsgBox(ex.ToString)

        End Try

    End Function

    ''' <summary>
    ''' Wraps a name in square brackets and doubles any closing bracket, so "a]b" becomes "[a]]b]"
    ''' and stays a single identifier.
    ''' </summary>
    Private Function QuoteIdentifier(ByVal name As String) As String
        Return "[" & Replace(name, "]", "]]") & "]"
    End Function

    ''' <summary>
    ''' Runs CREATE DATABASE on a connection that is already open; both success and failure are
    ''' reported in a message box, and the failure text is also kept in MSSQLLastLog.
    ''' </summary>
    Private Sub CreateDB(ByVal MSSQLConn As SqlClient.SqlConnection, ByVal database_name As String)

        Dim sql As String = "CREATE DATABASE " & database_name
        Dim cmd As New SqlClient.SqlCommand(sql, MSSQLConn)

        Try
            cmd.ExecuteNonQuery()
            MsgBox("Database created succesfully !", MsgBoxStyle.Information, "PelveNia")
        Catch ex As SqlClient.SqlException
            MsgBox("Create Database fail" + vbNewLine + ex.Message, MsgBoxStyle.Critical, "PelveNia Interface")
            MSSQLLastLog = ex.ToString
        End Try

    End Sub

    ''' <summary>
    ''' Reads LogValues as an n-by-3 array: column 0 holds the name and column 1 the type, walked
    ''' from the last row to the first. Each known type adds one nullable column; an unknown type
    ''' logs and exits without creating the table.
    ''' </summary>
    Private Sub CreateTableSchema(ByVal MSSQLConn As SqlClient.SqlConnection, ByVal table_name As String, ByVal LogValues(,) As String)

        Dim LogValue(,) As String
        Dim cmd As New SqlClient.SqlCommand
        Dim sql As String
        Dim dQuery As String
        Dim i As Integer

        ' 1 is ConnectionState.Open, so the connection is opened only when it is not already open.
        If MSSQLConn.State <> 1 Then MSSQLConn.Open()

        'Select Database
        sql = "USE " & Priv_MSSQLDatabase

        Try
            cmd.Connection = MSSQLConn
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
        Catch ex As SqlClient.SqlException
            TextFileLogging("Use database fail" + vbNewLine + ex.Message)
            MSSQLLastLog = ex.ToString
        End Try

        'Create Log Table

        LogValue = LogValues

        dQuery = ""

        ' Rows ("Disk","Number") then ("Note","Text") give dQuery ",[Note] [Text] NULL,[Disk]
        ' [int] NULL" because the last row is handled first; MSSQLExecuteLog walks the rows in the
        ' same order.
        For i = LogValue.GetLength(0) To 1 Step -1

            Select Case LogValue(i - 1, 1)

                Case "Number"
                    dQuery = dQuery + "," & QuoteIdentifier(LogValue(i - 1, 0)) & " [int] NULL"
                Case "String255"
                    dQuery = dQuery + "," & QuoteIdentifier(LogValue(i - 1, 0)) & " [nvarchar] (255) NULL"
                Case "Text"
                    dQuery = dQuery + "," & QuoteIdentifier(LogValue(i - 1, 0)) & " [Text] NULL"
                Case Else
                    TextFileLogging("Failed to create DB Structure" + vbNewLine + "Additional Field Type: " & LogValue(i - 1, 1))
                    Exit Sub
            End Select

        Next

        ' The fixed columns come first: an identity ID, the host, the result, the message, the
        ' check date, and a recovery flag defaulting to 0 with its date. The leading comma of
        ' dQuery joins the extra columns after RecoveredDate.
        sql = "CREATE TABLE [dbo]." & QuoteIdentifier(table_name) & " ( [ID] [int] IDENTITY (1, 1) NOT NULL , [HostName] [nvarchar] (64) NOT NULL , [Result] [int] NOT NULL , [MessageString] [nvarchar] (255) NULL , [CheckDate] [datetime] NOT NULL , [Recovered] [bit] NOT NULL DEFAULT (0), [RecoveredDate] [datetime] NULL " & dQuery & ") ON [PRIMARY]"

        Try
            cmd.Connection = MSSQLConn
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
        Catch ex As SqlClient.SqlException
            TextFileLogging("Failed to create DB Structure" + vbNewLine + ex.Message)
            MSSQLLastLog = ex.ToString
        End Try

    End Sub

    ''' <summary>
    ''' Creates the host, group and OS table used by MSSQLExecuteLogConfigGroup, after selecting the
    ''' configured database the same way CreateTableSchema does.
    ''' </summary>
    Private Sub CreateConfigGroupTableSchema(ByVal MSSQLConn As SqlClient.SqlConnection, ByVal table_name As String)

        Dim cmd As New SqlClient.SqlCommand
        Dim sql As String

        If MSSQLConn.State <> 1 Then MSSQLConn.Open()

        'Select Database
        sql = "USE " & Priv_MSSQLDatabase

        Try
            cmd.Connection = MSSQLConn
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
        Catch ex As SqlClient.SqlException
            TextFileLogging("Use database fail" + vbNewLine + ex.Message)
            MSSQLLastLog = ex.ToString
        End Try

        'Create Log Table

        sql = "CREATE TABLE [dbo].[" & table_name & "] ( [HostName] [nvarchar] (64) NOT NULL , [GroupName] [nvarchar] (64) NOT NULL , [OSName] [nvarchar] (255) NULL ) ON [PRIMARY]"

        Try
            cmd.Connection = MSSQLConn
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
        Catch ex As SqlClient.SqlException
            TextFileLogging("Failed to create DB Structure" + vbNewLine + ex.Message)
            MSSQLLastLog = ex.ToString
        End Try

    End Sub

    ''' <summary>
    ''' Selects the configured database on the given open connection. On success it closes the
    ''' connection and returns True; a failed USE returns False and leaves the connection open for
    ''' CreateDB. With an empty database name it shows a message and returns the default False.
    ''' </summary>
    Private Function CheckDBExistance(ByVal MSSQLConn As SqlClient.SqlConnection) As Boolean

        Dim cmd As New SqlClient.SqlCommand

        If Priv_MSSQLDatabase = "" Then
            MsgBox("Missing database name")
        Else

            Try

                Dim sql As String = "USE " & Priv_MSSQLDatabase
                cmd.Connection = MSSQLConn
                cmd.CommandText = sql
                cmd.ExecuteNonQuery()

                MSSQLConn.Close()
                Return True

            Catch ex As Exception
                Return False
            End Try

        End If

    End Function

    ''' <summary>
    ''' Builds the connection text from the settings, or returns a plain message instead when the
    ''' server name is empty, or the login is empty without integrated security. The text names no
    ''' database, so the routines here select it with USE or with three-part names. Example: server
    ''' "srv", login "u", password "p" gives "Data Source=srv;User Id=u;Password=p".
    ''' </summary>
    Private Function ConnectionString() As String

        Dim s As String

        If Priv_MSSQLServerName = "" Then

            s = "Missing SQLServerName"
            Return (s)

        End If

        If Priv_MSSQLUseIntegratedSecurity = True Then

            s = "Data Source=%sqlservername%;Integrated Security=SSPI"

        Else

            If Priv_MSSQLLogin = "" Then

                s = "Missing Login"
                Return (s)

            End If

        End If

        ' This branch is reached only with integrated security off and a login present, so s is
        ' always assigned before the replacements below.
        If Priv_MSSQLUseIntegratedSecurity = False Then

            s = "Data Source=%sqlservername%;User Id=%user%;Password=%password%"

        End If

        ' With integrated security the template has no %user% or %password% placeholders, so those
        ' two replacements leave it unchanged.
        s = Replace(s, "%sqlservername%", Priv_MSSQLServerName)
        s = Replace(s, "%user%", Priv_MSSQLLogin)
        s = Replace(s, "%password%", Priv_MSSQLPassword)

        Return s

    End Function

    ''' <summary>
    ''' Opens a throwaway connection and reports the outcome as text; a login is required here even
    ''' when integrated security is set. If the database is missing, the user may create it. Only
    ''' SqlException is caught, so other errors reach the caller.
    ''' </summary>
    Public Function MSSQLTestConnection() As String

        Dim s As String
        Dim c As New SqlClient.SqlConnection

        Try

            If Priv_MSSQLServerName = "" Or Priv_MSSQLLogin = "" Then

                MSSQLTestConnection = "Missing parameters"

            Else

                s = ConnectionString()
                c.ConnectionString = s
                c.Open()

                ' CheckDBExistance already closes c when the database exists, so only the other
                ' paths close it here.
                If CheckDBExistance(c) = False Then

                    If MsgBox("Database doesn't exist, do you want to create it now ?", MsgBoxStyle.YesNo, "PelveNia") = MsgBoxResult.Yes Then

                        CreateDB(c, Priv_MSSQLDatabase)
                        c.Close()
                        MSSQLTestConnection = "DB Created"

                    Else

                        c.Close()
                        MSSQLTestConnection = "DB Missing"

                    End If

                Else

                    MSSQLTestConnection = "Test connection completed succesfully"

                End If

            End If

        Catch ex As SqlClient.SqlException

            MSSQLLastLog = ex.ToString
            MSSQLTestConnection = "Connection failed" + vbNewLine + MSSQLLastLog

        End Try

    End Function

    ''' <summary>
    ''' Refreshes the connection string from the current settings before opening, so changed fields
    ''' apply on the next open; a failure is logged and leaves the connection closed.
    ''' </summary>
    Public Sub StartConn()

        Try
            MSSQLConn.ConnectionString = ConnectionString()
            MSSQLConn.Open()
        Catch ex As Exception
            TextFileLogging(ex.ToString)
            MSSQLLastLog = ex.ToString
        End Try

    End Sub

    ''' <summary>
    ''' Closes MSSQLConn only when it is open (state 1).
    ''' </summary>
    Public Sub StopConn()

        Try
            If MSSQLConn.State = 1 Then MSSQLConn.Close()
        Catch ex As Exception
            TextFileLogging(ex.ToString)
            MSSQLLastLog = ex.ToString
        End Try

    End Sub

    ''' <summary>
    ''' Writes one check result into the table named by CheckName. A Result other than 3 inserts a
    ''' row with the extra LogValues columns; a Result of 3 marks every unrecovered row of the host
    ''' as recovered. Names are checked first and the values are sent as parameters.
    ''' </summary>
    Public Sub MSSQLExecuteLog(ByVal Hostname As String, ByVal CheckName As String, ByVal Result As Integer, ByVal MessageString As String, ByVal LogValues(,) As String)

        Dim sql As String = ""
        Dim cmd As New SqlClient.SqlCommand
        Dim valuesquery As String
        Dim fullvalue As String
        Dim i As Integer

        Try

            'Checking hostname parameter validity
            If Hostname = "" Or Len(Hostname) > 64 Then
                TextFileLogging("HostName parameter is invalid")
                Exit Sub
            Else
                Hostname = Replace(Hostname, "'", "")
            End If

            'Checking checkname parameter validity
            If (CheckName = "" Or Len(CheckName) > 25) Or InStr(CheckName, "'") Or InStr(CheckName, "#") Or InStr(CheckName, " ") Or InStr(CheckName, "*") Or InStr(CheckName, ";") Then
                TextFileLogging("CheckName parameter is invalid")
                Exit Sub
            End If

            'Checking Message String parameter validity
            If Len(MessageString) > 255 Then
                MessageString = Left(MessageString, 255)
            End If

            MessageString = Replace(MessageString, "'", "")

            If Result <> 3 Then

                valuesquery = ""
                fullvalue = ""

                'Writing Logs
                For i = LogValues.GetLength(0) To 1 Step -1

                    valuesquery = valuesquery + ", " & QuoteIdentifier(LogValues(i - 1, 0))

                    fullvalue = fullvalue + ",@Value" & i
                    ' The & "" turns a Nothing value into an empty string before it is bound.
                    cmd.Parameters.Add("@Value" & i, LogValues(i - 1, 2) & "")

                Next

                sql = "INSERT INTO [" & Priv_MSSQLDatabase & "].[dbo]." & QuoteIdentifier(CheckName) & "([HostName], [Result], [MessageString], [CheckDate]" & valuesquery & ") VALUES(@HostName, @Result, @MessageString,  GETDATE() " & fullvalue + ")"
                cmd.Parameters.Add("@Result", Result)
                cmd.Parameters.Add("@MessageString", MessageString & "")

            Else

                'Writing recovery
                sql = "UPDATE [" & Priv_MSSQLDatabase & "].[dbo]." & QuoteIdentifier(CheckName) & " SET " & vbNewLine + " [Recovered] = 1, " + vbNewLine + " [RecoveredDate] = GETDATE() " + vbNewLine + " WHERE [HostName] = @HostName AND [Recovered] = 0"

            End If

            ' @HostName is added in both branches; the recovery UPDATE uses only this parameter
            ' and sets Recovered and RecoveredDate on every row of the host still at 0.
            cmd.Parameters.Add("@HostName", Hostname)

            ' The shared connection is opened on demand; if StartConn fails, executing on the
            ' closed connection throws a non-SQL exception that the outer Catch logs.
            If MSSQLConn.State <> 1 Then StartConn()

            cmd.Connection = MSSQLConn
            cmd.CommandText = sql

            Try

                cmd.ExecuteNonQuery()

            Catch ex As SqlClient.SqlException

                ' Error 208 is handled as a missing table: the table is created from LogValues,
                ' and the same command with its parameters runs once more; a second failure is
                ' only logged.
                If ex.Number = 208 Then

                    CreateTableSchema(MSSQLConn, CheckName, LogValues)

                    If sql <> "" Then
                        Try
                            cmd.CommandText = sql
                            cmd.ExecuteNonQuery()
                        Catch exc As Exception
                            TextFileLogging(ex.ToString)
                        End Try
                    End If
                ElseIf ex.Number = 913 Then
                    ' Error 913 is logged as a missing database, and no creation is attempted.
                    TextFileLogging("Failed to log, DB doesn't exist")
                Else
                    TextFileLogging(ex.ToString)
                End If

            End Try

            cmd.Dispose()

            ' Without StayConnected the connection is closed after every call, so the next call
            ' reopens it through StartConn.
            If Priv_MSSQLStayConnected = False Then

                StopConn()

            End If

        Catch ex As Exception

            TextFileLogging(ex.ToString)
            MSSQLLastLog = ex.ToString

        End Try

    End Sub

    ''' <summary>
    ''' Keeps one ConfigGroup row per host and group: the batch deletes any matching row and inserts
    ''' the new one in a single command. The table is created on error 208 and the batch is run
    ''' again, as in MSSQLExecuteLog.
    ''' </summary>
    Public Sub MSSQLExecuteLogConfigGroup(ByVal Hostname As String, ByVal WorkGroup As String, ByVal OSName As String)

        Dim sql As String = ""
        Dim cmd As New SqlClient.SqlCommand

        Try

            'Checking hostname parameter validity
            If Hostname = "" Or Len(Hostname) > 64 Then
                TextFileLogging("HostName parameter is invalid")
                Exit Sub
            End If

            'Delete existing group info
            sql = "DELETE FROM [" & Priv_MSSQLDatabase & "].[dbo].[ConfigGroup] WHERE [HostName]=@HostName AND [GroupName]=@GroupName;" & vbNewLine

            sql = sql & "INSERT INTO [" & Priv_MSSQLDatabase & "].[dbo].[ConfigGroup]([HostName], [GroupName], [OSName]) VALUES(@HostName,@GroupName,@OSName)"

            cmd.Parameters.Add("@HostName", Hostname)
            cmd.Parameters.Add("@GroupName", WorkGroup & "")
            cmd.Parameters.Add("@OSName", OSName & "")

            If MSSQLConn.State <> 1 Then StartConn()

            cmd.Connection = MSSQLConn
            cmd.CommandText = sql

            Try

                cmd.ExecuteNonQuery()

            Catch ex As SqlClient.SqlException

                If ex.Number = 208 Then

                    CreateConfigGroupTableSchema(MSSQLConn, "ConfigGroup")

                    If sql <> "" Then
                        Try
                            cmd.CommandText = sql
                            cmd.ExecuteNonQuery()
                        Catch exc As Exception
                            TextFileLogging(ex.ToString)
                        End Try
                    End If
                ElseIf ex.Number = 913 Then
                    TextFileLogging("Failed to log, DB doesn't exist")
                Else
                    TextFileLogging(ex.ToString)
                End If

            End Try

            cmd.Dispose()

            If Priv_MSSQLStayConnected = False Then

                StopConn()

            End If

        Catch ex As Exception

            TextFileLogging(ex.ToString)
            MSSQLLastLog = ex.ToString

        End Try

    End Sub

    ''' <summary>
    ''' Records the latest check text per host and plugin in LastCheckInfo with the same
    ''' delete-then-insert batch, after the same HostName and CheckName checks as MSSQLExecuteLog.
    ''' </summary>
    Public Sub MSSQLExecuteLastLog(ByVal Hostname As String, ByVal CheckName As String, ByVal LastCheck As String)

        Dim sql As String = ""
        Dim cmd As New SqlClient.SqlCommand

        Try

            'Checking hostname parameter validity
            If Hostname = "" Or Len(Hostname) > 64 Then
                TextFileLogging("HostName parameter is invalid")
                Exit Sub
            Else
                Hostname = Replace(Hostname, "'", "")
            End If

            'Checking checkname parameter validity
            If (CheckName = "" Or Len(CheckName) > 25) Or InStr(CheckName, "'") Or InStr(CheckName, "#") Or InStr(CheckName, " ") Or InStr(CheckName, "*") Or InStr(CheckName, ";") Then
                TextFileLogging("CheckName parameter is invalid")
                Exit Sub
            End If

            sql = "DELETE FROM [" & Priv_MSSQLDatabase & "].[dbo].[LastCheckInfo] WHERE [HostName]=@HostName AND [PluginName]=@PluginName;" & vbNewLine

            sql = sql & "INSERT INTO [" & Priv_MSSQLDatabase & "].[dbo].[LastCheckInfo]([HostName], [PluginName], [LastCheck]) VALUES(@HostName, @PluginName, @LastCheck)"

            cmd.Parameters.Add("@HostName", Hostname)
            cmd.Parameters.Add("@PluginName", CheckName)
            cmd.Parameters.Add("@LastCheck", LastCheck & "")

            If MSSQLConn.State <> 1 Then StartConn()

            cmd.Connection = MSSQLConn
            cmd.CommandText = sql

            Try

                cmd.ExecuteNonQuery()

            Catch ex As SqlClient.SqlException

                If ex.Number = 208 Then

                    CreateLastCheckSchema(MSSQLConn, "LastCheckInfo")

                    If sql <> "" Then
                        Try
                            cmd.CommandText = sql
                            cmd.ExecuteNonQuery()
                        Catch exc As Exception
                            TextFileLogging(ex.ToString)
                        End Try
                    End If
                ElseIf ex.Number = 913 Then
                    TextFileLogging("Failed to log, DB doesn't exist")
                Else
                    TextFileLogging(ex.ToString)
                End If

            End Try

            If Priv_MSSQLStayConnected = False Then

                StopConn()

            End If

        Catch ex As Exception

            TextFileLogging(ex.ToString)
            MSSQLLastLog = ex.ToString

        End Try

    End Sub

    ''' <summary>
    ''' Creates the LastCheckInfo table with three required nvarchar(64) columns; as in the other
    ''' schema routines, a failed USE is logged and the CREATE TABLE still runs.
    ''' </summary>
    Private Sub CreateLastCheckSchema(ByVal MSSQLConn As SqlClient.SqlConnection, ByVal table_name As String)

        Dim cmd As New SqlClient.SqlCommand
        Dim sql As String

        If MSSQLConn.State <> 1 Then MSSQLConn.Open()

        'Select Database
        sql = "USE " & Priv_MSSQLDatabase

        Try
            cmd.Connection = MSSQLConn
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
        Catch ex As SqlClient.SqlException
            TextFileLogging("Use database fail" + vbNewLine + ex.Message)
            MSSQLLastLog = ex.ToString
        End Try

        'Create Log Table

        sql = "CREATE TABLE [dbo].[" & table_name & "] ([HostName] [nvarchar] (64) NOT NULL ,[PluginName] [nvarchar] (64) NOT NULL ,[LastCheck] [nvarchar] (64) NOT NULL)"

        Try
            cmd.Connection = MSSQLConn
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
        Catch ex As SqlClient.SqlException
            TextFileLogging("Failed to create DB Structure" + vbNewLine + ex.Message)
            MSSQLLastLog = ex.ToString
        End Try

    End Sub

End Module
