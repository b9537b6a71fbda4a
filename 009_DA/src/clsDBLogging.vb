' Keeps database-logging settings for a plugin as Parameter/Value rows, with one class per backend
' (MS SQL and MySQL) plus a class holding whether logging is on and which type is chosen. Each
' class follows the same cycle: LoadData selects the rows for one host or one named config into a
' private DataSet, ReadParameters copies matching rows into the public fields, and SaveParameters
' deletes each parameter's row and then inserts the current field value. All settings SQL goes
' through clsDBTransaction, and every quoted value passes through the shared SqlText. The two
' backend classes can also build a connection string from their fields and test it against the
' server and database.
Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Net.Sockets
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports System.ServiceProcess
Imports System.Drawing.Imaging
Imports System.Net.Mail
Imports System.Math
Imports System.Data.OleDb.OleDbConnection
Imports System.Drawing.Bitmap
Imports System.Management

''' <summary>
''' Holds the three settings classes; its only member of its own is the quoting helper they all
''' share.
''' </summary>
Public Class clsDBLogging

    ''' <summary>
    ''' Doubles each single quote so a value can sit inside a '...' SQL literal; for example it's
    ''' becomes it''s. No other character is changed. The nested classes can call it although it is
    ''' Private, because they are declared inside this class.
    ''' </summary>
    Private Shared Function SqlText(ByVal Text As String) As String
        Return Replace(Text, "'", "''")
    End Function

    ''' <summary>
    ''' Settings for logging to MS SQL Server, along with a test of whether those settings reach the
    ''' server and database.
    ''' </summary>
    Public Class MSSQL
        Public MSSQLServerName As String = ""
        Public MSSQLDatabase As String = ""
        Public MSSQLLogin As String = ""
        Public MSSQLPassword As String = ""
        ''' <summary>
        ''' Saved and loaded like the other fields, but ConnectionString does not read it, so the
        ''' test always connects with the login and password.
        ''' </summary>
        Public MSSQLUseIntegratedSecurity As Boolean = False
        ''' <summary>
        ''' Starts True here, but LoadDefaultParameters sets it to False.
        ''' </summary>
        Public MSSQLStayConnected As Boolean = True
        ''' <summary>
        ''' One connection object reused by MSSQLTestConnection, StopConnection and OpenConnection;
        ''' only MSSQLTestConnection assigns its connection string.
        ''' </summary>
        Public MSSQLConn As New SqlClient.SqlConnection
        ''' <summary>
        ''' Rows from the last LoadData call. It stays Nothing until then, so ReadValue throws
        ''' internally, catches it, and makes ReadParameters return False.
        ''' </summary>
        Private dSet As DataSet
        ''' <summary>
        ''' Inserts one parameter row and returns False instead of throwing when anything fails, so
        ''' SaveParameters can stop at the first failed write.
        ''' </summary>
        Private Function WriteValue(ByVal HostName As String, ByVal PluginName As String, ByVal Parameter As String, ByVal Value As String, ByVal ConfigType As String, Optional ByVal ConfigName As String = "") As Boolean

            Dim Ret As Boolean = False

            Try
                Dim strSQL As String
                ' The comparison is case-sensitive: "Clients" selects ClientConfig keyed by
                ' HostName, while any other value, including "clients", selects the ConfigType
                ' table keyed by ConfigName.
                If ConfigType = "Clients" Then
                    ' The insert names no columns, so the values must follow the table's column
                    ' order, the same HostName, PlugName, Parameter, Value order that LoadData
                    ' selects.
                    strSQL = "Insert Into ClientConfig Values('" & SqlText(HostName) & "', '" & SqlText(PluginName) & "', '" & SqlText(Parameter) & "', '" & SqlText(Value) & "')"
                Else
                    strSQL = "Insert Into ConfigType Values('" & SqlText(ConfigName) & "', '" & SqlText(PluginName) & "', '" & SqlText(Parameter) & "', '" & SqlText(Value) & "')"
                End If
                Dim Dtrans As New clsDBTransaction
                Dtrans.ExecuteNonQuery(strSQL)

                Ret = True
            Catch Ex As Exception
            End Try

            Return Ret
        End Function
        ''' <summary>
        ''' Looks up a parameter in the rows loaded by LoadData, not in the database. It returns
        ''' True at the first row whose Parameter equals KeyName. KeyValue is left untouched when no
        ''' row matches or the DataSet has no table.
        ''' </summary>
        Private Function ReadValue(ByVal KeyName As String, ByRef KeyValue As String) As Boolean
            Dim Ret As Boolean = False

            Try
                ' Only the first table of the DataSet is searched.
                For Each drow As DataRow In dSet.Tables(0).Rows
                    If drow("Parameter") = KeyName Then
                        KeyValue = drow("Value")
                        Ret = True
                        Exit For
                    End If
                Next
            Catch Ex As Exception
            End Try

            Return Ret
        End Function
        ''' <summary>
        ''' Removes one parameter's row so that SaveParameters can insert it again, leaving one row
        ''' per key written by this class. Unlike WriteValue it has no Try, so a database error here
        ''' propagates to the caller.
        ''' </summary>
        Private Sub DeleteValue(ByVal HostName As String, ByVal PluginName As String, ByVal ParameterName As String, ByVal ConfigType As String, Optional ByVal ConfigName As String = "")
            Dim strSQL As String
            If ConfigType = "Clients" Then
                ' Each column is converted to varchar(500) before comparing, so only its first 500
                ' characters take part in the match.
                strSQL = "Delete From ClientConfig Where Convert(varchar(500),HostName)='" & SqlText(HostName) & "' And Convert(varchar(500),PlugName)='" & SqlText(PluginName) & "' And Convert(varchar(500),Parameter)='" & SqlText(ParameterName) & "'"
            Else
                strSQL = "Delete From ConfigType Where Convert(varchar(500),ConfigName)='" & SqlText(ConfigName) & "' And Convert(varchar(500),PlugName)='" & SqlText(PluginName) & "' And Convert(varchar(500),Parameter)='" & SqlText(ParameterName) & "'"
            End If
            Dim Dtrans As New clsDBTransaction
            Dtrans.ExecuteNonQuery(strSQL)

        End Sub
        ''' <summary>
        ''' Fills the fields with placeholder text; StayConnected becomes False even though the
        ''' field starts True.
        ''' </summary>
        Public Sub LoadDefaultParameters()
            MSSQLServerName = "MS SQL server"
            MSSQLDatabase = "Database"
            MSSQLLogin = "Username"
            MSSQLPassword = "Password"
            MSSQLUseIntegratedSecurity = False
            MSSQLStayConnected = False
        End Sub
        ''' <summary>
        ''' Must follow LoadData. Reads the six keys in order and stops at the first missing one, so
        ''' fields read before it keep their loaded values and the rest keep what they held.
        ''' </summary>
        Public Function ReadParameters() As Boolean
            If ReadValue("MSSQLServerName", MSSQLServerName) = False Then Return False
            If ReadValue("MSSQLDatabase", MSSQLDatabase) = False Then Return False
            If ReadValue("MSSQLLogin", MSSQLLogin) = False Then Return False
            If ReadValue("MSSQLPassword", MSSQLPassword) = False Then Return False
            ' The Boolean field reaches the ByRef String parameter through a temporary, so stored
            ' text such as "True" is converted back to Boolean on return.
            If ReadValue("MSSQLUseIntegratedSecurity", MSSQLUseIntegratedSecurity) = False Then Return False
            If ReadValue("MSSQLStayConnected", MSSQLStayConnected) = False Then Return False

            Return True
        End Function

        ''' <summary>
        ''' Replaces this class's six rows for the given host or config name. All deletes run first,
        ''' then the inserts. If an insert fails the method returns False, leaving earlier
        ''' parameters written and later ones deleted but not re-inserted.
        ''' </summary>
        Public Function SaveParameters(ByVal HostName As String, ByVal PluginName As String, ByVal ConfigType As String, Optional ByVal ConfigName As String = "") As Boolean
            DeleteValue(HostName, PluginName, "MSSQLServerName", ConfigType, ConfigName)
            DeleteValue(HostName, PluginName, "MSSQLDatabase", ConfigType, ConfigName)
            DeleteValue(HostName, PluginName, "MSSQLLogin", ConfigType, ConfigName)
            DeleteValue(HostName, PluginName, "MSSQLPassword", ConfigType, ConfigName)
            DeleteValue(HostName, PluginName, "MSSQLUseIntegratedSecurity", ConfigType, ConfigName)
            DeleteValue(HostName, PluginName, "MSSQLStayConnected", ConfigType, ConfigName)

            If WriteValue(HostName, PluginName, "MSSQLServerName", MSSQLServerName, ConfigType, ConfigName) = False Then Return False
            If WriteValue(HostName, PluginName, "MSSQLDatabase", MSSQLDatabase, ConfigType, ConfigName) = False Then Return False
            If WriteValue(HostName, PluginName, "MSSQLLogin", MSSQLLogin, ConfigType, ConfigName) = False Then Return False
            If WriteValue(HostName, PluginName, "MSSQLPassword", MSSQLPassword, ConfigType, ConfigName) = False Then Return False
            ' The Boolean is converted to the text "True" or "False" for the String parameter,
            ' which is the form ReadParameters converts back.
            If WriteValue(HostName, PluginName, "MSSQLUseIntegratedSecurity", MSSQLUseIntegratedSecurity, ConfigType, ConfigName) = False Then Return False
            If WriteValue(HostName, PluginName, "MSSQLStayConnected", MSSQLStayConnected, ConfigType, ConfigName) = False Then Return False

            Return True

        End Function
        ''' <summary>
        ''' Replaces dSet with every row for this plugin and either one host (ConFigType "Clients",
        ''' matched on ClientName) or one named config (matched on ConfigName). The filter matches
        ''' the one DeleteValue uses, so a save followed by a load sees the new rows.
        ''' </summary>
        Public Sub LoadData(ByVal ConFigType As String, ByVal PluginName As String, Optional ByVal ClientName As String = "", Optional ByVal ConfigName As String = "")
            Dim strSQL As String
            If ConFigType = "Clients" Then
                strSQL = "Select HostName,PlugName, Parameter, Value  From ClientConfig Where Convert(varchar(500),ClientConfig.HostName)='" & SqlText(ClientName) & "'  And Convert(varchar(500),ClientConfig.PlugName)= '" & SqlText(PluginName) & "'"
            Else
                strSQL = "Select ConfigName, PlugName,Parameter,Value From ConfigType Where Convert(varchar(500),ConfigName)='" & SqlText(ConfigName) & "' And Convert(varchar(500),PlugName)='" & SqlText(PluginName) & "'"
            End If
            Dim Dtrans As New clsDBTransaction
            Dim mydataset As DataSet = Dtrans.GetData(strSQL, "Table")

            dSet = mydataset

        End Sub

        ''' <summary>
        ''' Returns a status message rather than throwing; any exception from opening the connection
        ''' or building its string maps to "Test Connection Failed".
        ''' </summary>
        Public Function MSSQLTestConnection() As String
            Dim ConString As String

            Try

                ' The database name is not among the required fields here, unlike in the MySQL
                ' test.
                If MSSQLServerName = "" Or MSSQLLogin = "" Or MSSQLPassword = "" Then
                    Return "Missing Parameters"
                End If

                ConString = ConnectionString()

                ' Assigning the string requires the connection to be closed; a successful
                ' CheckDatabase or StopConnection leaves it closed.
                MSSQLConn.ConnectionString = ConString

                MSSQLConn.Open()

                If CheckDatabase(MSSQLConn) = False Then
                    Return "Database does not exist"
                End If

                Return "Test Connection Successfull"
            Catch Ex As Exception
                Return "Test Connection Failed"
            End Try
        End Function
        ''' <summary>
        ''' Builds the string from server, login and password only; CheckDatabase chooses the
        ''' database later. With server db01, login app and password pw it returns "Data Source=
        ''' db01;User Id= app;Password= pw".
        ''' </summary>
        Public Function ConnectionString() As String

            Dim Result, ConnStr As String

            ConnStr = "Data Source= " & MSSQLServerName & ";User Id= " & MSSQLLogin & ";Password= " & MSSQLPassword
            Result = ConnStr
            Return Result
        End Function
        ''' <summary>
        ''' Switches the open connection to MSSQLDatabase with a USE statement, which throws if the
        ''' database is missing or not accessible. Close runs only on success, so after a failure
        ''' Con stays open.
        ''' </summary>
        Public Function CheckDatabase(ByVal Con As SqlClient.SqlConnection) As Boolean
            Try
                Dim sqlCom As New SqlClient.SqlCommand
                ' Closing brackets are doubled so the name stays inside the [ ] quoting; for
                ' example a]b becomes USE [a]]b].
                Dim SQLString As String = "USE [" & Replace(MSSQLDatabase, "]", "]]") & "]"

                sqlCom.Connection = Con
                sqlCom.CommandText = SQLString

                Dim Count As Integer = sqlCom.ExecuteNonQuery()
                If Count = 1 Then
                End If
                Con.Close()
                Return True
            Catch Ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Closes only from the Open state; any other state is left as it is.
        ''' </summary>
        Public Sub StopConnection()
            'destroy the existing connection
            If MSSQLConn.State = ConnectionState.Open Then MSSQLConn.Close()
        End Sub
        ''' <summary>
        ''' Opens only from the Closed state, using whatever connection string MSSQLTestConnection
        ''' last set; a Broken connection is left alone.
        ''' </summary>
        Public Sub OpenConnection()
            If MSSQLConn.State = ConnectionState.Closed Then MSSQLConn.Open()
        End Sub
    End Class
    ''' <summary>
    ''' MySQL counterpart of MSSQL with five parameters and no integrated-security option. Its
    ''' settings rows go through the same clsDBTransaction calls and tables as the other classes.
    ''' </summary>
    Public Class MySQL
        Public MySQLServerName As String = ""
        Public MySQLDatabase As String = ""
        Public MySQLLogin As String = ""
        Public MySQLPassword As String = ""
        Public MySQLStayConnected As Boolean = False
        ''' <summary>
        ''' Connection used by MySQLTestConnection, which also sets its string.
        ''' </summary>
        Public MySqlConn As New Global.MySql.Data.MySqlClient.MySqlConnection
        ''' <summary>
        ''' Starts as an empty DataSet with no tables, so ReadValue finds nothing until LoadData
        ''' replaces it.
        ''' </summary>
        Private dSet As New DataSet
        ''' <summary>
        ''' Same insert as in MSSQL: errors are swallowed and reported as False.
        ''' </summary>
        Private Function WriteValue(ByVal HostName As String, ByVal PluginName As String, ByVal Parameter As String, ByVal Value As String, ByVal ConfigType As String, Optional ByVal ConfigName As String = "") As Boolean

            Dim Ret As Boolean = False

            Try
                Dim strSQL As String
                If ConfigType = "Clients" Then
                    strSQL = "Insert Into ClientConfig Values('" & SqlText(HostName) & "', '" & SqlText(PluginName) & "', '" & SqlText(Parameter) & "', '" & SqlText(Value) & "')"
                Else
                    strSQL = "Insert Into ConfigType Values('" & SqlText(ConfigName) & "', '" & SqlText(PluginName) & "', '" & SqlText(Parameter) & "', '" & SqlText(Value) & "')"
                End If
                Dim Dtrans As New clsDBTransaction
                Dtrans.ExecuteNonQuery(strSQL)

                Ret = True
            Catch Ex As Exception
            End Try

            Return Ret
        End Function
        ''' <summary>
        ''' Searches only the rows from the last LoadData and returns True at the first match.
        ''' </summary>
        Private Function ReadValue(ByVal KeyName As String, ByRef KeyValue As String) As Boolean
            Dim Ret As Boolean = False

            Try
                For Each drow As DataRow In dSet.Tables(0).Rows
                    If drow("Parameter") = KeyName Then
                        KeyValue = drow("Value")
                        Ret = True
                        Exit For
                    End If
                Next
            Catch Ex As Exception
            End Try

            Return Ret
        End Function
        ''' <summary>
        ''' No Try here, so a failed delete propagates out of SaveParameters.
        ''' </summary>
        Private Sub DeleteValue(ByVal HostName As String, ByVal PluginName As String, ByVal ParameterName As String, ByVal ConfigType As String, Optional ByVal ConfigName As String = "")
            Dim strSQL As String
            If ConfigType = "Clients" Then
                strSQL = "Delete From ClientConfig Where Convert(varchar(500),HostName)='" & SqlText(HostName) & "' And Convert(varchar(500),PlugName)='" & SqlText(PluginName) & "' And Convert(varchar(500),Parameter)='" & SqlText(ParameterName) & "'"
            Else
                strSQL = "Delete From ConfigType Where Convert(varchar(500),ConfigName)='" & SqlText(ConfigName) & "' And Convert(varchar(500),PlugName)='" & SqlText(PluginName) & "' And Convert(varchar(500),Parameter)='" & SqlText(ParameterName) & "'"
            End If
            Dim Dtrans As New clsDBTransaction
            Dtrans.ExecuteNonQuery(strSQL)

        End Sub
        Public Sub LoadDefaultParameters()
            MySQLServerName = "MySql Server"
            MySQLDatabase = "MySQL database"
            MySQLLogin = "Username"
            MySQLPassword = "Password"
            MySQLStayConnected = False
        End Sub

        ''' <summary>
        ''' Must follow LoadData; it stops at the first missing key, leaving the later fields
        ''' unchanged.
        ''' </summary>
        Public Function ReadParameters() As Boolean
            If ReadValue("MySQLServerName", MySQLServerName) = False Then Return False
            If ReadValue("MySQLDatabase", MySQLDatabase) = False Then Return False
            If ReadValue("MySQLLogin", MySQLLogin) = False Then Return False
            If ReadValue("MySQLPassword", MySQLPassword) = False Then Return False
            ' The Boolean passes through a temporary string and is converted back on return.
            If ReadValue("MySQLStayConnected", MySQLStayConnected) = False Then Return False

            Return True
        End Function
        ''' <summary>
        ''' All five deletes run before any insert; a failed insert returns False, leaving the
        ''' remaining keys deleted and not re-inserted.
        ''' </summary>
        Public Function SaveParameters(ByVal HostName As String, ByVal PluginName As String, ByVal ConfigType As String, Optional ByVal ConfigName As String = "") As Boolean
            DeleteValue(HostName, PluginName, "MySQLServerName", ConfigType, ConfigName)
            DeleteValue(HostName, PluginName, "MySQLDatabase", ConfigType, ConfigName)
            DeleteValue(HostName, PluginName, "MySQLLogin", ConfigType, ConfigName)
            DeleteValue(HostName, PluginName, "MySQLPassword", ConfigType, ConfigName)
            DeleteValue(HostName, PluginName, "MySQLStayConnected", ConfigType, ConfigName)

            If WriteValue(HostName, PluginName, "MySQLServerName", MySQLServerName, ConfigType, ConfigName) = False Then Return False
            If WriteValue(HostName, PluginName, "MySQLDatabase", MySQLDatabase, ConfigType, ConfigName) = False Then Return False
            If WriteValue(HostName, PluginName, "MySQLLogin", MySQLLogin, ConfigType, ConfigName) = False Then Return False
            If WriteValue(HostName, PluginName, "MySQLPassword", MySQLPassword, ConfigType, ConfigName) = False Then Return False
            If WriteValue(HostName, PluginName, "MySQLStayConnected", MySQLStayConnected, ConfigType, ConfigName) = False Then Return False

            Return True
        End Function
        ''' <summary>
        ''' Replaces dSet with the rows for this plugin and one host or one named config, using the
        ''' same filter as DeleteValue.
        ''' </summary>
        Public Sub LoadData(ByVal ConFigType As String, ByVal PluginName As String, Optional ByVal GroupName As String = "", Optional ByVal ClientName As String = "", Optional ByVal ConfigName As String = "")
            Dim strSQL As String
            If ConFigType = "Clients" Then
                strSQL = "Select HostName,PlugName, Parameter, Value  From ClientConfig Where Convert(varchar(500),ClientConfig.HostName)='" & SqlText(ClientName) & "'  And Convert(varchar(500),ClientConfig.PlugName)= '" & SqlText(PluginName) & "'"
            Else
                strSQL = "Select ConfigName, PlugName,Parameter,Value From ConfigType Where Convert(varchar(500),ConfigName)='" & SqlText(ConfigName) & "' And Convert(varchar(500),PlugName)='" & SqlText(PluginName) & "'"
            End If
            Dim Dtrans As New clsDBTransaction
            Dim mydataset As DataSet = Dtrans.GetData(strSQL, "Table")

            dSet = mydataset

        End Sub

        ''' <summary>
        ''' Unlike the MS SQL test, the database name is also required before any connection is
        ''' tried.
        ''' </summary>
        Public Function MySQLTestConnection() As String
            Dim ConString As String
            Try
                If MySQLServerName = "" Or MySQLDatabase = "" Or MySQLLogin = "" Or MySQLPassword = "" Then
                    Return "Missing parameters"
                End If
                ConString = ConnectionString()

                MySqlConn.ConnectionString = ConString

                MySqlConn.Open()

                If CheckDatabase(MySqlConn) = False Then
                    Return "Database does not exist"
                End If

                Return "Test connection successfull"
            Catch Ex As Exception
                Return "Test connection failed"
            End Try
        End Function
        ''' <summary>
        ''' With server db01, login app and password pw the result is "Data Source= db01;User ID =
        ''' app;Password= pw"; the database is chosen later by CheckDatabase.
        ''' </summary>
        Public Function ConnectionString() As String

            Dim Result, ConnStr As String

            ConnStr = "Data Source= " & MySQLServerName & ";User ID = " & MySQLLogin & ";Password= " & MySQLPassword
            Result = ConnStr
            Return Result
        End Function
        ''' <summary>
        ''' Selects the database with USE and closes the connection only when that succeeds; on
        ''' failure Con stays open.
        ''' </summary>
        Public Function CheckDatabase(ByVal Con As Global.MySql.Data.MySqlClient.MySqlConnection) As Boolean
            Try
                Dim sqlCom As New Global.MySql.Data.MySqlClient.MySqlCommand

                sqlCom.Connection = Con
                ' Backticks in the name are doubled to keep it inside the backtick quoting, so a`b
                ' becomes USE `a``b`.
                sqlCom.CommandText = "USE `" & Replace(MySQLDatabase, "`", "``") & "`"

                Dim Count As Integer = sqlCom.ExecuteNonQuery()
                If Count = 1 Then

                End If
                Con.Close()
                Return True
            Catch Ex As Exception
                Return False
            End Try
        End Function

    End Class

    ''' <summary>
    ''' Holds whether database logging is on and which type is chosen, stored in the same parameter
    ''' rows as the backend settings.
    ''' </summary>
    Public Class DisableLogging
        Public DBLoggingEnabled As Boolean = False
        ''' <summary>
        ''' Defaults to "None"; any other text is stored and read back unchanged.
        ''' </summary>
        Public DBLoggingType As String = "None"
        ''' <summary>
        ''' Empty until LoadData replaces it, so ReadParameters returns False before then.
        ''' </summary>
        Private dSet As New DataSet
        ''' <summary>
        ''' Returns False instead of throwing when the insert fails.
        ''' </summary>
        Private Function WriteValue(ByVal HostName As String, ByVal PluginName As String, ByVal Parameter As String, ByVal Value As String, ByVal ConfigType As String, Optional ByVal ConfigName As String = "") As Boolean

            Dim Ret As Boolean = False

            Try
                Dim strSQL As String
                If ConfigType = "Clients" Then
                    strSQL = "Insert Into ClientConfig Values('" & SqlText(HostName) & "', '" & SqlText(PluginName) & "', '" & SqlText(Parameter) & "', '" & SqlText(Value) & "')"
                Else
                    strSQL = "Insert Into ConfigType Values('" & SqlText(ConfigName) & "', '" & SqlText(PluginName) & "', '" & SqlText(Parameter) & "', '" & SqlText(Value) & "')"
                End If
                Dim Dtrans As New clsDBTransaction
                Dtrans.ExecuteNonQuery(strSQL)

                Ret = True
            Catch Ex As Exception
            End Try

            Return Ret
        End Function
        ''' <summary>
        ''' Returns True at the first loaded row whose Parameter equals KeyName.
        ''' </summary>
        Private Function ReadValue(ByVal KeyName As String, ByRef KeyValue As String) As Boolean
            Dim Ret As Boolean = False

            Try
                For Each drow As DataRow In dSet.Tables(0).Rows
                    If drow("Parameter") = KeyName Then
                        KeyValue = drow("Value")
                        Ret = True
                        Exit For
                    End If
                Next
            Catch Ex As Exception
            End Try

            Return Ret
        End Function

        ''' <summary>
        ''' Errors propagate to SaveParameters, whose Try turns them into False.
        ''' </summary>
        Private Sub DeleteValue(ByVal HostName As String, ByVal PluginName As String, ByVal ParameterName As String, ByVal ConfigType As String, Optional ByVal ConfigName As String = "")
            Dim strSQL As String
            If ConfigType = "Clients" Then
                strSQL = "Delete From ClientConfig Where Convert(varchar(500),HostName)='" & SqlText(HostName) & "' And Convert(varchar(500),PlugName)='" & SqlText(PluginName) & "' And Convert(varchar(500),Parameter)='" & SqlText(ParameterName) & "'"
            Else
                strSQL = "Delete From ConfigType Where Convert(varchar(500),ConfigName)='" & SqlText(ConfigName) & "' And Convert(varchar(500),PlugName)='" & SqlText(PluginName) & "' And Convert(varchar(500),Parameter)='" & SqlText(ParameterName) & "'"
            End If
            Dim Dtrans As New clsDBTransaction
            Dtrans.ExecuteNonQuery(strSQL)

        End Sub

        Public Sub LoadDefaultParameters()
            DBLoggingEnabled = False
            DBLoggingType = "None"
        End Sub
        ''' <summary>
        ''' Must follow LoadData. DBLoggingEnabled is read through a temporary string and converted
        ''' back to Boolean.
        ''' </summary>
        Public Function ReadParameters() As Boolean
            If ReadValue("DBLoggingEnabled", DBLoggingEnabled) = False Then Return False
            If ReadValue("DBLoggingType", DBLoggingType) = False Then Return False

            Return True
        End Function
        ''' <summary>
        ''' Unlike the backend classes, the WriteValue results are not checked here. Because
        ''' WriteValue catches its own errors, False comes only from an exception thrown by a
        ''' delete.
        ''' </summary>
        Public Function SaveParameters(ByVal HostName As String, ByVal PluginName As String, ByVal ConfigType As String, Optional ByVal ConfigName As String = "") As Boolean
            Try
                DeleteValue(HostName, PluginName, "DBLoggingEnabled", ConfigType, ConfigName)
                DeleteValue(HostName, PluginName, "DBLoggingType", ConfigType, ConfigName)

                WriteValue(HostName, PluginName, "DBLoggingEnabled", DBLoggingEnabled, ConfigType, ConfigName)
                WriteValue(HostName, PluginName, "DBLoggingType", DBLoggingType, ConfigType, ConfigName)
                Return True
            Catch Ex As Exception
                Return False
            End Try
        End Function
        ''' <summary>
        ''' Replaces dSet with the rows for this plugin and one host (ConFigType "Clients") or one
        ''' named config.
        ''' </summary>
        Public Sub LoadData(ByVal ConFigType As String, ByVal PluginName As String, Optional ByVal GroupName As String = "", Optional ByVal ClientName As String = "", Optional ByVal ConfigName As String = "")
            Dim strSQL As String
            If ConFigType = "Clients" Then
                strSQL = "Select HostName,PlugName, Parameter, Value  From ClientConfig Where Convert(varchar(500),ClientConfig.HostName)='" & SqlText(ClientName) & "'  And Convert(varchar(500),ClientConfig.PlugName)= '" & SqlText(PluginName) & "'"
            Else
                strSQL = "Select ConfigName, PlugName,Parameter,Value From ConfigType Where Convert(varchar(500),ConfigName)='" & SqlText(ConfigName) & "' And Convert(varchar(500),PlugName)='" & SqlText(PluginName) & "'"
            End If
            Dim Dtrans As New clsDBTransaction
            Dim mydataset As DataSet = Dtrans.GetData(strSQL, "Table")

            dSet = mydataset
        End Sub

    End Class

End Class
