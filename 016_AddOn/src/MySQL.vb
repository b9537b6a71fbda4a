' Keeps MySQL connection settings in module-level fields and moves them between the registry, an
' XML file and an exported XML element. It then uses those settings to write check results into
' one table per check. Every connection gets its connection string from these fields, so
' MySQLReadValues or MySQLImport has to fill them before anything connects. MySQLExecuteLog uses
' the shared MySQLConn: it opens it through StartConn when it is closed, and closes it after each
' call unless the stay-connected flag is set. When the target table is missing, MySQLExecuteLog
' builds the table from the log value array and runs the statement again. Errors are reported
' through the text log, message boxes or MySQLLastLog.
Option Explicit On
Imports MySql.Data.MySqlClient
Imports System.Xml


Module MySQL

#Region "Private Declarations"
    ''' <summary>
    ''' Connection settings read by ConnectionString, by the USE statements and by the write and
    ''' export functions. If the server name or login is empty, ConnectionString returns a message
    ''' text instead of a connection string.
    ''' </summary>
    Public Priv_MySQLServerName As String = ""
    Public Priv_MySQLDatabase As String = ""
    Public Priv_MySQLLogin As String = ""
    Public Priv_MySQLPassword As String = ""
    ''' <summary>
    ''' When False, MySQLExecuteLog closes the shared connection after every log call. When True,
    ''' the connection stays open for the next call.
    ''' </summary>
    Public Priv_MySQLStayConnected As Boolean = False

#End Region


#Region "Read Values From Registry"

    ''' <summary>
    ''' Shared connection used by MySQLExecuteLog, StartConn and StopConn. It is created once, and
    ''' StartConn reapplies the current settings each time it reopens it.
    ''' </summary>
    Public MySQLConn As New MySqlConnection

    ''' <summary>
    ''' Holds the full text of the most recently caught exception. MySQLTestConnection also returns
    ''' it in its failure text. Success never clears it.
    ''' </summary>
    Public MySQLLastLog As String = ""

    ''' <summary>
    ''' Reads the five settings in a fixed order and returns False at the first one ReadValue
    ''' reports as failed, so the later settings are not read. Returns True only when all five reads
    ''' succeed. An exception is logged and gives False.
    ''' </summary>
    Public Function MySQLReadValues() As Boolean

        Try

            If ReadValue("HKLM\SOFTWARE\PelveNia\DBLogging\MySQL\ServerName", Priv_MySQLServerName) = False Then

                MySQLReadValues = False
                Exit Function

            End If

            If ReadValue("HKLM\SOFTWARE\PelveNia\DBLogging\MySQL\Database", Priv_MySQLDatabase) = False Then

                MySQLReadValues = False
                Exit Function

            End If

            If ReadValue("HKLM\SOFTWARE\PelveNia\DBLogging\MySQL\Login", Priv_MySQLLogin) = False Then

                MySQLReadValues = False
                Exit Function

            End If

            If ReadValue("HKLM\SOFTWARE\PelveNia\DBLogging\MySQL\Password", Priv_MySQLPassword) = False Then

                MySQLReadValues = False
                Exit Function

            End If

            ' The flag is handed to ReadValue as a Boolean field, unlike the four string settings
            ' before it.
            If ReadValue("HKLM\SOFTWARE\PelveNia\DBLogging\MySQL\StayConnected", Priv_MySQLStayConnected) = False Then

                MySQLReadValues = False
                Exit Function

            End If

            MySQLReadValues = True

        Catch ex As Exception

            TextFileLogging(ex.ToString)

            Return False

        End Try

    End Function

#End Region

