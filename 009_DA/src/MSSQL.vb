' Writes monitoring results and host inventory into SQL Server through one SqlConnection kept in a
' field. The logging methods build a parameterized command or batch and open the connection when
' it is not open. They then execute it, close the connection and return the status held in
' MSSQLLastLog: "Success" or an error text. When execution fails with SQL error 208,
' CreateTableSchema (from the caller's column list, for check logs) or CreateSchema with
' CreateTableStructure (from fixed layouts) tries to create the target table, and the command is
' run once more. MSSQLGetData and IsExist let the hardware and software sync compare incoming rows
' with stored active rows.
Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Data.SqlClient
Imports System.Management
Imports System
Imports System.Diagnostics
Imports System.Text


Public Class MSSQL
    ''' <summary>
    ''' Shared by all methods of the class. The logging methods open it on demand through StartConn
    ''' and close it through StopConn, and the private schema builders receive this same object as a
    ''' parameter. MSSQLGetData also closes it, so a caller that reads data and then writes must
    ''' reopen it, as MSSQLExecuteLogAssets does.
    ''' </summary>
    Private MSSQLConn As New System.Data.SqlClient.SqlConnection
    ''' <summary>
    ''' Status text of the last operation, which the logging methods return. It holds "Success"
    ''' after a command ran, otherwise a message or exception text. Connection and CREATE TABLE
    ''' failures are also written here, and the calling method's later outcome often overwrites
    ''' them.
    ''' </summary>
    Private MSSQLLastLog As String = ""
    Private ProcessComplte As Boolean = False

    ''' <summary>
    ''' Sets the connection string and opens the shared connection. Any exception is caught and
    ''' stored in MSSQLLastLog instead of being thrown, so a failed open shows up only when the next
    ''' command runs on a closed connection.
    ''' </summary>
    Public Sub StartConn()

        Try

            ' The connection string can only be assigned while the connection is not open, which
            ' is why callers invoke StartConn only after checking that State is not Open.
            MSSQLConn.ConnectionString = ConnectionString()
            MSSQLConn.Open()
        Catch ex As Exception
            MSSQLLastLog = ex.ToString
        End Try



    End Sub


    ''' <summary>
    ''' Closes the shared connection only when it is open, so calling it on a closed connection does
    ''' nothing; exceptions end up in MSSQLLastLog.
    ''' </summary>
    Public Sub StopConn()
        Try

            If MSSQLConn.State = ConnectionState.Open Then

                MSSQLConn.Close()
            End If
        Catch ex As Exception
            MSSQLLastLog = ex.ToString
        End Try


    End Sub

    ''' <summary>
    ''' Creates the table for one check log, named after the check, when an insert or update failed
    ''' because the table was missing. It creates seven fixed columns: identity ID, HostName,
    ''' Result, MessageString, CheckDate, Recovered defaulting to 0, and RecoveredDate. It then adds
    ''' one nullable column per row of LogValues.Tables(0), taken from that row's ColumnName and
    ''' DataType fields.
    ''' </summary>
    Private Sub CreateTableSchema(ByVal MSSQLConn As SqlConnection, ByVal table_name As String, ByVal LogValues As DataSet)


        Dim cmdCreateTable As SqlCommand
        Dim AddFields As String = ""

        ' The parameter shadows the field but is the same connection object; it may have been
        ' closed after a failed command, so it is reopened before CREATE TABLE.
        If MSSQLConn.State <> ConnectionState.Open Then MSSQLConn.Open()

        ' Only three DataType values are known: Number becomes decimal, String255 becomes
        ' nvarchar(255) and Text becomes text. Example: a row with ColumnName "Free]Space" and
        ' DataType "Number" adds ",[Free]]Space] [decimal] NULL". Doubling ] keeps the name inside
        ' the brackets.
        For Each r As DataRow In LogValues.Tables(0).Rows
            Select Case r("DataType").ToString

                Case "Number"
                    AddFields &= ",[" & Replace(r("ColumnName").ToString, "]", "]]") & "] [decimal] NULL"

                Case "String255"
                    AddFields &= ",[" & Replace(r("ColumnName").ToString, "]", "]]") & "] [nvarchar] (255) NULL"

                Case "Text"
                    AddFields &= ",[" & Replace(r("ColumnName").ToString, "]", "]]") & "] [Text] NULL"

                ' Any other type, including an empty string, records the message and leaves
                ' without issuing CREATE TABLE, so the caller's retry meets the same missing
                ' table.
                Case Else
                    MSSQLLastLog = "Failed to create DB Structure" & vbCrLf & "Additional Field Type: " & r("DataType").ToString
                    Exit Sub


            End Select


        Next

        ' AddFields goes after RecoveredDate, and each fragment starts with its own comma, so an
        ' empty LogValues table yields just the seven fixed columns. The fixed set matches what
        ' MSSQLExecuteLog writes: HostName, Result, MessageString and CheckDate on insert, and
        ' Recovered and RecoveredDate on the Result = 3 update.
        Dim SQL_STR As String = "CREATE TABLE [dbo].[" & Replace(table_name, "]", "]]") & "] ( [ID] [int] IDENTITY (1, 1) NOT NULL , [HostName] [nvarchar] (64) NOT NULL , [Result] [int] NOT NULL , [MessageString] [nvarchar] (255) NULL , [CheckDate] [datetime] NOT NULL , [Recovered] [bit] NOT NULL DEFAULT (0), [RecoveredDate] [datetime] NULL " & AddFields & ") ON [PRIMARY]"
        Try
            cmdCreateTable = New SqlCommand
            cmdCreateTable.Connection = MSSQLConn
            cmdCreateTable.CommandText = SQL_STR
            cmdCreateTable.ExecuteNonQuery()

        Catch SqlEx As SqlException
            MSSQLLastLog = SqlEx.ToString
        End Try


    End Sub


    ''' <summary>
    ''' Builds the fixed column layout for one of the known tables and hands it to
    ''' CreateTableStructure. Each row of TableField holds a column name, a type keyword and a
    ''' nullability clause. A table name with no Case here leaves TableField as Nothing, and no
    ''' table is created.
    ''' </summary>
    Private Sub CreateSchema(ByVal MSSQLConn As SqlConnection, ByVal table_name As String)
        Dim TableField(,) As String = Nothing


        ' The type keywords used here are ones CreateTableStructure maps: IDENTITY, Number,
        ' String, String255, Bit and DateTime. Rows are listed in reverse of the final column
        ' order, because CreateTableStructure walks the array from the last row to the first.
        Select Case table_name
            ' Column Name, Type && Nullable not null/null
            Case "LastCheckInfo"
                ' ReDim bounds are inclusive, so (3, 2) gives four rows of three entries each.
                ReDim TableField(3, 2)

                TableField(0, 0) = "LastCheck"
                TableField(0, 1) = "DateTime"
                TableField(0, 2) = "NOT NULL"

                TableField(1, 0) = "Result"
                TableField(1, 1) = "Number"
                TableField(1, 2) = "NOT NULL"

                TableField(2, 0) = "PluginName"
                TableField(2, 1) = "String"
                TableField(2, 2) = "NOT NULL"

                TableField(3, 0) = "HostName"
                TableField(3, 1) = "String"
                TableField(3, 2) = "NOT NULL"


            Case "ConfigGroup"
                ReDim TableField(5, 2)
                TableField(0, 0) = "HMClientVersion"
                TableField(0, 1) = "String"
                TableField(0, 2) = "NULL"

                TableField(1, 0) = "OSName"
                TableField(1, 1) = "String255"
                TableField(1, 2) = "NULL"

                TableField(2, 0) = "GroupName"
                TableField(2, 1) = "String"
                TableField(2, 2) = "NOT NULL"


                TableField(3, 0) = "HostName"
                TableField(3, 1) = "String"
                TableField(3, 2) = "NOT NULL"

                TableField(4, 0) = "OSSerialNo"
                TableField(4, 1) = "String"
                TableField(4, 2) = "NULL"

                TableField(5, 0) = "Location"
                TableField(5, 1) = "String255"
                TableField(5, 2) = "NULL"

            Case "Software"

                ' Nine rows with ID last, so the created table starts with the identity ID column
                ' and ends with IsHotFix.
                ReDim TableField(8, 2)

                TableField(0, 0) = "IsHotFix"
                ' For Bit columns the nullability entry is not read; CreateTableStructure writes
                ' NOT NULL DEFAULT (1) for every one.
                TableField(0, 1) = "Bit"
                TableField(0, 2) = "NOT NULL"


                TableField(1, 0) = "AddedRemoved"
                TableField(1, 1) = "Bit"
                TableField(1, 2) = "NOT NULL"


                TableField(2, 0) = "LastUpdate"
                TableField(2, 1) = "DateTime"
                TableField(2, 2) = "NOT NULL"

                TableField(3, 0) = "Notes"
                TableField(3, 1) = "String255"
                TableField(3, 2) = "NULL"

                TableField(4, 0) = "Version"
                TableField(4, 1) = "String255"
                TableField(4, 2) = "NULL"

                TableField(5, 0) = "Producer"
                TableField(5, 1) = "String255"
                TableField(5, 2) = "NULL"

                TableField(6, 0) = "SWName"
                TableField(6, 1) = "String255"
                TableField(6, 2) = "NULL"

                TableField(7, 0) = "HostName"
                TableField(7, 1) = "String"
                TableField(7, 2) = "NOT NULL"

                TableField(8, 0) = "ID"
                TableField(8, 1) = "IDENTITY"
                TableField(8, 2) = "NOT NULL"

            Case "Hardware"

                ReDim TableField(6, 2)

                TableField(0, 0) = "AddedRemoved"
                TableField(0, 1) = "Bit"
                TableField(0, 2) = "NOT NULL"


                TableField(1, 0) = "LastUpdate"
                TableField(1, 1) = "DateTime"
                TableField(1, 2) = "NOT NULL"

                TableField(2, 0) = "Notes"
                TableField(2, 1) = "String255"
                TableField(2, 2) = "NULL"

                TableField(3, 0) = "HWInfo"
                TableField(3, 1) = "String255"
                TableField(3, 2) = "NULL"

                TableField(4, 0) = "HWName"
                TableField(4, 1) = "String"
                TableField(4, 2) = "NULL"

                TableField(5, 0) = "HostName"
                TableField(5, 1) = "String"
                TableField(5, 2) = "NOT NULL"

                TableField(6, 0) = "ID"
                TableField(6, 1) = "IDENTITY"
                TableField(6, 2) = "NOT NULL"

            Case "UtilizationInfo"

                ' Here ID is an ordinary nvarchar(64) column, not an identity.
                ' MSSQLExecuteLogAssets writes ID values from the caller's rows and uses ValueType
                ' plus ID to find the row to replace.
                ReDim TableField(3, 2)

                TableField(0, 0) = "ID"
                TableField(0, 1) = "String"
                TableField(0, 2) = "NULL"

                TableField(1, 0) = "Value"
                TableField(1, 1) = "String255"
                TableField(1, 2) = "NULL"

                TableField(2, 0) = "ValueType"
                TableField(2, 1) = "String255"
                TableField(2, 2) = "NULL"

                TableField(3, 0) = "HostName"
                TableField(3, 1) = "String"
                TableField(3, 2) = "NOT NULL"

            Case "Services"
                ReDim TableField(5, 2)

                TableField(0, 0) = "StartUpType"
                TableField(0, 1) = "String"
                TableField(0, 2) = "NULL"

                TableField(1, 0) = "Status"
                TableField(1, 1) = "String"
                TableField(1, 2) = "NULL"

                TableField(2, 0) = "Description"
                TableField(2, 1) = "String255"
                TableField(2, 2) = "NULL"

                TableField(3, 0) = "ServiceName"
                TableField(3, 1) = "String255"
                TableField(3, 2) = "NOT NULL"

                TableField(4, 0) = "HostName"
                TableField(4, 1) = "String"
                TableField(4, 2) = "NOT NULL"

                TableField(5, 0) = "ID"
                TableField(5, 1) = "IDENTITY"
                TableField(5, 2) = "NOT NULL"



            Case "Processes"
                ReDim TableField(6, 2)

                TableField(0, 0) = "ProcessID"
                TableField(0, 1) = "String"
                TableField(0, 2) = "NULL"

                TableField(1, 0) = "CPUUsage"
                TableField(1, 1) = "Number"
                TableField(1, 2) = "NULL"

                TableField(2, 0) = "MemoryUsage"
                TableField(2, 1) = "Number"
                TableField(2, 2) = "NULL"

                TableField(3, 0) = "PageFault"
                TableField(3, 1) = "Number"
                TableField(3, 2) = "NULL"

                TableField(4, 0) = "ProcessName"
                TableField(4, 1) = "String"
                TableField(4, 2) = "NULL"

                TableField(5, 0) = "HostName"
                TableField(5, 1) = "String"
                TableField(5, 2) = "NOT NULL"

                TableField(6, 0) = "ID"
                TableField(6, 1) = "IDENTITY"
                TableField(6, 2) = "NOT NULL"

        End Select

        ' Skips creation for names that have no layout above, such as tblAction.
        If Not TableField Is Nothing Then

            CreateTableStructure(MSSQLConn, table_name, TableField)

        End If

    End Sub

    ''' <summary>
    ''' Turns a TableField layout from CreateSchema into a CREATE TABLE statement in the dbo schema
    ''' and runs it on the given connection. Errors from SQL Server are recorded in MSSQLLastLog,
    ''' not thrown.
    ''' </summary>
    Private Sub CreateTableStructure(ByVal MSSQLConn As SqlConnection, ByVal table_name As String, ByVal TableField(,) As String)

        Dim cmdCreateTable As SqlCommand
        Dim AddFields As String = ""

        If MSSQLConn.State <> ConnectionState.Open Then MSSQLConn.Open()

        ' Walks rows from the highest index down, so columns come out in reverse of the array.
        ' Example for LastCheckInfo: GetLength(0) is 4, and i goes 4, 3, 2, 1, reading rows 3 to
        ' 0. That gives the columns HostName, PluginName, Result, LastCheck.
        For i As Integer = TableField.GetLength(0) To 1 Step -1
            Select Case TableField(i - 1, 1).ToString

                ' IDENTITY ignores the nullability entry and always yields an int starting at 1
                ' and stepping by 1.
                Case "IDENTITY"
                    AddFields &= ",[" & TableField(i - 1, 0).ToString & "] [int] IDENTITY (1, 1) NOT NULL"

                Case "Number"
                    AddFields &= ",[" & TableField(i - 1, 0).ToString & "] [decimal] " & TableField(i - 1, 2).ToString

                Case "String"
                    AddFields &= ",[" & TableField(i - 1, 0).ToString & "] [nvarchar] (64) " & TableField(i - 1, 2).ToString

                Case "String255"
                    AddFields &= ",[" & TableField(i - 1, 0).ToString & "] [nvarchar] (255) " & TableField(i - 1, 2).ToString

                Case "Text"
                    AddFields &= ",[" & TableField(i - 1, 0).ToString & "] [Text] " & TableField(i - 1, 2).ToString
                Case "Bit"
                    ' Every Bit column, AddedRemoved and IsHotFix among them, is NOT NULL with a
                    ' default of 1.
                    AddFields &= ",[" & TableField(i - 1, 0).ToString & "] [bit] NOT NULL DEFAULT (1)"
                Case "DateTime"
                    AddFields &= ",[" & TableField(i - 1, 0).ToString & "] [datetime] " & TableField(i - 1, 2).ToString

                ' An unknown type keyword stops the whole build without creating the table.
                Case Else
                    MSSQLLastLog = "Failed to create DB Structure" & vbCrLf & "Additional Field Type: " & TableField(i - 1, 0).ToString
                    Exit Sub

            End Select
        Next

        ' Drops the comma that starts the first fragment, so ",[ID] [int] ..." becomes "[ID] [int]
        ' ...". Each layout in CreateSchema has at least four rows, so AddFields is not empty when
        ' called from there.
        AddFields = AddFields.Substring(1, AddFields.Length - 1)

        ' table_name is not bracket-escaped here; the only caller passes names that matched a Case
        ' in CreateSchema.
        Dim SQL_STR As String = "CREATE TABLE [dbo].[" & table_name & "] ( " & AddFields & ") ON [PRIMARY]"

        Try
            cmdCreateTable = New SqlCommand
            cmdCreateTable.Connection = MSSQLConn
            cmdCreateTable.CommandText = SQL_STR
            cmdCreateTable.ExecuteNonQuery()

        Catch SqlEx As SqlException
            MSSQLLastLog = SqlEx.ToString
        End Try

    End Sub


    ''' <summary>
    ''' Records one check result for a host in a table named after the check. A Result other than 3
    ''' inserts a row with the extra columns listed in LogValues. A Result of 3 marks every
    ''' unrecovered row of that host as recovered. If the table is missing, it is created from
    ''' LogValues and the command is retried once. Returns "Success", a validation message, or error
    ''' text.
    ''' </summary>
    Public Function MSSQLExecuteLog(ByVal Hostname As String, ByVal CheckName As String, ByVal Result As Integer, ByVal MessageString As String, ByVal LogValues As DataSet) As String

        ProcessComplte = False
        Dim SQL_STR As String = ""
        Dim cmdInsert As New System.Data.SqlClient.SqlCommand

        Try

            '####################################################################
            ' Handle illegal Parameters
            '####################################################################

            If Hostname = "" Or Len(Hostname) > 64 Then Return "HostName parameter is invalid"
            ' Apostrophes are stripped after the length test, so the stored name can be shorter
            ' than the one checked. The limit of 64 matches the nvarchar(64) HostName column.
            Hostname = Replace(Hostname, "'", "")
            ' CheckName becomes a table name, so it must be 1 to 25 characters with no apostrophe,
            ' #, space, * or semicolon. InStr returns the position or 0, and any nonzero result
            ' counts as True in this Or chain.
            If CheckName = "" Or Len(CheckName) > 25 Or InStr(CheckName, "'") Or InStr(CheckName, "#") Or InStr(CheckName, " ") Or InStr(CheckName, "*") Or InStr(CheckName, ";") Then Return "CheckName parameter is invalid"
            ' Truncated to 255 characters to fit the nvarchar(255) MessageString column created by
            ' CreateTableSchema.
            If Len(MessageString) > 255 Then MessageString = Left(MessageString, 255)
            MessageString = Replace(MessageString, "'", "")


            '####################################################################
            ' Build The SQL insert statement                                     
            '####################################################################

            If Result <> 3 Then


                ' Built in step: columns_name collects bracketed column names and columns_value
                ' the matching parameter names. Each piece is led by a comma so it can follow the
                ' fixed columns. Example: rows CPU and Disk give ", [CPU], [Disk]" and
                ' ",@Value0,@Value1".
                Dim columns_name As String = ""
                Dim columns_value As String = ""
                Dim value_index As Integer = 0

                For Each r As DataRow In LogValues.Tables(0).Rows

                    columns_name &= ", [" & Replace(r("ColumnName").ToString, "]", "]]") & "]"

                    ' Number values are sent as strings, and SQL Server converts them to the
                    ' decimal column. Other values have apostrophes removed and are cut to 255
                    ' characters.
                    If r("DataType").ToString = "Number" Then
                        columns_value &= ",@Value" & value_index.ToString
                        cmdInsert.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Value" & value_index.ToString, r("Value").ToString))
                    Else

                        ' The cleaned value is written back into the caller's DataRow, so the
                        ' caller's DataSet changes too.
                        If Not r("Value").ToString = "" Then r("Value") = Replace(r("Value").ToString, "'", "")
                        If Len(r("Value").ToString) > 255 Then
                            columns_value &= ",@Value" & value_index.ToString
                            cmdInsert.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Value" & value_index.ToString, Left(r("Value").ToString, 255)))
                        Else
                            columns_value &= ",@Value" & value_index.ToString
                            cmdInsert.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Value" & value_index.ToString, r("Value").ToString))

                        End If

                    End If

                    ' value_index rises for every row, so each parameter name is unique within the
                    ' command.
                    value_index += 1

                Next

                ' Result is an Integer, so it goes into the text directly; CheckDate comes from
                ' the server clock through GETDATE().
                SQL_STR = "INSERT INTO [" & Replace(CheckName, "]", "]]") & "]([HostName], [Result], [MessageString], [CheckDate]" & columns_name & ") VALUES(@HostName, " & Result & ", @MessageString,  GETDATE() " & columns_value & ")"
                cmdInsert.Parameters.Add(New System.Data.SqlClient.SqlParameter("@HostName", Hostname))
                cmdInsert.Parameters.Add(New System.Data.SqlClient.SqlParameter("@MessageString", MessageString & ""))

            Else

                ' With Result = 3 the statement does not read LogValues. The Recovered = 0 test
                ' leaves rows that were already recovered untouched.
                SQL_STR = "UPDATE [" & Replace(CheckName, "]", "]]") & "] SET " & vbCrLf & " [Recovered] = 1, " & vbCrLf & " [RecoveredDate] = GETDATE() " & vbCrLf & " WHERE [HostName] = @HostName AND [Recovered] = 0"
                cmdInsert.Parameters.Add(New System.Data.SqlClient.SqlParameter("@HostName", Hostname))
            End If

            ' If StartConn fails to open, ExecuteNonQuery throws an InvalidOperationException
            ' rather than a SqlException. Control then goes to the outer Catch, and the returned
            ' text includes the SQL.
            If MSSQLConn.State <> ConnectionState.Open Then StartConn()

            cmdInsert.Connection = MSSQLConn
            cmdInsert.CommandText = SQL_STR

            Try

                cmdInsert.ExecuteNonQuery()
                cmdInsert.Dispose()

                MSSQLLastLog = "Success"
            Catch SqlEx As SqlException

                ' SQL Server raises error 208 for an invalid object name, meaning the table does
                ' not exist. The table is then built from LogValues and the same command, with its
                ' parameters still attached, runs once more. If that also fails, the first
                ' exception's message is reported.
                If SqlEx.Number = 208 Then  'Table structure is invalid

                    CreateTableSchema(MSSQLConn, CheckName, LogValues)

                    If SQL_STR <> "" Then

                        Try
                            cmdInsert.CommandText = SQL_STR
                            cmdInsert.ExecuteNonQuery()
                            MSSQLLastLog = "Success"

                        Catch ex As Exception
                            MSSQLLastLog = "CheckName:" & CheckName & vbCrLf & SqlEx.Message
                        End Try
                    End If
                Else

                    '####################################################################
                    ' DataBase Does not exist     
                    ' MSSQL Error 913
                    '####################################################################

                    If SqlEx.Number = 913 Then
                        MSSQLLastLog = "Failed to log, DB doesn't exist"
                    Else

                        MSSQLLastLog = "CheckName:" & CheckName & vbCrLf & SqlEx.Message

                    End If
                End If

            End Try

            ' StopConn runs on every path that reaches here, closing the connection opened above.
            cmdInsert.Dispose()
            StopConn()

            Return MSSQLLastLog


        Catch ex As Exception

            ' Unexpected exceptions return the full exception text plus the SQL built so far,
            ' showing what was about to run.
            Return "CheckName:" & CheckName & vbCrLf & ex.ToString & vbCrLf & SQL_STR

        End Try

    End Function


    ''' <summary>
    ''' Keeps the latest check time per host and plugin in LastCheckInfo. One batch deletes any
    ''' earlier row for the pair and inserts a new one. Result arrives as a string and SQL Server
    ''' converts it into the decimal Result column.
    ''' </summary>
    Public Function MSSQLExecuteLastLog(ByVal Hostname As String, ByVal CheckName As String, ByVal Result As String, ByVal LastCheck As String) As String


        Dim SQL_STR As String = ""
        Dim cmdInsert As New System.Data.SqlClient.SqlCommand

        Try

            '####################################################################
            ' Handle illegal Parameters
            '####################################################################

            If Hostname = "" Or Len(Hostname) > 64 Then Return "HostName parameter is invalid"
            Hostname = Replace(Hostname, "'", "")
            ' Same rules as in MSSQLExecuteLog. Here CheckName is stored as PluginName and is only
            ' passed as a parameter, never placed in the SQL text.
            If CheckName = "" Or Len(CheckName) > 25 Or InStr(CheckName, "'") Or InStr(CheckName, "#") Or InStr(CheckName, " ") Or InStr(CheckName, "*") Or InStr(CheckName, ";") Then Return "CheckName parameter is invalid"


            '####################################################################
            ' Build The SQL insert statement                                     
            '####################################################################
            SQL_STR = "DELETE FROM LastCheckInfo WHERE [HostName]=@HostName AND [PluginName]=@PluginName;" & vbCrLf
            ' Running DELETE then INSERT together leaves the pair with one new row stamped by
            ' GETDATE(). Example: a second call for host A and plugin Disk replaces the first row
            ' instead of adding another.
            SQL_STR &= "INSERT INTO LastCheckInfo([HostName], [PluginName], [Result], [LastCheck]) VALUES(@HostName, @PluginName, @Result,  GETDATE())"

            cmdInsert.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Result", Result))
            cmdInsert.Parameters.Add(New System.Data.SqlClient.SqlParameter("@HostName", Hostname))
            cmdInsert.Parameters.Add(New System.Data.SqlClient.SqlParameter("@PluginName", CheckName))

            If MSSQLConn.State <> ConnectionState.Open Then StartConn()

            cmdInsert.Connection = MSSQLConn
            cmdInsert.CommandText = SQL_STR

            Try

                cmdInsert.ExecuteNonQuery()
                cmdInsert.Dispose()

                MSSQLLastLog = "Success"

            Catch SqlEx As SqlException

                If SqlEx.Number = 208 Then  'Table structure is invalid
                    ' The LastCheckInfo layout from CreateSchema is created and the batch is
                    ' retried; in a freshly created table the DELETE finds nothing.
                    CreateSchema(MSSQLConn, "LastCheckInfo")

                    If SQL_STR <> "" Then

                        Try
                            cmdInsert.CommandText = SQL_STR
                            cmdInsert.ExecuteNonQuery()
                            MSSQLLastLog = "Success"
                        Catch ex As Exception
                            MSSQLLastLog = SqlEx.Message
                        End Try

                    End If
                Else

                    '####################################################################
                    ' DataBase Does not exist     
                    ' MSSQL Error 913
                    '####################################################################

                    If SqlEx.Number = 913 Then
                        MSSQLLastLog = "Failed to log, DB doesn't exist"
                    Else
                        MSSQLLastLog = SqlEx.Message

                    End If
                End If

            End Try

            cmdInsert.Dispose()
            StopConn()

            Return MSSQLLastLog


        Catch ex As Exception
            Return ex.Message
        End Try


    End Function

    ''' <summary>
    ''' Stores one configuration row per host in ConfigGroup. WorkGroup is stored as GroupName, and
    ''' Location is written as NULL. An existing row is only rewritten when the client version
    ''' differs.
    ''' </summary>
    Public Function MSSQLExecuteConfigGroupLog(ByVal Hostname As String, ByVal WorkGroup As String, ByVal OSName As String, ByVal HMClientVersion As String, ByVal OSSerialNo As String) As String


        Dim SQL_STR As String = ""
        Dim cmdInsert As New System.Data.SqlClient.SqlCommand

        Try

            '####################################################################
            ' Handle illegal Parameters
            '####################################################################

            If Hostname = "" Or Len(Hostname) > 64 Then Return "HostName parameter is invalid"
            Hostname = Replace(Hostname, "'", "")

            ' Each of these values is limited to 64 characters, matching the nvarchar(64) String
            ' columns, before apostrophes are stripped.
            If WorkGroup = "" Or Len(WorkGroup) > 64 Then Return "WorkGroup parameter is invalid"
            WorkGroup = Replace(WorkGroup, "'", "")

            If OSName = "" Or Len(OSName) > 64 Then Return "OSName parameter is invalid"
            OSName = Replace(OSName, "'", "")

            If OSName = "" Or Len(OSName) > 64 Then Return "OSName parameter is invalid"

            ' OSSerialNo only has apostrophes removed; no length or empty check applies to it.
            OSSerialNo = Replace(OSSerialNo, "'", "")


            If HMClientVersion = "" Or Len(HMClientVersion) > 64 Then Return "HMClientVersion parameter is invalid"
            HMClientVersion = Replace(HMClientVersion, "'", "")

            ' The batch has three outcomes. With no row for the host, it inserts one. If a row
            ' exists with a different HMClientVersion, it deletes and reinserts, refreshing
            ' GroupName, OSName and OSSerialNo too. If the version matches, nothing changes.
            ' Example: host A is stored with version 1.0. A call with 1.1 replaces the row, while
            ' a call with 1.0 and a new OSName keeps the stored OSName.
            SQL_STR = " IF NOT EXISTS(SELECT * FROM ConfigGroup WHERE [HostName]=@HostName)" & vbCrLf
            SQL_STR &= " INSERT INTO [ConfigGroup]([HostName], [GroupName], [OSName], [HMClientVersion],[OSSerialNo],[Location]) " & vbCrLf
            SQL_STR &= " VALUES(@HostName,@WorkGroup,@OSName,@HMClientVersion,@OSSerialNo,@Location)" & vbCrLf

            SQL_STR &= " ELSE    " & vbCrLf
            SQL_STR &= " IF NOT EXISTS(SELECT * FROM ConfigGroup WHERE [HostName]=@HostName AND [HMClientVersion]=@HMClientVersion)" & vbCrLf
            SQL_STR &= " BEGIN " & vbCrLf

            SQL_STR &= " DELETE FROM [ConfigGroup] WHERE [HostName]=@HostName" & vbCrLf
            SQL_STR &= " INSERT INTO [ConfigGroup]([HostName], [GroupName], [OSName], [HMClientVersion],[OSSerialNo],[Location]) " & vbCrLf
            SQL_STR &= " VALUES(@HostName,@WorkGroup,@OSName,@HMClientVersion,@OSSerialNo,@Location)" & vbCrLf
            SQL_STR &= " END "

            cmdInsert.Parameters.Add(New System.Data.SqlClient.SqlParameter("@HostName", Hostname))
            cmdInsert.Parameters.Add(New System.Data.SqlClient.SqlParameter("@WorkGroup", WorkGroup))
            cmdInsert.Parameters.Add(New System.Data.SqlClient.SqlParameter("@OSName", OSName))
            cmdInsert.Parameters.Add(New System.Data.SqlClient.SqlParameter("@HMClientVersion", HMClientVersion))
            cmdInsert.Parameters.Add(New System.Data.SqlClient.SqlParameter("@OSSerialNo", OSSerialNo))
            ' DBNull.Value makes the parameter send SQL NULL for Location.
            cmdInsert.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Location", DBNull.Value))

            If MSSQLConn.State <> ConnectionState.Open Then StartConn()

            cmdInsert.Connection = MSSQLConn
            cmdInsert.CommandText = SQL_STR

            Try

                cmdInsert.ExecuteNonQuery()
                cmdInsert.Dispose()

                MSSQLLastLog = "Success"

            Catch SqlEx As SqlException

                If SqlEx.Number = 208 Then  'Table structure is invalid

                    ' On a missing table the ConfigGroup layout is created and the same batch is
                    ' retried once.
                    CreateSchema(MSSQLConn, "ConfigGroup")

                    If SQL_STR <> "" Then

                        Try
                            cmdInsert.CommandText = SQL_STR
                            cmdInsert.ExecuteNonQuery()
                            MSSQLLastLog = "Success"
                        Catch ex As Exception
                            MSSQLLastLog = SqlEx.Message
                        End Try

                    End If
                Else

                    '####################################################################
                    ' DataBase Does not exist     
                    ' MSSQL Error 913
                    '####################################################################

                    If SqlEx.Number = 913 Then
                        MSSQLLastLog = "Failed to log, DB doesn't exist"
                    Else
                        MSSQLLastLog = SqlEx.Message

                    End If
                End If
            End Try

            cmdInsert.Dispose()
            StopConn()

            Return MSSQLLastLog

        Catch ex As Exception
            Return ex.Message
        End Try

    End Function

    ''' <summary>
    ''' Writes one kind of asset data for a host in a single batch. For Hardware and Software, new
    ''' items are inserted with AddedRemoved = 1 and stored items no longer reported are flagged
    ''' AddedRemoved = 0 instead of deleted. UtilizationInfo replaces rows one by one. Services and
    ''' Processes replace all rows of the host. Any other CheckName builds nothing and returns
    ''' "Success".
    ''' </summary>
    Public Function MSSQLExecuteLogAssets(ByVal Hostname As String, ByVal CheckName As String, ByVal AssetsData As DataSet) As String

        Dim sb As New StringBuilder

        '###############################################################################
        'To remove Data from DB table if not exists in Current Data (Hardware ,Software)
        '###############################################################################
        Dim DataInDb As DataSet
        Dim cmdInsert As New SqlCommand
        ' RowsCounter numbers the parameters of the whole batch, so names stay unique across the
        ' insert and update loops. Example: two inserts use @HWName0 and @HWName1, and the first
        ' update then uses @HWName2.
        Dim RowsCounter As Integer = 0
        Try

            If Hostname = "" Or Len(Hostname) > 64 Then Return "HostName parameter is invalid"
            Hostname = Replace(Hostname, "'", "")

            If CheckName = "" Or Len(CheckName) > 64 Then Return "CheckName parameter is invalid"
            CheckName = Replace(CheckName, "'", "")


            Select Case CheckName

                Case "Hardware"

                    ' Nothing is built unless AssetsData has a table named Hardware; the later
                    ' branches use Tables(0) by position instead.
                    If AssetsData.Tables.Contains("Hardware") Then

                        ' Loads the host's rows with AddedRemoved = 1. MSSQLGetData closes the
                        ' shared connection and returns Nothing on SQL errors such as a missing
                        ' table. IsExist then reports no match, so every incoming row is inserted
                        ' and no removals are flagged.
                        DataInDb = MSSQLGetData(Hostname, "Hardware")
                        cmdInsert.Parameters.Add(New System.Data.SqlClient.SqlParameter("@HostName", Hostname))

                        For Each r As DataRow In AssetsData.Tables("Hardware").Rows

                            ' Cut to 255 characters to fit the nvarchar(255) HWInfo and Notes
                            ' columns; the change is made in the caller's rows.
                            If Len(r("HWInfo")) > 255 Then r("HWInfo") = Left(r("HWInfo"), 255)
                            If Len(r("Notes")) > 255 Then r("Notes") = Left(r("Notes"), 255)

                            If r("HWName") <> "" Then r("HWName") = Replace(r("HWName"), "'", "").ToString
                            If r("HWInfo") <> "" Then r("HWInfo") = Replace(r("HWInfo"), "'", "").ToString
                            If r("Notes") <> "" Then r("Notes") = Replace(r("Notes"), "'", "").ToString

                            ' Matching uses HWName and HWInfo after apostrophes are removed, the
                            ' same form in which they are stored.
                            If Not IsExist(DataInDb, Hostname, CheckName, r("HWName").ToString, r("HWInfo").ToString) Then

                                sb.Append("INSERT INTO [dbo].[" & CheckName & "]([HostName],[HWName],[HWInfo],[Notes],[LastUpdate],[AddedRemoved]) VALUES(@HostName, @HWName" & RowsCounter.ToString & ", @HWInfo" & RowsCounter.ToString & ", @Notes" & RowsCounter.ToString & ", GetDate(),1);  ")
                                cmdInsert.Parameters.Add(New System.Data.SqlClient.SqlParameter("@HWName" & RowsCounter.ToString, r("HWName").ToString))
                                cmdInsert.Parameters.Add(New System.Data.SqlClient.SqlParameter("@HWInfo" & RowsCounter.ToString, r("HWInfo").ToString))
                                cmdInsert.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Notes" & RowsCounter.ToString, r("Notes").ToString))
                                RowsCounter += 1

                            End If

                        Next

                        If Not DataInDb Is Nothing Then
                            For Each r As DataRow In DataInDb.Tables(0).Rows
                                ' The reverse check: a stored active item that is absent from the
                                ' incoming table is marked removed. The AddedRemoved = 1 test
                                ' limits the update to rows still active.
                                If Not IsExist(AssetsData, Hostname, CheckName, r("HWName").ToString, r("HWInfo").ToString) Then
                                    sb.Append("UPDATE [dbo].[" & CheckName & "] SET " & _
                                              " [AddedRemoved] = 0, " & _
                                              " [LastUpdate] = GETDATE() " & _
                                              " WHERE " & _
                                              " [HostName]=@HostName" & _
                                              " AND [HWName]=@HWName" & RowsCounter.ToString & _
                                              " AND [HWInfo]=@HWInfo" & RowsCounter.ToString & " AND [AddedRemoved] = 1;    ")
                                    cmdInsert.Parameters.Add(New System.Data.SqlClient.SqlParameter("@HWName" & RowsCounter.ToString, r("HWName").ToString))
                                    cmdInsert.Parameters.Add(New System.Data.SqlClient.SqlParameter("@HWInfo" & RowsCounter.ToString, Replace(r("HWInfo"), "'", "").ToString))
                                    RowsCounter += 1
                                End If
                            Next
                        End If

                    End If

                Case "Software"

                    If AssetsData.Tables.Contains("Software") Then
                        DataInDb = MSSQLGetData(Hostname, "Software")
                        cmdInsert.Parameters.Add(New System.Data.SqlClient.SqlParameter("@HostName", Hostname))

                        For Each r As DataRow In AssetsData.Tables("Software").Rows

                            If Len(r("SWName")) > 255 Then r("SWName") = Left(r("SWName"), 255)
                            If Len(r("Producer")) > 255 Then r("Producer") = Left(r("Producer"), 255)

                            If r("SWName") <> "" Then r("SWName") = Replace(r("SWName"), "'", "").ToString
                            If r("Producer") <> "" Then r("Producer") = Replace(r("Producer"), "'", "").ToString
                            If r("Version") <> "" Then r("Version") = Replace(r("Version"), "'", "").ToString

                            ' Software items are identified by SWName, Producer and Version
                            ' together.
                            If Not IsExist(DataInDb, Hostname, CheckName, r("SWName").ToString, r("Producer").ToString, r("Version").ToString) Then
                                sb.Append("INSERT INTO [dbo].[" & CheckName & "]([HostName],[SWName],[Producer],[Version],[Notes],[LastUpdate],[AddedRemoved],[IsHotFix]) VALUES(@HostName, @SWName" & RowsCounter.ToString & ", @Producer" & RowsCounter.ToString & ", @Version" & RowsCounter.ToString & ", @Notes" & RowsCounter.ToString & ", GetDate(),1,@IsHotFix" & RowsCounter.ToString & ");  ")
                                cmdInsert.Parameters.Add(New System.Data.SqlClient.SqlParameter("@SWName" & RowsCounter.ToString, r("SWName").ToString))
                                cmdInsert.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Producer" & RowsCounter.ToString, r("Producer").ToString))
                                cmdInsert.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Version" & RowsCounter.ToString, r("Version").ToString))
                                cmdInsert.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Notes" & RowsCounter.ToString, r("Notes").ToString))
                                ' IsHotFix is sent in the row's text form, and SQL Server converts
                                ' it into the bit column.
                                cmdInsert.Parameters.Add(New System.Data.SqlClient.SqlParameter("@IsHotFix" & RowsCounter.ToString, r("IsHotFix").ToString))
                                RowsCounter += 1
                            End If
                        Next

                        If Not DataInDb Is Nothing Then
                            For Each r As DataRow In DataInDb.Tables(0).Rows
                                ' The UPDATE matches on HostName, SWName and Version but not
                                ' Producer, so every active row of the host with those two values
                                ' is flagged removed.
                                If Not IsExist(AssetsData, Hostname, CheckName, r("SWName").ToString, r("Producer").ToString, r("Version").ToString) Then
                                    sb.Append("UPDATE [dbo].[" & CheckName & "] SET " & _
                                              " [AddedRemoved] = 0, " & _
                                              " [LastUpdate] = GETDATE() " & _
                                              " WHERE " & _
                                              " [HostName]=@HostName" & _
                                              " AND [SWName]=@SWName" & RowsCounter.ToString & _
                                              " AND [Version]=@Version" & RowsCounter.ToString & " AND [AddedRemoved] = 1;    ")
                                    cmdInsert.Parameters.Add(New System.Data.SqlClient.SqlParameter("@SWName" & RowsCounter.ToString, r("SWName").ToString))
                                    cmdInsert.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Version" & RowsCounter.ToString, r("Version").ToString))
                                    RowsCounter += 1
                                End If
                            Next
                        End If

                    End If


                Case "UtilizationInfo"

                    cmdInsert.Parameters.Add(New System.Data.SqlClient.SqlParameter("@HostName", Hostname))

                    ' Each incoming row deletes the stored row with the same host, ValueType and
                    ' ID, then inserts the new value. Values not reported this time stay in the
                    ' table.
                    For Each r As DataRow In AssetsData.Tables(0).Rows

                        sb.Append("DELETE FROM [dbo].[" & CheckName & "] WHERE [HostName]=@HostName AND [ValueType]=@ValueType" & RowsCounter.ToString & " AND [ID]=@ID" & RowsCounter.ToString & ";   ")
                        sb.Append("INSERT INTO [dbo].[" & CheckName & "]([HostName],[ValueType],[Value],[ID]) VALUES(@HostName, @ValueType" & RowsCounter.ToString & ", @Value" & RowsCounter.ToString & ", @ID" & RowsCounter.ToString & ")")

                        cmdInsert.Parameters.Add(New System.Data.SqlClient.SqlParameter("@ValueType" & RowsCounter.ToString, r("ValueType").ToString))
                        cmdInsert.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Value" & RowsCounter.ToString, r("Value").ToString))
                        cmdInsert.Parameters.Add(New System.Data.SqlClient.SqlParameter("@ID" & RowsCounter.ToString, r("ID").ToString))
                        RowsCounter += 1

                    Next


                Case "Services"

                    ' A single DELETE first clears all of the host's services, so afterwards the
                    ' table holds exactly the incoming rows. With zero incoming rows, the host's
                    ' services are just removed.
                    sb.Append("DELETE FROM [dbo].[" & CheckName & "] WHERE [HostName]=@HostName; ")

                    cmdInsert.Parameters.Add(New System.Data.SqlClient.SqlParameter("@HostName", Hostname))


                    ' RowsCounter doubles as the row index here, so parameters are numbered 0 to
                    ' Count - 1.
                    For RowsCounter = 0 To AssetsData.Tables(0).Rows.Count - 1

                        If Len(AssetsData.Tables(0).Rows(RowsCounter)("Description")) > 255 Then AssetsData.Tables(0).Rows(RowsCounter)("Description") = Left(AssetsData.Tables(0).Rows(RowsCounter)("Description"), 255)
                        sb.Append(" INSERT INTO [dbo].[" & CheckName & "]([HostName], [ServiceName], [Description], [Status], [StartUpType]) VALUES(@HostName, @ServiceName" & RowsCounter.ToString & ",@Description" & _
                                  RowsCounter.ToString & ",@Status" & RowsCounter.ToString & ",@StartUpType" & RowsCounter.ToString & "); " & vbCrLf)

                        ' Raw column values are passed, so a DBNull in the row is written as NULL.
                        cmdInsert.Parameters.Add(New System.Data.SqlClient.SqlParameter("@ServiceName" & RowsCounter.ToString, AssetsData.Tables(0).Rows(RowsCounter)("ServiceName")))
                        cmdInsert.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Description" & RowsCounter.ToString, AssetsData.Tables(0).Rows(RowsCounter)("Description")))
                        cmdInsert.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Status" & RowsCounter.ToString, AssetsData.Tables(0).Rows(RowsCounter)("Status")))
                        cmdInsert.Parameters.Add(New System.Data.SqlClient.SqlParameter("@StartUpType" & RowsCounter.ToString, AssetsData.Tables(0).Rows(RowsCounter)("StartUpType")))

                    Next

                Case "Processes"

                    ' Same full replace as Services: delete all of the host's processes, then
                    ' insert each incoming row.
                    sb.Append("DELETE FROM [dbo].[" & CheckName & "] WHERE [HostName]=@HostName; ")

                    cmdInsert.Parameters.Add(New System.Data.SqlClient.SqlParameter("@HostName", Hostname))

                    For RowsCounter = 0 To AssetsData.Tables(0).Rows.Count - 1

                        sb.Append(" INSERT INTO [dbo].[" & CheckName & "]([HostName], [ProcessName], [PageFault], [MemoryUsage],[CPUUsage],[ProcessID]) VALUES(@HostName,@ProcessName" & RowsCounter.ToString & ",@PageFault" & _
                                  RowsCounter.ToString & ",@MemoryUsage" & RowsCounter.ToString & ",@CPUUsage" & RowsCounter.ToString & ",@ProcessID" & RowsCounter.ToString & "); " & vbCrLf)

                        cmdInsert.Parameters.Add(New System.Data.SqlClient.SqlParameter("@ProcessName" & RowsCounter.ToString, AssetsData.Tables(0).Rows(RowsCounter)("ProcessName")))
                        cmdInsert.Parameters.Add(New System.Data.SqlClient.SqlParameter("@PageFault" & RowsCounter.ToString, AssetsData.Tables(0).Rows(RowsCounter)("PageFault")))
                        cmdInsert.Parameters.Add(New System.Data.SqlClient.SqlParameter("@MemoryUsage" & RowsCounter.ToString, AssetsData.Tables(0).Rows(RowsCounter)("MemoryUsage")))
                        cmdInsert.Parameters.Add(New System.Data.SqlClient.SqlParameter("@CPUUsage" & RowsCounter.ToString, AssetsData.Tables(0).Rows(RowsCounter)("CPUUsage")))
                        cmdInsert.Parameters.Add(New System.Data.SqlClient.SqlParameter("@ProcessID" & RowsCounter.ToString, AssetsData.Tables(0).Rows(RowsCounter)("ProcessID")))

                    Next

            End Select

            ' An empty batch, such as no Hardware table in AssetsData or an unknown CheckName,
            ' skips the database and reports "Success".
            If sb.ToString <> "" Then

                ' Reopens the connection that MSSQLGetData closed in the Hardware and Software
                ' branches.
                If MSSQLConn.State <> ConnectionState.Open Then StartConn()

                'THIS IS THE SQL STATEMENT
                cmdInsert.Connection = MSSQLConn
                cmdInsert.CommandText = sb.ToString

                Try
                    cmdInsert.ExecuteNonQuery()
                    cmdInsert.Dispose()
                    MSSQLLastLog = "Success"

                Catch SqlEx As SqlException

                    If SqlEx.Number = 208 Then  'Table structure is invalid

                        ' Every CheckName that can reach this point has a layout in CreateSchema,
                        ' so the matching table is created before the retry.
                        CreateSchema(MSSQLConn, CheckName)

                        If sb.ToString <> "" Then

                            Try
                                cmdInsert.CommandText = sb.ToString
                                cmdInsert.ExecuteNonQuery()

                                MSSQLLastLog = "Success"

                            Catch ex As Exception
                                MSSQLLastLog = CheckName & vbCrLf & SqlEx.Message
                            End Try
                        End If
                    Else

                        '####################################################################
                        ' DataBase Does not exist     
                        ' MSSQL Error 913
                        '####################################################################

                        If SqlEx.Number = 913 Then
                            MSSQLLastLog = "Failed to log, DB doesn't exist"
                        Else
                            MSSQLLastLog = CheckName & vbCrLf & SqlEx.Message
                        End If

                    End If

                End Try

                cmdInsert.Dispose()

                StopConn()


            Else
                MSSQLLastLog = "Success"
            End If
            Return MSSQLLastLog
            '##############################################################################
        Catch ex As Exception
            Return CheckName & vbCrLf & ex.Message
        End Try

    End Function

    ''' <summary>
    ''' Returns the active rows (AddedRemoved = 1) of one host from the given table, or Nothing on a
    ''' SqlException. TableName goes into the SQL text unquoted. In this class it is only called
    ''' with Hardware or Software, the two tables that have that column.
    ''' </summary>
    Public Function MSSQLGetData(ByVal HostName As String, ByVal TableName As String) As DataSet

        Dim connection As SqlConnection

        Dim adapter As SqlDataAdapter

        Dim ds As New DataSet

        Dim sql As String

        Try
            sql = "Select * From " & TableName & " Where AddedRemoved=1 AND HostName=@HostName"
            If MSSQLConn.State <> ConnectionState.Open Then StartConn()

            connection = MSSQLConn

            adapter = New SqlDataAdapter(sql, connection)
            adapter.SelectCommand.CommandType = CommandType.Text
            adapter.SelectCommand.Parameters.Add(New System.Data.SqlClient.SqlParameter("@HostName", HostName & ""))
            adapter.Fill(ds)
            ' Closes the shared connection after filling, so later writes must reopen it.
            MSSQLConn.Close()
            Return ds

        Catch ex As SqlException
            ' Only SqlException is caught here; other exceptions reach the caller.
            StopConn()
            MSSQLLastLog = ex.Message

            Return Nothing

        End Try




    End Function

    ''' <summary>
    ''' Stores the outcome of actions in tblAction with one UPDATE per row, matched by ID, HostName,
    ''' Type, Command and CommandArgs, setting Result and PerformDate. An empty input table runs
    ''' nothing and returns whatever MSSQLLastLog already held from an earlier call on this
    ''' instance.
    ''' </summary>
    Public Function MSSQLExecuteLogActionResult(ByVal HostName As String, ByVal CheckName As String, ByVal dSetActionResult As DataSet) As String

        Dim sb As New StringBuilder
        Dim cmdInsert As New SqlCommand
        Dim RowsCounter As Integer = 0

        Try
            If dSetActionResult.Tables(0).Rows.Count > 0 Then

                For Each r As DataRow In dSetActionResult.Tables(0).Rows

                    sb.Append(" UPDATE tblAction SET Result =@Result" & RowsCounter.ToString & ", PerformDate = GetDate() WHERE ID=@ID" & RowsCounter.ToString & " AND HostName=@HostName" & RowsCounter.ToString & " AND Type=@Type" & RowsCounter.ToString & " AND Command=@Command" & RowsCounter.ToString & " AND CommandArgs=@CommandArgs" & RowsCounter.ToString & " " & vbCrLf)

                    cmdInsert.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Result" & RowsCounter.ToString, r("Result").ToString))
                    cmdInsert.Parameters.Add(New System.Data.SqlClient.SqlParameter("@ID" & RowsCounter.ToString, r("ID").ToString))
                    cmdInsert.Parameters.Add(New System.Data.SqlClient.SqlParameter("@HostName" & RowsCounter.ToString, r("HostName").ToString))
                    cmdInsert.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Type" & RowsCounter.ToString, r("Type").ToString))
                    cmdInsert.Parameters.Add(New System.Data.SqlClient.SqlParameter("@Command" & RowsCounter.ToString, r("Command").ToString))
                    cmdInsert.Parameters.Add(New System.Data.SqlClient.SqlParameter("@CommandArgs" & RowsCounter.ToString, r("CommandArgs").ToString))

                    ' A successful service action (Result "1", Type "Service") also updates
                    ' Services: Command "Start" sets Running, and any other command sets Stopped.
                    ' It reuses the row's HostName and CommandArgs parameters, with CommandArgs
                    ' compared against ServiceName.
                    If r("Result").ToString = "1" Then

                        Select Case r("Type").ToString

                            Case "Service"
                                If r("Command").ToString = "Start" Then
                                    sb.Append(" UPDATE Services SET Status ='Running' WHERE HostName=@HostName" & RowsCounter.ToString & " AND ServiceName=@CommandArgs" & RowsCounter.ToString & " " & vbCrLf)
                                Else
                                    sb.Append(" UPDATE Services SET Status ='Stopped' WHERE HostName=@HostName" & RowsCounter.ToString & " AND ServiceName=@CommandArgs" & RowsCounter.ToString & " " & vbCrLf)
                                End If

                            Case "Process"


                        End Select


                    End If

                    RowsCounter += 1

                Next

                'THIS IS THE SQL STATEMENT
                If MSSQLConn.State <> ConnectionState.Open Then StartConn()

                cmdInsert.Connection = MSSQLConn
                cmdInsert.CommandText = sb.ToString

                Try
                    cmdInsert.ExecuteNonQuery()
                    cmdInsert.Dispose()
                    MSSQLLastLog = "Success"

                Catch SqlEx As SqlException

                    If SqlEx.Number = 208 Then  'Table structure is invalid

                        ' CreateSchema has no layout for tblAction, so no table is created here
                        ' and the retry runs the same batch.
                        CreateSchema(MSSQLConn, "tblAction")

                        If sb.ToString <> "" Then

                            Try
                                cmdInsert.CommandText = sb.ToString
                                cmdInsert.ExecuteNonQuery()
                                MSSQLLastLog = "Success"
                            Catch ex As Exception
                                MSSQLLastLog = SqlEx.Message
                            End Try

                        End If
                    Else

                        '####################################################################
                        ' DataBase Does not exist     
                        ' MSSQL Error 913
                        '####################################################################

                        If SqlEx.Number = 913 Then
                            MSSQLLastLog = "Failed to log, DB doesn't exist"
                        Else
                            MSSQLLastLog = SqlEx.Message
                        End If

                    End If

                End Try

                cmdInsert.Dispose()

                StopConn()

            End If

            Return MSSQLLastLog

        Catch ex As Exception
            Return ex.Message
        End Try

    End Function


    ''' <summary>
    ''' Each call builds a new clsDBTransaction and returns its ConnectionString property.
    ''' </summary>
    Private Function ConnectionString() As String


        Dim SQLcls As New clsDBTransaction
        ConnectionString = SQLcls.ConnectionString

    End Function


    ''' <summary>
    ''' Reports whether the first table of dSetData holds a row matching the given key values, and
    ''' returns False for Nothing or an empty table. Hardware compares HWName and HWInfo; Software
    ''' compares SWName, Producer and Version. Any other check name sets no filter, so any row
    ''' counts as a match.
    ''' </summary>
    Public Function IsExist(ByRef dSetData As DataSet, ByVal strHostName As String, ByVal strCheckName As String, Optional ByVal strParam1Value As String = "", Optional ByVal strParam2Value As String = "", Optional ByVal strParam3Value As String = "") As Boolean

        If dSetData Is Nothing Then
            Return False
        ElseIf dSetData.Tables(0).Rows.Count() = 0 Then
            Return False
        End If

        Dim dViewData As DataView = New DataView(dSetData.Tables(0))

        Select Case strCheckName
            Case "Hardware"
                ' Values are placed inside single quotes in the filter expression, and
                ' MSSQLExecuteLogAssets strips apostrophes from incoming values before calling.
                ' Example: "CPU" and "Xeon" give HWName='CPU' And HWInfo='Xeon'.
                dViewData.RowFilter = "HWName='" & strParam1Value & "' And HWInfo='" & strParam2Value & "'"
            Case "Software"
                dViewData.RowFilter = "SWName='" & strParam1Value & "' And Producer='" & strParam2Value & "' And Version='" & strParam3Value & "'"
        End Select

        ' DataView.Count reflects only the rows passing RowFilter, so any match returns True.
        If dViewData.Count > 0 Then
            Return True
        End If

        Return False

    End Function

End Class
