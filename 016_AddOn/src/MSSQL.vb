' Keeps SQL Server connection settings in module-level fields, saves them to and loads them from
' the registry and an XML element, and writes monitoring results into per-check tables. Settings
' enter through MSSQLReadValues or MSSQLImport, and ConnectionString builds the connection text
' from those fields. The logging routines open the shared connection through StartConn when it is
' closed, and close it again after the call when StayConnected is False. When a statement fails
' with SQL error 208, the matching schema routine creates the table and the statement is run once
' more. MSSQLGetData and MSSQLTestConnection use their own local connections, and most failures
' are written through TextFileLogging and kept in MSSQLLastLog rather than raised.
Option Strict Off
Option Explicit On
Imports System.Data.SqlClient
Imports System.XML

Module MSSQL
	'MSSQL.vb

	Public Priv_MSSQLServerName As String = ""
	''' <summary>
	''' Database name used in every USE statement and as the first part of the three-part table
	''' names in the logging SQL.
	''' </summary>
	Public Priv_MSSQLDatabase As String = ""
	Public Priv_MSSQLLogin As String = ""
	Public Priv_MSSQLPassword As String = ""
	''' <summary>
	''' When True, ConnectionString ignores Login and Password and uses SSPI.
	''' </summary>
	Public Priv_MSSQLUseIntegratedSecurity As Boolean = False
	''' <summary>
	''' Checked at the end of each logging call; False closes the shared connection once the call is
	''' done.
	''' </summary>
	Public Priv_MSSQLStayConnected As Boolean = True
	''' <summary>
	''' Shared connection for the logging routines; StartConn opens it, and it stays open across
	''' calls while StayConnected is True.
	''' </summary>
	Dim MSSQLConn As New SqlConnection
	''' <summary>
	''' Holds the text of the most recent caught exception.
	''' </summary>
	Dim MSSQLLastLog As String = ""

	''''
	'Registry options

	Public Function MSSQLReadValues() As Boolean
		'From the registry
		'Read all values from the registry
		Try
			' Values are read in a fixed order, and the first failed read ends the sequence with
			' False, so later values are not read at all.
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
			' Exceptions are written to the text log and reported as False instead of propagating.
			TextFileLogging(ex.ToString)
			Return False
		End Try

	End Function

	Public Function MSSQLWriteValues() As Boolean
		'To the registry
		'Write all values to the registry
		Try

			' Writes in the same order as MSSQLReadValues; a failed write returns False and leaves
			' the later keys unwritten.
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

			'General DB Logging parameters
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
	''' Checks the file before changing anything: each of the six parameters is looked up, and any
	''' lookup that returns the **Error** marker sets ParameterCheck. The fields are overwritten
	''' only when nothing is missing and Simulate is False, so an incomplete file leaves the
	''' settings as they were. The return value reports completeness whether or not Simulate is set,
	''' so a caller can dry-run a file.
	''' </summary>
	Public Function MSSQLImport(ByVal FileName As String, Optional ByVal Simulate As Boolean = False) As Boolean
		'Load the registry values from a file (XML format)
		Dim XmlDocument As XmlDocument
		Dim ParameterCheck As Boolean

		Try
			XmlDocument = New XmlDocument
			XmlDocument.Load(FileName)

			'Check if some parameters are missing
			ParameterCheck = False
			If SearchParameter(XmlDocument, "MSSQLServerName") = "**Error**" Then
				ParameterCheck = True
			End If
			If SearchParameter(XmlDocument, "MSSQLDatabase") = "**Error**" Then
				ParameterCheck = True
			End If
			If SearchParameter(XmlDocument, "MSSQLLogin") = "**Error**" Then
				ParameterCheck = True
			End If
			If SearchParameter(XmlDocument, "MSSQLPassword") = "**Error**" Then
				ParameterCheck = True
			End If
			If SearchParameter(XmlDocument, "MSSQLUseIntegratedSecurity") = "**Error**" Then
				ParameterCheck = True
			End If
			If SearchParameter(XmlDocument, "MSSQLStayConnected") = "**Error**" Then
				ParameterCheck = True
			End If

			If Simulate = False And ParameterCheck = False Then
				'If Not missing 1+ parameter
				'We load all the logging parameters
				Priv_MSSQLServerName = SearchParameter(XmlDocument, "MSSQLServerName")
				Priv_MSSQLDatabase = SearchParameter(XmlDocument, "MSSQLDatabase")
				Priv_MSSQLLogin = SearchParameter(XmlDocument, "MSSQLLogin")
				Priv_MSSQLPassword = SearchParameter(XmlDocument, "MSSQLPassword")
				' CBool throws on text that is neither a Boolean nor a number, which lands in the
				' Catch after the four string fields have already been assigned.
				Priv_MSSQLUseIntegratedSecurity = CBool(SearchParameter(XmlDocument, "MSSQLUseIntegratedSecurity"))
				Priv_MSSQLStayConnected = CBool(SearchParameter(XmlDocument, "MSSQLStayConnected"))
			End If

			Return Not ParameterCheck

		Catch ex As Exception
			' After the message box the function falls through and returns the default False.
			MsgBox(ex.ToString)
		End Try
	End Function

	''' <summary>
	''' Builds a DBLogging element holding the two general settings and then the six SQL Server
	''' settings, using the same element names that MSSQLImport looks up.
	''' </summary>
	Public Function MSSQLExport() As System.XML.XmlElement
		Dim XmlDocument As New XmlDocument
		Dim XmlElement As XmlElement

		Try
			' The element belongs to a local XmlDocument, so a caller must import it before
			' appending it to another document.
			XmlElement = XmlDocument.CreateElement("DBLogging")

			CreateAppendElement(XmlElement, "DBLoggingEnabled", Priv_Enabled)
			CreateAppendElement(XmlElement, "DBLoggingType", Priv_Type)
			'Read the parameters
			CreateAppendElement(XmlElement, "MSSQLServerName", Priv_MSSQLServerName)
			CreateAppendElement(XmlElement, "MSSQLDatabase", Priv_MSSQLDatabase)
			CreateAppendElement(XmlElement, "MSSQLLogin", Priv_MSSQLLogin)
			CreateAppendElement(XmlElement, "MSSQLPassword", Priv_MSSQLPassword)
			CreateAppendElement(XmlElement, "MSSQLUseIntegratedSecurity", Priv_MSSQLUseIntegratedSecurity)
			CreateAppendElement(XmlElement, "MSSQLStayConnected", Priv_MSSQLStayConnected)

			Return XmlElement

		Catch ex As Exception
			' On exception the message is shown and Nothing is returned.
			MsgBox(ex.ToString)
		End Try
	End Function
	''''

	''''
	'MSSQL Create db and table
	Private Sub CreateDB(ByVal MSSQLConn As System.Data.SqlClient.SqlConnection, ByVal database_name As String)

		Dim MSSQLCommand As SqlCommand
		Dim SQL As String

		SQL = "CREATE DATABASE " & database_name
		MSSQLCommand = New SqlCommand(SQL, MSSQLConn)
		Try
			MSSQLCommand.ExecuteNonQuery()
			' MsgBox style 64 shows the information icon; style 16 below shows the critical icon.
			MsgBox("Database created succesfully !", 64, "PelveNia")
		Catch e As SqlException
			MsgBox("Create Database fail" & vbCrLf & e.Message, 16, "PelveNia Interface")
			MSSQLLastLog = e.ToString
		End Try
	End Sub

	''' <summary>
	''' Builds the table used by MSSQLExecuteLog from the same LogValues array: in each row, column
	''' 0 is the column name and column 1 is its type keyword.
	''' </summary>
	Private Sub CreateTableSchema(ByVal MSSQLConn As System.Data.SqlClient.SqlConnection, ByVal table_name As String, ByVal AdditionalFields(,) As String)
		Dim MSSQLCommand As New SqlCommand()
		Dim SQL As String
		Dim AdditionalFieldsDef As String
		Dim Count As Integer

		' Opens the connection it is given if needed, because callers may pass the shared
		' connection in any state.
		If MSSQLConn.State <> ConnectionState.Open Then
			MSSQLConn.Open()
		End If

		' Switches the session to the configured database so the CREATE TABLE below, which names
		' only [dbo], lands there; a failure is only logged and creation is still tried.
		SQL = "USE " & Priv_MSSQLDatabase

		Try
			MSSQLCommand.Connection = MSSQLConn
			MSSQLCommand.CommandText = SQL
			MSSQLCommand.ExecuteNonQuery()
		Catch e As SqlException
			TextFileLogging("Use database fail" & vbCrLf & e.Message)
			MSSQLLastLog = e.ToString
		End Try
		'End Check part

		'Create all the additional field
		AdditionalFieldsDef = ""
		' Rows are walked from last to first, so columns appear in reverse row order. Example:
		' rows A (Number) and B (Text) give ",[B] text NULL,[A] int NULL".
		For Count = AdditionalFields.GetLength(0) To 1 Step -1
			Select Case AdditionalFields(Count - 1, 1)
				Case "Number"
					AdditionalFieldsDef &= "," & QuoteName(AdditionalFields(Count - 1, 0)) & " int NULL"
				Case "String255"
					AdditionalFieldsDef &= "," & QuoteName(AdditionalFields(Count - 1, 0)) & " varchar (255) NULL"
				Case "Text"
					AdditionalFieldsDef &= "," & QuoteName(AdditionalFields(Count - 1, 0)) & " text NULL"
				Case Else
					' An unknown type keyword ends the routine without creating the table, so the
					' caller's retried statement fails again.
					TextFileLogging("Failed to create DB Structure" & vbCrLf & "Additional Field Type: " & AdditionalFields(Count - 1, 1))
					Exit Sub
			End Select
		Next

		' Fixed columns surround the additional ones: identity ID and HostName come first, then
		' LastUpdate and the AddedRemoved flag with default 1, matching what MSSQLExecuteLog
		' inserts and updates.
		SQL = "CREATE TABLE [dbo]." & QuoteName(table_name) & " ( " & _
				"[ID] [int] IDENTITY (1, 1) NOT NULL ," & _
				"[HostName] [nvarchar] (64) NOT NULL " & AdditionalFieldsDef & _
				" , [LastUpdate] [datetime] NOT NULL , " & _
				"[AddedRemoved] [bit] NOT NULL " & _
				"DEFAULT (1)" & _
				") ON [PRIMARY]"
		Try
			MSSQLCommand.Connection = MSSQLConn
			MSSQLCommand.CommandText = SQL
			MSSQLCommand.ExecuteNonQuery()
		Catch e As SqlException
			TextFileLogging("Failed to create DB Structure" & vbCrLf & e.Message)
			MSSQLLastLog = e.ToString
		End Try
	End Sub

	''' <summary>
	''' Returns True when USE on the configured database succeeds and False when it throws; an empty
	''' database name shows a message and returns the default False.
	''' </summary>
	Private Function CheckDBExistance(ByVal MSSQLConn As System.Data.SqlClient.SqlConnection) As Boolean
		Dim SQL As String
		Dim MSSQLCommand As New SqlCommand()

		If Priv_MSSQLDatabase = "" Then
			MsgBox("Missing database name")
		Else
			Try
				'Check if we can switch to the database
				SQL = "USE " & Priv_MSSQLDatabase
				MSSQLCommand.Connection = MSSQLConn
				MSSQLCommand.CommandText = SQL
				' The row count is not used; only whether ExecuteNonQuery throws decides the
				' result.
				If MSSQLCommand.ExecuteNonQuery = 1 Then
				End If
				' The caller's connection is closed here on success, while on failure it is left
				' open.
				MSSQLConn.Close()
				Return True
			Catch ex As Exception
				Return False
			End Try
		End If
	End Function

	Private Function QuoteName(ByVal Name As String) As String
		' Wraps the name in brackets and doubles each closing bracket, for example a]b becomes
		' [a]]b].
		Return "[" & Replace(Name, "]", "]]") & "]"
	End Function

	Private Function TextValue(ByVal Value As String) As String
		' Maps Nothing to an empty string so NVarChar parameters receive text rather than Nothing.
		If Value Is Nothing Then
			Return ""
		End If
		Return Value
	End Function

	''' <summary>
	''' Number values become Float parameters, and non-numeric text, including the literal NULL the
	''' callers substitute, is sent as DBNull. Example: "12.5" binds as 12.5 and "NULL" binds as
	''' DBNull. Every other type keyword is bound as NVarChar text.
	''' </summary>
	Private Sub AddLogValueParameter(ByVal MSSQLCommand As SqlCommand, ByVal ParameterName As String, ByVal ValueType As String, ByVal Value As String)
		If ValueType = "Number" Then
			If IsNumeric(Value) Then
				MSSQLCommand.Parameters.Add(ParameterName, SqlDbType.Float).Value = CDbl(Value)
			Else
				MSSQLCommand.Parameters.Add(ParameterName, SqlDbType.Float).Value = DBNull.Value
			End If
		Else
			MSSQLCommand.Parameters.Add(ParameterName, SqlDbType.NVarChar).Value = TextValue(Value)
		End If
	End Sub

	Private Function ConnectionString() As String
		If Priv_MSSQLServerName = "" Then
			' These early returns give a message instead of a connection string, skip the
			' placeholder replacements, and are handed straight to SqlConnection by the callers.
			Return "Missing SQLServerName"
		ElseIf Priv_MSSQLUseIntegratedSecurity = True Then
			'SSPI
			ConnectionString = "Data Source=%sqlservername%;Integrated Security=SSPI"
		ElseIf Priv_MSSQLLogin = "" Then
			' Reached only when integrated security is off, so an empty login matters only for SQL
			' authentication.
			Return "Missing Login"
		ElseIf Priv_MSSQLUseIntegratedSecurity = False Then
			'Non-SSPI
			ConnectionString = "Data Source=%sqlservername%;User Id=%user%;Password=%password%"
		End If

		'Replace %sqlservername% in the connection string with the parameter
		'We replace %user% in the connection string with the parameter
		'We replace %password% in the connection string with the parameter
		ConnectionString = Replace(ConnectionString, "%sqlservername%", Priv_MSSQLServerName)
		' Assigning to the function name sets the return value; placeholders missing from the
		' chosen template are left alone, so the SSPI text is unchanged by the user and password
		' replacements.
		ConnectionString = Replace(ConnectionString, "%user%", Priv_MSSQLLogin)
		ConnectionString = Replace(ConnectionString, "%password%", Priv_MSSQLPassword)
	End Function

	''' <summary>
	''' Opens its own connection, switches to the configured database and fills a DataSet with the
	''' HostName rows of TableName. FilterAddedRemoved True keeps only rows whose AddedRemoved flag
	''' is still 1, that is, rows not yet flagged by the update branch of MSSQLExecuteLog.
	''' </summary>
	Public Function MSSQLGetData(ByVal HostName As String, ByVal TableName As String, Optional ByVal FilterAddedRemoved As Boolean = True) As DataSet
		Dim MSSQLConn As New SqlConnection
		Dim MSSQLCommand As New SqlCommand()
		Dim ConnString As String
		Dim SQL As String
		Dim DataAdapter As SqlDataAdapter
		Dim DS As New DataSet

		Try
			ConnString = ConnectionString()
			MSSQLConn.ConnectionString = ConnString
			MSSQLConn.Open()

			'Testing part
			SQL = "USE " & Priv_MSSQLDatabase
			Try
				MSSQLCommand.Connection = MSSQLConn
				MSSQLCommand.CommandText = SQL
				MSSQLCommand.ExecuteNonQuery()
			Catch e As SqlException
				MSSQLConn.Close()
				TextFileLogging("Use database fail" & vbCrLf & e.Message)
				MSSQLLastLog = e.ToString
				' A failed USE closes the connection and returns Nothing before any query runs.
				Return Nothing
			End Try
			'End Check part


			If FilterAddedRemoved = True Then
				'Value that hasn't been deleted
				SQL = "Select * From " & TableName & " Where AddedRemoved=1 AND HostName=@HostName"
			Else
				'Every value, deleted or not
				SQL = "Select * From " & TableName & " Where HostName=@HostName"
			End If

			DataAdapter = New SqlDataAdapter(SQL, MSSQLConn)
			DataAdapter.SelectCommand.CommandType = CommandType.Text
			' HostName is bound as a parameter, and Nothing becomes an empty string.
			DataAdapter.SelectCommand.Parameters.Add("@HostName", SqlDbType.NVarChar).Value = IIf(HostName Is Nothing, "", HostName)
			' Fill uses the connection that is already open and leaves it open, so it is closed
			' explicitly afterwards.
			DataAdapter.Fill(DS)
			MSSQLConn.Close()
			Return DS

		Catch e As SqlException
			' Only SqlException is caught; other exceptions reach the caller.
			TextFileLogging("Use database fail" & vbCrLf & e.Message)
			MSSQLLastLog = e.ToString
			Return Nothing
		End Try
	End Function

	''' <summary>
	''' Returns a status text for display, and requires a login even when integrated security is on.
	''' </summary>
	Public Function MSSQLTestConnection() As String
		Dim MSSQLConn As New SqlConnection
		Dim ConnString As String


		Try
			If Priv_MSSQLServerName = "" Or Priv_MSSQLLogin = "" Then
				Return "Missing parameters"
			End If

			ConnString = ConnectionString()
			MSSQLConn.ConnectionString = ConnString
			MSSQLConn.Open()

			'Testing part
			If CheckDBExistance(MSSQLConn) = False Then
				' MsgBox style 4 asks Yes/No and 6 is the Yes answer; on Yes the database is
				' created on the connection, which is still open after the failed check.
				If MsgBox("Database doesn't exist, do you want to create it now ?", 4, "PelveNia") = 6 Then
					CreateDB(MSSQLConn, Priv_MSSQLDatabase)
					MSSQLConn.Close()
					Return "DB Created"
				Else
					MSSQLConn.Close()
					Return "DB Missing"
				End If
			End If

			' On this path CheckDBExistance has already closed the connection.
			Return "Test connection completed succesfully"

		Catch e As SqlException
			' Only SqlException is caught; its full text is kept and returned with the failure
			' message.
			MSSQLLastLog = e.ToString
			Return "Connection failed" & vbCrLf & MSSQLLastLog
		End Try
	End Function
	''''

	''''
	'MSSQL Permanent Connection
	Public Sub StartConn()
		' Rebuilds the connection string from the current settings on every call, so changed
		' settings apply at the next open; callers check that the connection is closed first,
		' because SqlConnection rejects a new connection string while open.
		Try
			MSSQLConn.ConnectionString = ConnectionString()
			MSSQLConn.Open()
		Catch ex As Exception
			' Failures are logged and swallowed, leaving the connection closed so that the
			' caller's next ExecuteNonQuery raises the error instead.
			TextFileLogging(ex.ToString)
			MSSQLLastLog = ex.ToString
		End Try
	End Sub

	Public Sub StopConn()
		Try
			' Closes only an open connection, so repeated calls do nothing.
			If MSSQLConn.State = ConnectionState.Open Then
				MSSQLConn.Close()
			End If
		Catch ex As Exception
			TextFileLogging(ex.ToString)
			MSSQLLastLog = ex.ToString
		End Try
	End Sub
	''''

	''''
	'MSSQL Generic Log Functions
	Public Sub MSSQLExecuteLog(ByVal HostName As String, ByVal CheckName As String, ByVal LogValues(,) As String, Optional ByVal Action As String = "Insert")
		'We log every LogValues into database
		Dim SQL As String = ""
		' LogValues has one row per column: index 0 is the column name, 1 the type keyword and 2
		' the value. An Insert action adds a row with AddedRemoved 1; any other action flags the
		' matching active rows with AddedRemoved 0 and a fresh LastUpdate.
		Dim MSSQLCommand As New SqlCommand()
		Dim Count As Integer

		Try
			'We check if we have an HostName
			'It should be alphanumeric 
			If HostName = "" Or Len(HostName) > 64 Then
				' HostName must be 1 to 64 characters, the width of the nvarchar(64) HostName
				' column.
				TextFileLogging("HostName parameter is invalid")
				Exit Sub
			End If

			' Apostrophes are stripped only after the length check.
			HostName = Replace(HostName, "'", "")

			'We check if we have an CheckName
			'It should be alphanumeric except for 1 _ allowed
			If CheckName = "" Or Len(CheckName) > 25 Or _
			InStr(CheckName, "'") Or InStr(CheckName, "#") Or InStr(CheckName, " ") Or InStr(CheckName, "*") Or InStr(CheckName, ";") Then
				' Reached for a CheckName that is empty, longer than 25 characters, or holds an
				' apostrophe, #, space, * or ;; InStr returns a position, and any nonzero result
				' Or-ed into the condition makes it True.
				TextFileLogging("CheckName parameter is invalid")
				Exit Sub
			End If

			'We fix all the values as ' is not supported
			For Count = 0 To UBound(LogValues, 1)
				' Values are cut to their first 255 characters, the width of the String255 column
				' type.
				If Len(LogValues(Count, 2)) > 255 Then
					LogValues(Count, 2) = Left(LogValues(Count, 2).ToString, 255)
				End If

				LogValues(Count, 2) = Replace(LogValues(Count, 2).ToString, "'", "")
				If LogValues(Count, 1) = "Number" And Not IsNumeric(LogValues(Count, 2)) Then
					' Non-numeric Number values become the literal text NULL, which
					' AddLogValueParameter then binds as DBNull.
					LogValues(Count, 2) = "NULL"
				End If
			Next

			' HostName is bound once and used by both statement forms.
			MSSQLCommand.Parameters.Add("@HostName", SqlDbType.NVarChar).Value = TextValue(HostName)

			' Both sides are upper-cased and trimmed, so " insert " also selects the insert
			' branch.
			If Action.ToUpper.ToString.Trim = "Insert".ToUpper.ToString.Trim Then

				'We log all the logging values into the database
				Dim LogDescription As String
				Dim LogValue As String
				Dim Count2 As Integer
				'Log Description
				LogDescription = ""
				'Value
				LogValue = ""
				' Rows are visited from last to first, and each row's parameter is named after its
				' row index. Example: rows Disk and Free give the column list ", [Free], [Disk]"
				' and the values ",@V1,@V0".
				For Count2 = LogValues.GetLength(0) To 1 Step -1
					LogDescription &= ", " & QuoteName(LogValues(Count2 - 1, 0))
					LogValue &= ",@V" & CStr(Count2 - 1)
					AddLogValueParameter(MSSQLCommand, "@V" & CStr(Count2 - 1), LogValues(Count2 - 1, 1), LogValues(Count2 - 1, 2))
				Next

				'Adding AddedRemove
				SQL = "INSERT INTO " & QuoteName(Priv_MSSQLDatabase) & ".[dbo]." & QuoteName(CheckName) & _
				"([HostName] " & LogDescription & "" & " , [LastUpdate], [AddedRemoved]) VALUES(@HostName  " & LogValue & ", GetDate(),1)"

			Else
				Dim WhereSQL As String = ""
				Dim Count2 As Integer
				For Count2 = LogValues.GetLength(0) To 1 Step -1
					WhereSQL &= " AND " & QuoteName(LogValues(Count2 - 1, 0)) & "=@V" & CStr(Count2 - 1)
					AddLogValueParameter(MSSQLCommand, "@V" & CStr(Count2 - 1), LogValues(Count2 - 1, 1), LogValues(Count2 - 1, 2))
				Next
				' Drops the leading " AND" (four characters). Example: " AND [A]=@V1 AND [B]=@V0"
				' becomes " [A]=@V1 AND [B]=@V0". An empty LogValues makes this Substring throw,
				' which the outer Catch logs.
				WhereSQL = WhereSQL.Substring(4, WhereSQL.Length - 4)

				' Only rows still active for this host whose listed columns all equal the given
				' values are flagged, so a second identical call finds nothing to change.
				SQL = "UPDATE " & QuoteName(Priv_MSSQLDatabase) & ".[dbo]." & QuoteName(CheckName) & " SET " & vbCrLf & _
				" [AddedRemoved] = 0, " & vbCrLf & _
				" [LastUpdate] = GETDATE() " & vbCrLf & _
				" WHERE  [HostName]=@HostName AND " & WhereSQL & " AND [AddedRemoved] = 1"

			End If

			'We start the DB connection if it isn't open
			If MSSQLConn.State <> ConnectionState.Open Then
				StartConn()
			End If

			MSSQLCommand.Connection = MSSQLConn
			MSSQLCommand.CommandText = SQL

			Try
				MSSQLCommand.ExecuteNonQuery()
			Catch e As SqlException
				'Check if the TableName is missing, if it is then we create it
				'This code should only run the first time
				If e.Number = 208 Then
					' The table is created from the same LogValues array, and the same command,
					' with its parameters still bound, runs once more; a failed retry logs the
					' first exception e.
					CreateTableSchema(MSSQLConn, CheckName, LogValues)
					If SQL <> "" Then
						Try
							MSSQLCommand.CommandText = SQL
							MSSQLCommand.ExecuteNonQuery()
						Catch ex As Exception
							TextFileLogging(e.ToString)
						End Try
					End If
				ElseIf e.Number = 913 Then
					'Missing database
					TextFileLogging("Failed to log, DB doesn't exist")
				Else
					TextFileLogging(e.ToString)
				End If
			End Try

			' Only the command is disposed; the shared connection is kept for later calls.
			MSSQLCommand.Dispose()

			If Priv_MSSQLStayConnected = False Then
				StopConn()
			End If

		Catch ex As Exception
			TextFileLogging(ex.ToString)
			MSSQLLastLog = ex.ToString
		End Try
	End Sub

	Public Sub MSSQLExecuteLogUtil(ByVal HostName As String, ByVal CheckName As String, ByVal LogValues(,) As String, ByVal ValueTypeName As String, Optional ByVal DeleteOneRecord As Boolean = False, Optional ByVal ID As String = "")
		'We log every LogValues into database
		Dim SQL As String = ""
		' Replaces a host's values instead of appending: one batch deletes the host's rows for
		' ValueTypeName, or only the row matching ID when DeleteOneRecord is True, and then
		' inserts the new row without LastUpdate or AddedRemoved. The delete filters on
		' [ValueType] and [ID] columns, which a table created here has only if LogValues names
		' them.
		Dim MSSQLCommand As SqlCommand
		Dim Count As Integer

		Try
			'We check if we have an HostName
			'It should be alphanumeric 
			If HostName = "" Or Len(HostName) > 64 Then
				TextFileLogging("HostName parameter is invalid")
				Exit Sub
			End If

			HostName = Replace(HostName, "'", "")
			' ValueTypeName and ID have apostrophes stripped the same way as HostName.
			ValueTypeName = Replace(ValueTypeName, "'", "")
			ID = Replace(ID, "'", "")

			'We check if we have an CheckName
			'It should be alphanumeric except for 1 _ allowed
			If CheckName = "" Or Len(CheckName) > 25 Or _
			InStr(CheckName, "'") Or InStr(CheckName, "#") Or InStr(CheckName, " ") Or InStr(CheckName, "*") Or InStr(CheckName, ";") Then
				TextFileLogging("CheckName parameter is invalid")
				Exit Sub
			End If

			'We fix all the values as ' is not supported
			For Count = 0 To UBound(LogValues, 1)
				If Len(LogValues(Count, 2)) > 255 Then
					LogValues(Count, 2) = Left(LogValues(Count, 2).ToString, 255)
				End If

				LogValues(Count, 2) = Replace(LogValues(Count, 2).ToString, "'", "")
				If LogValues(Count, 1) = "Number" And Not IsNumeric(LogValues(Count, 2)) Then
					LogValues(Count, 2) = "NULL"
				End If
			Next


			'We start the DB connection if it isn't open
			If MSSQLConn.State <> ConnectionState.Open Then
				StartConn()
			End If

			MSSQLCommand = New SqlCommand()
			MSSQLCommand.Parameters.Add("@HostName", SqlDbType.NVarChar).Value = TextValue(HostName)
			Dim LogDescription As String
			Dim LogValue As String
			Dim Count2 As Integer
			'Log Description
			LogDescription = ""
			'Value
			LogValue = ""
			For Count2 = LogValues.GetLength(0) To 1 Step -1
				LogDescription &= ", " & QuoteName(LogValues(Count2 - 1, 0))
				LogValue &= ",@V" & CStr(Count2 - 1)
				' The same reverse-order numbering as MSSQLExecuteLog builds the column list, the
				' value list and the @V parameters.
				AddLogValueParameter(MSSQLCommand, "@V" & CStr(Count2 - 1), LogValues(Count2 - 1, 1), LogValues(Count2 - 1, 2))
			Next

			'Delete the previous value in the database
			MSSQLCommand.Parameters.Add("@ValueType", SqlDbType.NVarChar).Value = TextValue(ValueTypeName)
			If DeleteOneRecord = True Then
				' ID is bound as NVarChar text and compared with the [ID] column on the server.
				MSSQLCommand.Parameters.Add("@ID", SqlDbType.NVarChar).Value = TextValue(ID)
				' The delete and the insert travel in one batch, separated by a semicolon and line
				' break, so both run in order within a single ExecuteNonQuery.
				SQL = "DELETE FROM " & QuoteName(Priv_MSSQLDatabase) & ".[dbo]." & QuoteName(CheckName) & " WHERE [HostName]=@HostName AND [ValueType]=@ValueType AND [ID]=@ID;" & vbCrLf
			Else
				SQL = "DELETE FROM " & QuoteName(Priv_MSSQLDatabase) & ".[dbo]." & QuoteName(CheckName) & " WHERE [HostName]=@HostName AND [ValueType]=@ValueType;" & vbCrLf
			End If
			'Inserting the newest value
			SQL = SQL & "INSERT INTO " & QuoteName(Priv_MSSQLDatabase) & ".[dbo]." & QuoteName(CheckName) & _
			"([HostName] " & LogDescription & "" & ") VALUES(@HostName  " & LogValue & ")"

			MSSQLCommand.Connection = MSSQLConn
			MSSQLCommand.CommandText = SQL

			Try
				MSSQLCommand.ExecuteNonQuery()
				MSSQLCommand.Dispose()
			Catch e As SqlException
				'Check if the TableName is missing, if it is then we create it
				'This code should only run the first time
				If e.Number = 208 Then
					' Recreates the table with MSSQLCreateTableSchema, which has no ID, LastUpdate
					' or AddedRemoved columns, then reruns the whole delete-and-insert batch.
					MSSQLCreateTableSchema(MSSQLConn, CheckName, LogValues)
					If SQL <> "" Then
						Try
							MSSQLCommand.CommandText = SQL
							MSSQLCommand.ExecuteNonQuery()
							MSSQLCommand.Dispose()
						Catch ex As Exception
							TextFileLogging(e.ToString)
						End Try
					End If
				ElseIf e.Number = 913 Then
					'Missing database
					TextFileLogging("Failed to log, DB doesn't exist")
				Else
					TextFileLogging(e.ToString)
				End If

			End Try

			If Priv_MSSQLStayConnected = False Then
				' Closes the shared connection directly rather than through StopConn.
				MSSQLConn.Close()
			End If

		Catch ex As Exception
			TextFileLogging(ex.ToString)
			MSSQLLastLog = ex.ToString
		End Try

	End Sub

	''' <summary>
	''' Follows CreateTableSchema except that the table holds only HostName plus the LogValues
	''' columns; an unknown type keyword still ends the routine before anything is created.
	''' </summary>
	Private Sub MSSQLCreateTableSchema(ByVal MSSQLConn As System.Data.SqlClient.SqlConnection, ByVal table_name As String, ByVal AdditionalFields(,) As String)
		Dim MSSQLCommand As New SqlCommand()
		Dim SQL As String
		Dim AdditionalFieldsDef As String
		Dim Count As Integer

		If MSSQLConn.State <> ConnectionState.Open Then
			MSSQLConn.Open()
		End If

		SQL = "USE " & Priv_MSSQLDatabase

		Try
			MSSQLCommand.Connection = MSSQLConn
			MSSQLCommand.CommandText = SQL
			MSSQLCommand.ExecuteNonQuery()
		Catch e As SqlException
			TextFileLogging("Use database fail" & vbCrLf & e.Message)
			MSSQLLastLog = e.ToString
		End Try
		'End Check part

		'Create all the additional field
		AdditionalFieldsDef = ""
		For Count = AdditionalFields.GetLength(0) To 1 Step -1
			Select Case AdditionalFields(Count - 1, 1)
				Case "Number"
					AdditionalFieldsDef &= "," & QuoteName(AdditionalFields(Count - 1, 0)) & " int NULL"
				Case "String255"
					AdditionalFieldsDef &= "," & QuoteName(AdditionalFields(Count - 1, 0)) & " varchar (255) NULL"
				Case "Text"
					AdditionalFieldsDef &= "," & QuoteName(AdditionalFields(Count - 1, 0)) & " text NULL"
				Case Else
					TextFileLogging("Failed to create DB Structure" & vbCrLf & "Additional Field Type: " & AdditionalFields(Count - 1, 1))
					Exit Sub
			End Select
		Next

		SQL = "CREATE TABLE [dbo]." & QuoteName(table_name) & " ( " & _
				"[HostName] [nvarchar] (64) NOT NULL " & AdditionalFieldsDef & _
				") "
		Try
			MSSQLCommand.Connection = MSSQLConn
			MSSQLCommand.CommandText = SQL
			MSSQLCommand.ExecuteNonQuery()
		Catch e As SqlException
			TextFileLogging("Failed to create DB Structure" & vbCrLf & e.Message)
			MSSQLLastLog = e.ToString
		End Try

	End Sub


	''''

	''''
	'MSSQL Service Log Functions
	Public Sub MSSQLExecuteServiceLog(ByVal HostName As String, ByVal CheckName As String, ByVal ServicesName As ArrayList, ByVal ServicesDesc As ArrayList, ByVal ServicesStatus As ArrayList, ByVal ServicesStartUpType As ArrayList)
		' Takes four parallel lists matched by position and replaces all of the host's rows in the
		' CheckName table: it first deletes them, then inserts one row per service. The row count
		' comes from ServicesName, so the other lists need at least as many entries.
		Dim Count As Integer
		Dim SQL As New Text.StringBuilder
		Dim Max As Integer

		Try
			'First we delete the previous data from the database
			HostName = Replace(HostName, "'", "")
			' HostName is bound as a parameter, and only the database and table names are spliced
			' in through QuoteName.
			SQL.Append("DELETE FROM " & QuoteName(Priv_MSSQLDatabase) & ".[dbo]." & QuoteName(CheckName) & " WHERE [HostName]=@HostName")

			'We start the DB connection if it isn't open
			If MSSQLConn.State <> ConnectionState.Open Then
				StartConn()
			End If

			'We execute the previous SQL statement
			Dim MSSQLCommand As New SqlCommand
			MSSQLCommand.Connection = MSSQLConn
			MSSQLCommand.CommandText = SQL.ToString
			MSSQLCommand.Parameters.Add("@HostName", SqlDbType.NVarChar).Value = TextValue(HostName)
			Try
				MSSQLCommand.ExecuteNonQuery()
				MSSQLCommand.Dispose()
			Catch e As SqlException
				'Check if the TableName is missing, if it is then we create it
				'This code should only run the first time
				If e.Number = 208 Then
					' A missing table is created with the fixed service layout, and the delete
					' reruns against the new empty table.
					CreateServiceSchema(MSSQLConn, CheckName)
					If SQL.ToString <> "" Then
						Try
							MSSQLCommand.CommandText = SQL.ToString
							MSSQLCommand.ExecuteNonQuery()
							MSSQLCommand.Dispose()
						Catch ex As Exception
							TextFileLogging(e.ToString)
						End Try
					End If
				ElseIf e.Number = 913 Then
					'Missing database
					TextFileLogging("Failed to log, DB doesn't exist")
				Else
					TextFileLogging(e.ToString)
				End If
			End Try

			' Clears the builder so it can hold the insert text.
			SQL.Remove(0, SQL.Length)

			SQL.Append("INSERT INTO " & QuoteName(Priv_MSSQLDatabase) & ".[dbo]." & QuoteName(CheckName) & "([HostName], [ServiceName], [Description], [Status], [StartUpType]) VALUES(@HostName, @ServiceName, @Description, @Status, @StartUpType)")

			' A fresh command holds the insert; its four per-service parameters are declared once,
			' and their values are replaced on each pass.
			MSSQLCommand = New SqlCommand
			MSSQLCommand.Connection = MSSQLConn
			MSSQLCommand.CommandText = SQL.ToString
			MSSQLCommand.Parameters.Add("@HostName", SqlDbType.NVarChar).Value = TextValue(HostName)
			MSSQLCommand.Parameters.Add("@ServiceName", SqlDbType.NVarChar)
			MSSQLCommand.Parameters.Add("@Description", SqlDbType.NVarChar)
			MSSQLCommand.Parameters.Add("@Status", SqlDbType.NVarChar)
			MSSQLCommand.Parameters.Add("@StartUpType", SqlDbType.NVarChar)

			Max = ServicesName.Count
			For Count = 0 To Max - 1
				' ArrayList items are Objects, so Length is resolved at run time; descriptions are
				' cut to 255 characters even though the column allows 500.
				If ServicesDesc(Count).Length > 255 Then
					ServicesDesc(Count) = Left(ServicesDesc(Count).ToString, 255)
				End If

				MSSQLCommand.Parameters("@ServiceName").Value = TextValue(Replace(ServicesName(Count).ToString, "'", ""))
				MSSQLCommand.Parameters("@Description").Value = TextValue(Replace(ServicesDesc(Count).ToString, "'", ""))
				MSSQLCommand.Parameters("@Status").Value = TextValue(Replace(ServicesStatus(Count).ToString, "'", ""))
				MSSQLCommand.Parameters("@StartUpType").Value = TextValue(Replace(ServicesStartUpType(Count).ToString, "'", ""))
				' One ExecuteNonQuery runs per service; an exception mid-loop leaves the earlier
				' rows inserted and the rest skipped, after the old rows were already deleted.
				MSSQLCommand.ExecuteNonQuery()
			Next

			MSSQLCommand.Dispose()

			If Priv_MSSQLStayConnected = False Then
				StopConn()
			End If

		Catch ex As Exception
			TextFileLogging(ex.ToString)
			MSSQLLastLog = ex.ToString
		End Try

	End Sub

	Public Sub CreateServiceSchema(ByVal MSSQLConn As System.Data.SqlClient.SqlConnection, ByVal table_name As String)
		' Called when the service delete hits error 208; the table gets an identity ID plus host,
		' service name (200), description (500), status and startup type columns, all NOT NULL.
		Dim MSSQLCommand As New SqlCommand()
		Dim SQL As String

		If MSSQLConn.State <> ConnectionState.Open Then
			MSSQLConn.Open()
		End If

		' USE makes the CREATE TABLE below, which names only [dbo], land in the configured
		' database.
		SQL = "USE " & Priv_MSSQLDatabase

		Try
			MSSQLCommand.Connection = MSSQLConn
			MSSQLCommand.CommandText = SQL
			MSSQLCommand.ExecuteNonQuery()
		Catch e As SqlException
			TextFileLogging("Use database fail" & vbCrLf & e.Message)
			MSSQLLastLog = e.ToString
		End Try
		'End Check part

		SQL = "CREATE TABLE [dbo]." & QuoteName(table_name) & " ([ID] [int] IDENTITY (1, 1) NOT NULL ,[HostName] [nvarchar] (64) NOT NULL ,[ServiceName] [nvarchar] (200) NOT NULL ,[Description] [nvarchar] (500) NOT NULL ,[Status] [nvarchar] (64) NOT NULL ,[StartUpType] [nvarchar] (64) NOT NULL )"
		Try
			MSSQLCommand.Connection = MSSQLConn
			MSSQLCommand.CommandText = SQL
			MSSQLCommand.ExecuteNonQuery()
		Catch e As SqlException
			TextFileLogging("Failed to create DB Structure" & vbCrLf & e.Message)
			MSSQLLastLog = e.ToString
		End Try
	End Sub
	''''

	''''
	'MSSQL Process Log Functions
	Public Sub MSSQLExecuteProcessLog(ByVal HostName As String, ByVal CheckName As String, ByVal ProcessName As ArrayList, ByVal PageFault As ArrayList, ByVal MemoryUsage As ArrayList)
		' Follows the same delete-then-insert flow as the service log, with three parallel lists
		' counted by ProcessName; page faults and memory usage are stored as text, not numbers.
		Dim Count As Integer
		Dim SQL As New Text.StringBuilder
		Dim Max As Integer
		Dim MSSQLCommand As New SqlCommand()

		Try
			'First we delete the previous data from the database
			HostName = Replace(HostName, "'", "")
			SQL.Append("DELETE FROM " & QuoteName(Priv_MSSQLDatabase) & ".[dbo]." & QuoteName(CheckName) & " WHERE [HostName]=@HostName")

			'We start the DB connection if it isn't open
			If MSSQLConn.State <> ConnectionState.Open Then
				StartConn()
			End If

			MSSQLCommand.Connection = MSSQLConn
			MSSQLCommand.CommandText = SQL.ToString
			MSSQLCommand.Parameters.Add("@HostName", SqlDbType.NVarChar).Value = TextValue(HostName)

			Try
				MSSQLCommand.ExecuteNonQuery()
			Catch e As SqlException
				'Check if the TableName is missing, if it is then we create it
				'This code should only run the first time
				If e.Number = 208 Then
					' A missing table is created with the fixed process layout before the delete
					' is rerun.
					CreateProcessSchema(MSSQLConn, CheckName)
					If SQL.ToString <> "" Then
						Try
							MSSQLCommand.CommandText = SQL.ToString
							MSSQLCommand.ExecuteNonQuery()
						Catch ex As Exception
							TextFileLogging(e.ToString)
						End Try
					End If
				ElseIf e.Number = 913 Then
					'Missing database
					TextFileLogging("Failed to log, DB doesn't exist")
				Else
					TextFileLogging(e.ToString)
				End If
			End Try


			' Clears the builder so it can hold the insert text.
			SQL.Remove(0, SQL.Length)

			SQL.Append("INSERT INTO " & QuoteName(Priv_MSSQLDatabase) & ".[dbo]." & QuoteName(CheckName) & "([HostName], [ProcessName], [PageFault], [MemoryUsage]) VALUES(@HostName, @ProcessName, @PageFault, @MemoryUsage)")

			MSSQLCommand = New SqlCommand
			MSSQLCommand.Connection = MSSQLConn
			MSSQLCommand.CommandText = SQL.ToString
			MSSQLCommand.Parameters.Add("@HostName", SqlDbType.NVarChar).Value = TextValue(HostName)
			MSSQLCommand.Parameters.Add("@ProcessName", SqlDbType.NVarChar)
			MSSQLCommand.Parameters.Add("@PageFault", SqlDbType.NVarChar)
			MSSQLCommand.Parameters.Add("@MemoryUsage", SqlDbType.NVarChar)

			Max = ProcessName.Count
			For Count = 0 To Max - 1
				MSSQLCommand.Parameters("@ProcessName").Value = TextValue(Replace(ProcessName(Count).ToString, "'", ""))
				MSSQLCommand.Parameters("@PageFault").Value = TextValue(Replace(PageFault(Count).ToString, "'", ""))
				MSSQLCommand.Parameters("@MemoryUsage").Value = TextValue(Replace(MemoryUsage(Count).ToString, "'", ""))
				' One insert runs per process; an exception mid-loop leaves the earlier rows in
				' place and skips the rest.
				MSSQLCommand.ExecuteNonQuery()
			Next

			MSSQLCommand.Dispose()

			If Priv_MSSQLStayConnected = False Then
				StopConn()
			End If

		Catch ex As Exception
			TextFileLogging(ex.ToString)
			MSSQLLastLog = ex.ToString
		End Try

	End Sub

	Public Sub CreateProcessSchema(ByVal MSSQLConn As System.Data.SqlClient.SqlConnection, ByVal table_name As String)
		' Creates the process table with an identity ID and NOT NULL text columns for host,
		' process name (100), page fault and memory usage, after switching to the configured
		' database.
		Dim MSSQLCommand As New SqlCommand
		Dim SQL As String

		If MSSQLConn.State <> ConnectionState.Open Then
			MSSQLConn.Open()
		End If

		'Testing part
		SQL = "USE " & Priv_MSSQLDatabase
		Try
			MSSQLCommand.Connection = MSSQLConn
			MSSQLCommand.CommandText = SQL
			MSSQLCommand.ExecuteNonQuery()
		Catch e As SqlException
			TextFileLogging("Use database fail" & vbCrLf & e.Message)
			MSSQLLastLog = e.ToString
		End Try
		'End Check part

		SQL = "CREATE TABLE [dbo]." & QuoteName(table_name) & " ([ID] [int] IDENTITY (1, 1) NOT NULL ,[HostName] [nvarchar] (64) NOT NULL ,[ProcessName] [nvarchar] (100) NOT NULL ,[PageFault] [nvarchar] (64) NOT NULL ,[MemoryUsage] [nvarchar] (64) NOT NULL )"
		Try
			MSSQLCommand.Connection = MSSQLConn
			MSSQLCommand.CommandText = SQL
			MSSQLCommand.ExecuteNonQuery()
		Catch e As SqlException
			TextFileLogging("Failed to create DB Structure" & vbCrLf & e.Message)
			MSSQLLastLog = e.ToString
		End Try
	End Sub
	''''

End Module