#Region "Write Values To Registry"

    ''' <summary>
    ''' Writes the five MySQL settings, then the shared Type and Enabled values, under the logging
    ''' key. Returns False at the first failed write, and values already written before that point
    ''' are not undone here.
    ''' </summary>
    Public Function MySQLWriteValues() As Boolean

        Try

            If WriteStringValue("HKLM\SOFTWARE\PelveNia\DBLogging\MySQL\ServerName", Priv_MySQLServerName) = False Then

                Return False

            End If

            If WriteStringValue("HKLM\SOFTWARE\PelveNia\DBLogging\MySQL\Database", Priv_MySQLDatabase) = False Then

                Return False

            End If

            If WriteStringValue("HKLM\SOFTWARE\PelveNia\DBLogging\MySQL\Login", Priv_MySQLLogin) = False Then

                Return False

            End If

            If WriteStringValue("HKLM\SOFTWARE\PelveNia\DBLogging\MySQL\Password", Priv_MySQLPassword) = False Then

                Return False

            End If

            ' The Boolean flag goes through the same string writer as the text settings.
            If WriteStringValue("HKLM\SOFTWARE\PelveNia\DBLogging\MySQL\StayConnected", Priv_MySQLStayConnected) = False Then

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

#End Region

#Region "Import Values From Specified XML File"

    ''' <summary>
    ''' Checks all five parameters before changing anything; SearchParameter returning the
    ''' "**Error**" marker counts as a failure. All five are checked even after a failure. The
    ''' fields are overwritten only when every check passed and Simulate is False, so Simulate=True
    ''' only reports whether the file would import. A load or parse exception shows a message box,
    ''' and the function keeps its default result of False.
    ''' </summary>
    Public Function MySQLImport(ByVal FileName As String, _
                                Optional ByVal Simulate As Boolean = False _
                                ) As Boolean

        Try

            Dim XMLDoc As New XmlDocument

            XMLDoc.Load(FileName)

            Dim ErrorFound As Boolean = False

            Dim tsearch As String


            tsearch = SearchParameter(xmldoc, "MySQLServerName")
            If tsearch = "**Error**" Then
                ErrorFound = True
            End If

            tsearch = SearchParameter(xmldoc, "MySQLDatabase")
            If tsearch = "**Error**" Then
                ErrorFound = True
            End If

            tsearch = SearchParameter(xmldoc, "MySQLLogin")
            If tsearch = "**Error**" Then
                ErrorFound = True
            End If

            tsearch = SearchParameter(xmldoc, "MySQLPassword")
            If tsearch = "**Error**" Then
                ErrorFound = True
            End If

            tsearch = SearchParameter(xmldoc, "MySQLStayConnected")
            If tsearch = "**Error**" Then
                ErrorFound = True
            End If

            ' Each value is looked up a second time here, not reused from the checks above.
            If Simulate = False And ErrorFound = False Then

                Priv_MySQLServerName = SearchParameter(XMLDoc, "MySQLServerName")
                Priv_MySQLDatabase = SearchParameter(XMLDoc, "MySQLDatabase")
                Priv_MySQLLogin = SearchParameter(XMLDoc, "MySQLLogin")
                Priv_MySQLPassword = SearchParameter(XMLDoc, "MySQLPassword")
                ' CBool turns "True" or "False" into the flag, but text like "yes" throws. That
                ' jumps to the handler after the four string fields have already been replaced.
                Priv_MySQLStayConnected = CBool(SearchParameter(XMLDoc, "MySQLStayConnected"))

            End If

            ' The result depends only on the checks, so a simulated run reports the same outcome a
            ' real one would.
            MySQLImport = Not (ErrorFound)

        Catch ex As Exception

            MsgBox(ex.ToString)

        End Try

    End Function

#End Region

#Region "Export Class Values Into Element To Be Integrated Into XML Document"

    ''' <summary>
    ''' Builds a detached DBLogging element in a throwaway XmlDocument, holding Enabled, Type and
    ''' the five MySQL settings. The element belongs to that temporary document, so the caller must
    ''' import it into its own document before appending it. The MySQL element names match the ones
    ''' MySQLImport looks up. On an exception a message box is shown and Nothing is returned.
    ''' </summary>
    Public Function MySQLExport() As XmlElement

        Try

            Dim xmldoc As New XmlDocument
            Dim elt_parent As XmlElement
            elt_parent = xmldoc.CreateElement("DBLogging")

            CreateAppendElement(elt_parent, "DBLoggingEnabled", Priv_Enabled)

            CreateAppendElement(elt_parent, "DBLoggingType", Priv_Type)

            CreateAppendElement(elt_parent, "MySQLServerName", Priv_MySQLServerName)

            CreateAppendElement(elt_parent, "MySQLDatabase", Priv_MySQLDatabase)

            CreateAppendElement(elt_parent, "MySQLLogin", Priv_MySQLLogin)

            CreateAppendElement(elt_parent, "MySQLPassword", Priv_MySQLPassword)

            CreateAppendElement(elt_parent, "MySQLStayConnected", Priv_MySQLStayConnected)

            MySQLExport = elt_parent

        Catch ex As Exception

            MsgBox(ex.ToString)

        End Try

    End Function

#End Region


#Region "Basic Database Creation/Params"

    Private Sub CreateDB(ByVal SQLConn As MySqlConnection, ByVal database_name As String)

        ' The connection must already be open. The connection string names no database, so the
        ' database is created at server level.
        Dim sql_query As String = ("CREATE DATABASE " + QuoteIdentifier(database_name))

        Dim sql_cmd As New MySqlCommand(sql_query, SQLConn)

        Try

            ' Only MySqlException is caught below; any other exception reaches the caller.
            sql_cmd.ExecuteNonQuery()

            MsgBox("Database created succesfully !", MsgBoxStyle.Information, "PelveNia")


        Catch ex As MySqlException

            MsgBox("Create Database fail" & vbCrLf & ex.Message, MsgBoxStyle.Critical, "PelveNia Interface")

            MySQLLastLog = ex.ToString


        End Try


    End Sub

    ''' <summary>
    ''' Selects the configured database, then creates a table with fixed columns plus one nullable
    ''' column per AdditionalFields row. In each row, column 0 is the name and column 1 is one of
    ''' the type keywords Number, String255 or Text. A failed USE is logged and table creation is
    ''' still attempted.
    ''' </summary>
    Private Sub CreateTableSchema(ByVal SQLConn As MySqlConnection, ByVal table_name As String, _
                                ByVal AdditionalFields(,) As String)

        Dim sql_cmd As New MySqlCommand

        If SQLConn.State = ConnectionState.Open Then

        Else

            StartConn()

        End If


        Dim sql_query As String = ("USE " + QuoteIdentifier(Priv_MySQLDatabase))

        Try

            sql_cmd.Connection = SQLConn

            sql_cmd.CommandText = sql_query

            sql_cmd.ExecuteNonQuery()

        Catch ex As MySqlException

            TextFileLogging("Use database fail" & vbCrLf & ex.Message)

            MySQLLastLog = ex.ToString

        End Try


        Dim i As Integer

        Dim s_additional_fields As String = ""

        ' Rows are read from last to first. For rows ("Size","Number") and ("Path","String255")
        ' the text becomes ",`Path` varchar (255) NULL,`Size` int NULL". An unknown type keyword
        ' logs and leaves without creating the table.
        For i = AdditionalFields.GetLength(0) To 1 Step -1

            Dim s As String = AdditionalFields(i - 1, 1)

            If s = "Number" Then

                s_additional_fields = s_additional_fields + "," & QuoteIdentifier(AdditionalFields(i - 1, 0)) & " int NULL"

            ElseIf s = "String255" Then

                s_additional_fields = s_additional_fields + "," & QuoteIdentifier(AdditionalFields(i - 1, 0)) & " varchar (255) NULL"

            ElseIf s = "Text" Then

                s_additional_fields = s_additional_fields + "," & QuoteIdentifier(AdditionalFields(i - 1, 0)) & " text NULL"

            Else

                TextFileLogging("Failed to create DB Structure" & vbCrLf & "Additional Field Type: " & AdditionalFields(i - 1, 1))

                Exit Sub

            End If

        Next


        ' The extra columns sit between HostName and LastUpdate. AddedRemoved defaults to 1, which
        ' is the value MySQLExecuteLog inserts and MySQLGetData filters on by default.
        sql_query = ("CREATE TABLE " & QuoteIdentifier(table_name) & " ( ID int AUTO_INCREMENT PRIMARY KEY NOT NULL , HostName varchar (64) NOT NULL " & s_additional_fields & " , LastUpdate datetime NOT NULL , AddedRemoved boolean NOT NULL DEFAULT '1' ) ")



        Try

            sql_cmd.Connection = SQLConn

            sql_cmd.CommandText = sql_query

            sql_cmd.ExecuteNonQuery()


        Catch ex As MySqlException

            TextFileLogging("Failed to create DB Structure" & vbCrLf & ex.Message)

            MySQLLastLog = ex.ToString

        End Try

    End Sub

    ''' <summary>
    ''' Treats the database as existing when USE succeeds on the given open connection. Any
    ''' exception gives False. An empty database name shows a message and leaves the default result
    ''' of False.
    ''' </summary>
    Private Function CheckDBExistance(ByVal SQLConn As MySqlConnection) As Boolean

        Dim sql_cmd As New MySqlCommand

        If Priv_MySQLDatabase = "" Then

            MsgBox("Missing database name")

        Else
            Try

                Dim sql_query As String = ("USE " + QuoteIdentifier(Priv_MySQLDatabase))


                sql_cmd.Connection = SQLConn

                sql_cmd.CommandText = sql_query

                Dim numResults As Integer = sql_cmd.ExecuteNonQuery()
                If numResults = 1 Then


                End If

                StopConn()

                Return True

            Catch ex As Exception

                Return False

            End Try

        End If

    End Function


#End Region

#Region "Connection Management"


    ''' <summary>
    ''' Builds a connection string with no database in it, which is why every caller selects one
    ''' with USE. For server db1, login user1 and an empty password, it returns "Data
    ''' Source=db1;User Id=user1;Password=".
    ''' </summary>
    Private Function ConnectionString() As String


        'check first that we have a server name, login.... that's not configurable

        If Priv_MySQLServerName = "" Then

            ConnectionString = "Missing MySQL Server Name"
            Exit Function

        End If

        If Priv_MySQLLogin = "" Then

            ConnectionString = "Missing Login"
            Exit Function

        End If

        ConnectionString = "Data Source=" + Priv_MySQLServerName + ";User Id=" + Priv_MySQLLogin + ";Password=" + Priv_MySQLPassword


    End Function

    ''' <summary>
    ''' Wraps the name in backticks and doubles any backtick inside it, so a`b becomes `a``b`. Every
    ''' table, column and database name in this module goes through it.
    ''' </summary>
    Private Function QuoteIdentifier(ByVal Name As String) As String

        Return "`" & Name.Replace("`", "``") & "`"

    End Function

    ''' <summary>
    ''' Opens its own connection rather than the shared one, selects the database and reads every
    ''' row of the table into a new DataSet. By default it reads only rows whose AddedRemoved is 1.
    ''' A MySQL error during USE or the read closes the connection, logs, and returns Nothing.
    ''' </summary>
    Public Function MySQLGetData(ByVal TableName As String, Optional ByVal FilterAddedRemoved As Boolean = True) As DataSet

        Dim dsData As New DataSet

        Dim sqlconn As New MySqlConnection

        Dim sqlcmd As New MySqlCommand

        Try


            sqlconn.ConnectionString = ConnectionString()

            sqlconn.Open()

            Dim sql As String = ("USE " + QuoteIdentifier(Priv_MySQLDatabase))

            Try

                sqlcmd.Connection = sqlconn

                sqlcmd.CommandText = sql

                sqlcmd.ExecuteNonQuery()

            Catch ex As MySqlException

                sqlconn.Close()

                TextFileLogging("Use database fail" & vbCrLf & ex.Message)

                MySQLLastLog = ex.ToString

                Return Nothing

            End Try


            ' Passing False also returns rows that MySQLExecuteLog has marked as removed.
            If FilterAddedRemoved Then

                sql = "Select * From " & QuoteIdentifier(TableName) & " Where AddedRemoved=1"

            Else

                sql = "Select * From " & QuoteIdentifier(TableName)

            End If

            Dim adapter As MySqlDataAdapter

            adapter = New MySqlDataAdapter(sql, sqlconn)

            adapter.SelectCommand.CommandType = CommandType.Text

            adapter.Fill(dsData)

            sqlconn.Close()

            Return dsData

        Catch ex As MySqlException

            If sqlconn Is Nothing = False Then

                sqlconn.Close()

            End If

            TextFileLogging("Use database fail" & vbCrLf & ex.Message)

            MySQLLastLog = ex.ToString

            Return Nothing


        End Try


    End Function


    ''' <summary>
    ''' Returns a status text instead of raising. The text reports missing parameters, a failed
    ''' connection with the exception, an existing database, or whether the user chose to create a
    ''' missing one. It uses its own connection, so the shared MySQLConn is left as it was.
    ''' </summary>
    Public Function MySQLTestConnection() As String

        Dim SQLConn As New MySqlConnection

        Dim ConnStr As String

        Dim tstring As String

        Try

            ' Checks the fields here so the user sees a short message, rather than
            ' ConnectionString's message text being used as a connection string.
            If Priv_MySQLServerName = "" Or Priv_MySQLLogin = "" Then

                tstring = "Missing parameters"

                Return tstring

            End If


            ConnStr = ConnectionString()

            SQLConn.ConnectionString = ConnStr

            SQLConn.Open()

            If CheckDBExistance(SQLConn) = False Then

                ' Only this branch asks the user anything; the answer decides between CREATE
                ' DATABASE and returning "DB Missing".
                If MsgBox("Database doesn't exist, do you want to create it now ?", MsgBoxStyle.YesNo, "PelveNia") = MsgBoxResult.Yes Then


                    CreateDB(SQLConn, Priv_MySQLDatabase)

                    SQLConn.Close()

                    tstring = "DB Created"

                    Return tstring
                Else

                    SQLConn.Close()

                    tstring = "DB Missing"

                    Return tstring

                End If

            Else

                tstring = "Test connection completed succesfully"

                Return tstring


            End If

        Catch ex As MySqlException

            MySQLLastLog = ex.ToString

            tstring = "Connection failed" & vbCrLf & MySQLLastLog

            Return tstring

        Catch ex As Exception

            MySQLLastLog = ex.ToString

            tstring = "Connection failed" & vbCrLf & MySQLLastLog

            Return tstring

        End Try


    End Function


    ''' <summary>
    ''' Sets the connection string from the current fields before every open, so changed settings
    ''' take effect on the next open. A connection string can only be set while the connection is
    ''' closed, which is why callers check State first. Failures are logged and stored rather than
    ''' raised.
    ''' </summary>
    Public Sub StartConn()

        Try

            MySQLConn.ConnectionString = ConnectionString()

            MySQLConn.Open()

        Catch ex As Exception

            TextFileLogging(ex.ToString)

            MySQLLastLog = ex.ToString

        End Try

    End Sub

    ''' <summary>
    ''' Closes only an open connection, so calling it repeatedly or before any open does nothing.
    ''' </summary>
    Public Sub StopConn()

        Try

            If MySQLConn.State = ConnectionState.Open Then

                MySQLConn.Close()

            End If

        Catch ex As Exception

            TextFileLogging(ex.ToString)

            MySQLLastLog = ex.ToString


        End Try

    End Sub

#End Region

#Region "Data Logging"

    ''' <summary>
    ''' Writes one check result for a host into the table named by CheckName. In each LogValues row,
    ''' column 0 is the column name, column 1 is the type keyword (used only if the table has to be
    ''' created) and column 2 is the value. An Action of Insert adds an active row. Any other Action
    ''' marks matching active rows as removed.
    ''' </summary>
    Public Sub MySQLExecuteLog(ByVal HostName As String, ByVal CheckName As String, _
                                ByVal LogValues(,) As String, _
                                Optional ByVal Action As String = "Insert" _
                                )
        Dim sql As String = ""

        Dim sql_cmd As New MySqlCommand

        Try

            ' The 64-character limit matches the HostName varchar(64) column that
            ' CreateTableSchema creates.
            If HostName = "" Or Len(HostName) > 64 Then

                TextFileLogging("HostName parameter is invalid")

                Exit Sub

            End If

            'remove any apostrophe
            HostName = Replace(HostName, "'", "")

            ' CheckName becomes the table name, so it must be 1 to 25 characters and contain none
            ' of ' # space * ;. InStr returns a nonzero position when a character is found, which
            ' Or treats as True.
            If CheckName = "" Or Len(CheckName) > 25 Or InStr(CheckName, "'") Or InStr(CheckName, "#") Or InStr(CheckName, " ") Or InStr(CheckName, "*") Or InStr(CheckName, ";") Then

                TextFileLogging("CheckName parameter is invalid")

                Exit Sub

            End If

            Dim i As Integer


            'check all log values, if they are string then put them back to 255 characters maximum
            For i = 0 To UBound(LogValues, 1)

                ' The array is changed in place, so the caller sees the shortened values as well.
                If Len(LogValues(i, 2)) > 255 Then

                    LogValues(i, 2) = Left(LogValues(i, 2).ToString, 255)

                End If

                ' Apostrophes are stripped after truncating, so a stored value can end up shorter
                ' than 255 characters.
                LogValues(i, 2) = Replace(LogValues(i, 2).ToString, "'", "")

            Next

            ' The comparison ignores case and surrounding spaces, so " insert" also takes the
            ' insert path.
            If Action.ToUpper.ToString.Trim = "Insert".ToUpper.ToString.Trim Then

                Dim AdditionalFieldsNames As String = ""
                Dim AdditionalFieldsValues As String = ""
                Dim i2 As Integer

                ' With two rows, Size=10 then Path=C:\x, the names become ", `Path`, `Size`" and
                ' the values ",@Value2,@Value1". Each parameter shares its index with its name, so
                ' the names and values stay paired.
                For i2 = LogValues.GetLength(0) To 1 Step -1


                    AdditionalFieldsNames = AdditionalFieldsNames & ", " & QuoteIdentifier(LogValues(i2 - 1, 0))

                    AdditionalFieldsValues = AdditionalFieldsValues & ",@Value" & i2

                    sql_cmd.Parameters.AddWithValue("@Value" & i2, LogValues(i2 - 1, 2))

                Next

                sql_cmd.Parameters.AddWithValue("@HostName", HostName)

                ' The database is selected in the same command text because the connection string
                ' names no database.
                sql = "USE " & QuoteIdentifier(Priv_MySQLDatabase) & "; INSERT INTO  " & QuoteIdentifier(CheckName) & " (HostName " & AdditionalFieldsNames & " , LastUpdate,AddedRemoved) VALUES(@HostName " & AdditionalFieldsValues & ", NOW(),1)"

            Else

                Dim FilterValues As String = ""
                Dim i2 As Integer

                For i2 = LogValues.GetLength(0) To 1 Step -1


                    ' With one row named Size, FilterValues becomes " AND `Size`=@Value1".
                    FilterValues = FilterValues & " AND " & QuoteIdentifier(LogValues(i2 - 1, 0)) & "=@Value" & i2

                    sql_cmd.Parameters.AddWithValue("@Value" & i2, LogValues(i2 - 1, 2))

                Next

                ' Removes the leading " AND" and keeps the space before the column name. With an
                ' empty LogValues array the length is negative and this throws; the outer handler
                ' then logs the exception.
                FilterValues = FilterValues.Substring(4, FilterValues.Length - 4)

                sql_cmd.Parameters.AddWithValue("@HostName", HostName)

                ' Only rows still marked 1 for this host whose listed columns all match are
                ' flipped to 0, with their LastUpdate refreshed.
                sql = "USE " & QuoteIdentifier(Priv_MySQLDatabase) & "; UPDATE  " & QuoteIdentifier(CheckName) & " SET " & vbCrLf & " AddedRemoved = 0, " & vbCrLf & " LastUpdate = NOW() " & vbCrLf & " WHERE  HostName = @HostName AND  " & FilterValues & " AND AddedRemoved = 1"

            End If


            ' Opens only when closed, since StartConn cannot set the connection string on an open
            ' connection.
            If MySQLConn.State = ConnectionState.Open Then


            Else

                StartConn()


            End If


            sql_cmd.Connection = MySQLConn

            sql_cmd.CommandText = sql

            Try

                sql_cmd.ExecuteNonQuery()

            Catch ex As MySqlException

                ' For error number 1146, the table is created from LogValues and the same command
                ' is run once more. The type keywords in column 1 must therefore be valid, or the
                ' retry has no table to write to.
                If ex.Number = 1146 Then

                    CreateTableSchema(MySQLConn, CheckName, LogValues)

                    If sql = "" Then

                        'ignore
                    Else

                        Try

                            sql_cmd.CommandText = sql

                            sql_cmd.ExecuteNonQuery()

                        Catch ex2 As Exception

                            TextFileLogging(ex.ToString)

                        End Try


                    End If

                ElseIf ex.Number = 913 Then

                    ' Error number 913 is logged as a missing database, and the statement is not
                    ' retried.
                    TextFileLogging("Failed to log, DB doesn't exist")

                Else

                    TextFileLogging(ex.ToString)

                End If

            End Try

            ' The connection is closed even after a logged failure, as long as the handler above
            ' did not throw.
            If Priv_MySQLStayConnected = False Then

                StopConn()

            End If


        Catch ex As Exception

            TextFileLogging(ex.ToString)

            MySQLLastLog = ex.ToString

        End Try

    End Sub

    Public Sub MySQLExecuteLogUtil(ByVal HostName As String, ByVal CheckName As String, _
                               ByVal LogValues(,) As String, _
                               Optional ByVal Action As String = "Insert" _
                               )


    End Sub

#End Region

#Region "UNUSED"

    Private Sub MySQLCreateTableSchema(ByVal MSSQLConn As MySqlConnection, ByVal table_name As String, _
                              ByVal AdditionalFields(,) As String)

        Dim sql_cmd As New MySqlCommand

        If MySQLConn.State = ConnectionState.Open Then

        Else

            MySQLConn.Open()

        End If


        Dim sql_query As String = ("USE " + QuoteIdentifier(MSSQL.Priv_MSSQLDatabase))

        Try

            sql_cmd.Connection = MSSQLConn

            sql_cmd.CommandText = sql_query

            sql_cmd.ExecuteNonQuery()

        Catch ex As MySqlException

            TextFileLogging("Use database fail" & vbCrLf & ex.Message)

            MySQLLastLog = ex.ToString

        End Try


        Dim i As Integer

        Dim s_additional_fields As String = ""

        For i = AdditionalFields.GetLength(0) To 1 Step -1

            Dim s As String = AdditionalFields(i - 1, 1)

            If s = "Number" Then

                s_additional_fields = s_additional_fields + "," & QuoteIdentifier(AdditionalFields(i - 1, 0)) & " int NULL"

            ElseIf s = "String255" Then

                s_additional_fields = s_additional_fields + "," & QuoteIdentifier(AdditionalFields(i - 1, 0)) & " varchar (255) NULL"

            ElseIf s = "Text" Then

                s_additional_fields = s_additional_fields + "," & QuoteIdentifier(AdditionalFields(i - 1, 0)) & " text NULL"

            Else

                TextFileLogging("Failed to create DB Structure" & vbCrLf & "Additional Field Type: " & AdditionalFields(i - 1, 1))

                Exit Sub

            End If

        Next


        sql_query = "CREATE TABLE [dbo].[" & table_name & "] ( " & _
                    "[HostName] [nvarchar] (64) NOT NULL " & s_additional_fields & _
                    ") "

        Try

            sql_cmd.Connection = MSSQLConn

            sql_cmd.CommandText = sql_query

            sql_cmd.ExecuteNonQuery()


        Catch ex As MySqlException

            TextFileLogging("Failed to create DB Structure" & vbCrLf & ex.Message)

            MySQLLastLog = ex.ToString

        End Try

    End Sub

#End Region

End Module
