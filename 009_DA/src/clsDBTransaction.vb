' Wraps SQL Server access: every query helper gets its connection string from ConnectionString,
' opens a new SqlConnection for that one call and closes it before returning, so callers pass only
' SQL text and, where supported, named parameters. Reads come back as a filled DataSet and counts
' come back through ExecuteScalar. Errors are caught and turned into Nothing, 0 or -1, except in
' the parameterized ExecuteNonQuery. OpenConnection and CloseConnection manage a separate instance
' connection that none of the query helpers use.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Net.Sockets
Imports System.Net.Mail

Imports ApplicationConfiguration

Public Class clsDBTransaction

    ''' <summary>
    ''' Instance connection used only by OpenConnection and CloseConnection; it stays Nothing until
    ''' OpenConnection first runs.
    ''' </summary>
    Dim SqlCon As SqlConnection


    ''' <summary>
    ''' A new connection is created and opened only while the field is Nothing, so a second call
    ''' while one exists does nothing.
    ''' </summary>
    Public Sub OpenConnection()

        If SqlCon Is Nothing Then
            SqlCon = New SqlConnection(ConnectionString())
            SqlCon.Open()
        End If

    End Sub
    ''' <summary>
    ''' Closes and disposes only when the connection exists and is open; one that is unopened or
    ''' already closed is left as it is.
    ''' </summary>
    Public Sub CloseConnection()

        If SqlCon IsNot Nothing AndAlso SqlCon.State = ConnectionState.Open Then
            SqlCon.Close()
            SqlCon.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Runs a plain SQL query and returns its rows in a DataSet whose table is named TableName; any
    ''' error while opening or filling gives Nothing.
    ''' </summary>
    Public Function GetData(ByVal SqlQuery As String, Optional ByVal TableName As String = "Table") As DataSet

        Dim conn As SqlConnection = Nothing
        Try
            conn = New SqlConnection(ConnectionString())
            conn.Open()
            Dim da As New SqlDataAdapter(SqlQuery, conn)
            Dim ds As New DataSet
            da.Fill(ds, TableName)
            conn.Close()
            conn.Dispose()
            da.Dispose()
            Return ds
        Catch ex As Exception
            Return Nothing
        Finally
            If conn IsNot Nothing Then
                If conn.State = ConnectionState.Open Then
                    conn.Close()
                End If
                conn.Dispose()
            End If
        End Try

    End Function

    ''' <summary>
    ''' Binds one DateTime parameter only when ParamName is non-empty; with an empty name the query
    ''' runs without parameters. Returns Nothing on any error.
    ''' </summary>
    Public Function GetData(ByVal SqlQuery As String, ParamName As String, ParamValue As DateTime, Optional ByVal TableName As String = "Table") As DataSet

        Try
            Dim conn As New SqlConnection(ConnectionString())
            conn.Open()
            Dim da As New SqlDataAdapter(SqlQuery, conn)
            da.SelectCommand.CommandType = CommandType.Text
            If ParamName <> "" Then
                Dim sqlParam As New SqlParameter(ParamName, ParamValue)
                da.SelectCommand.Parameters.Add(sqlParam)
            End If
            Dim ds As New DataSet
            da.Fill(ds, TableName)
            conn.Close()
            Return ds
        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Parameters is a two-column array: column 0 holds each name and column 1 its value, and every
    ''' one is bound as DateTime. UBound(Parameters, 1) is the last row index, so a two-row array
    ''' loops over i = 0 and 1 and binds two parameters. A value that cannot be read as a date fails
    ''' inside the Try and returns Nothing.
    ''' </summary>
    Public Function GetData(ByVal SqlQuery As String, Parameters As String(,), Optional ByVal TableName As String = "Table") As DataSet
        Dim conn As SqlConnection
        Try
            conn = New SqlConnection(ConnectionString)
            conn.Open()
            Dim da As New SqlDataAdapter(SqlQuery, conn)

            da.SelectCommand.CommandType = CommandType.Text
            Dim sqlParam As SqlParameter
            Dim i As Integer
            For i = 0 To UBound(Parameters, 1)
                sqlParam = New SqlParameter(Parameters(i, 0), Parameters(i, 1))
                sqlParam.DbType = DbType.DateTime
                da.SelectCommand.Parameters.Add(sqlParam)
            Next
            Dim ds As New DataSet
            da.Fill(ds, TableName)
            conn.Close()
            Return ds
        Catch ex As Exception
            Return Nothing

        End Try

    End Function

    Public Function GetNotificationData(SQLQuery As String, HostName As String, CheckDate As DateTime, TableName As String) As DataSet

        Try
            Dim conn As New SqlConnection(ConnectionString())
            conn.Open()
            Dim da As New SqlDataAdapter(SQLQuery, conn)
            da.SelectCommand.CommandType = CommandType.Text
            Dim SqlParam As New SqlParameter("@HostName", HostName)
            da.SelectCommand.Parameters.Add(SqlParam)
            SqlParam = New SqlParameter("@CheckDate", CheckDate)
            da.SelectCommand.Parameters.Add(SqlParam)
            Dim ds As New DataSet
            da.Fill(ds, TableName)
            conn.Close()
            Return ds
        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Used to execute an SQL count query with SqlConnecton
    ''' </summary>
    ''' <param name="SQLQuery"></param>
    ''' <param name="CheckDate"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetPluginData(SQLQuery As String, CheckDate As DateTime) As Integer

        ' The first-column value from ExecuteScalar is converted to Integer on assignment. An
        ' empty result gives 0, and a null or non-numeric value raises inside the Try and also
        ' returns 0.
        Try
            Dim conn As New SqlConnection(ConnectionString())
            conn.Open()
            Dim cmd As New SqlCommand(SQLQuery, conn)
            cmd.CommandType = CommandType.Text
            Dim SqlParam As New SqlParameter("@CheckDate", CheckDate)
            cmd.Parameters.Add(SqlParam)
            GetPluginData = cmd.ExecuteScalar()
            conn.Close()
        Catch ex As Exception
            Return 0
        End Try

    End Function

    ''' <summary>
    ''' Returns the row count reported by ExecuteNonQuery, or -1 if opening or executing fails; the
    ''' connection is closed in both cases.
    ''' </summary>
    Public Function ExecuteNonQuery(ByVal SqlQuery As String) As Long

        Dim conn As New SqlConnection(ConnectionString())
        Try
            conn.Open()
            Dim cmd As New SqlCommand(SqlQuery, conn)
            cmd.CommandType = CommandType.Text
            ExecuteNonQuery = cmd.ExecuteNonQuery()
            cmd.Dispose()
        Catch ex As Exception
            Return -1
        Finally
            conn.Close()
            conn.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Has no Try, so errors reach the caller instead of becoming a return value.
    ''' </summary>
    Public Sub ExecuteNonQuery(ByVal SqlQuery As String, ParamName As String, ParamValue As DateTime)

        Dim conn As New SqlConnection(ConnectionString())
        conn.Open()
        Dim cmd As New SqlCommand(SqlQuery, conn)
        cmd.CommandType = CommandType.Text
        cmd = New SqlCommand(SqlQuery, conn)
        cmd.CommandType = CommandType.Text
        Dim sqlParam As New SqlParameter(ParamName, ParamValue)
        cmd.Parameters.Add(sqlParam)
        cmd.ExecuteNonQuery()
        conn.Close()
    End Sub

    ''' <summary>
    ''' The result is assigned only on success, so any error leaves the default return value of 0.
    ''' </summary>
    Public Function GetCount(ByVal SqlQuery As String) As Integer

        Try
            Dim conn As New SqlConnection(ConnectionString())
            conn.Open()
            Dim cmd As New SqlCommand(SqlQuery, conn)
            cmd.CommandType = CommandType.Text
            GetCount = cmd.ExecuteScalar()
            conn.Close()
        Catch ex As Exception
        End Try
    End Function

    Public Function GetCountWithParam(ByVal SqlQuery As String, ParamName As String, ParamValue As DateTime) As Integer


        Try
            Dim conn As New SqlConnection(ConnectionString())
            conn.Open()
            Dim cmd As New SqlCommand(SqlQuery, conn)
            cmd.CommandType = CommandType.Text
            Dim sqlParam As New SqlParameter(ParamName, ParamValue)
            cmd.Parameters.Add(sqlParam)
            GetCountWithParam = cmd.ExecuteScalar()
            conn.Close()
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Builds the connection string from the given arguments instead of ApplicationConfiguration
    ''' and returns True only when both opening and the USE statement succeed.
    ''' </summary>
    Public Function TestConnection(ServerName As String, DatabaseName As String, AuthMode As ApplicationConfiguration.AuthenticationMode, DatabaseUserName As String, DatabasePassword As String) As Boolean

        Try

            Dim ConnString As String = ""
            If AuthMode = ApplicationConfiguration.AuthenticationMode.SQLServer Then
                ConnString = "Server=%ServerName%;initial catalog=%DatabaseName%;user id=%DBUserName%;pwd =%DBPassword%"
                ConnString = ConnString.Replace("%DBUserName%", DatabaseUserName)
                ConnString = ConnString.Replace("%DBPassword%", DatabasePassword)
            Else
                ConnString = "Server=%ServerName%;initial catalog=%DatabaseName%;Integrated Security=SSPI"
            End If
            ConnString = ConnString.Replace("%ServerName%", ServerName)
            ConnString = ConnString.Replace("%DatabaseName%", DatabaseName)
            ' Closing brackets are doubled so the name stays one bracketed identifier: a database
            ' named a]b gives USE [a]]b].
            Dim strsql As String = "USE [" + DatabaseName.Replace("]", "]]") + "]"
            Dim conn As New SqlConnection(ConnString)
            conn.Open()
            Dim cmd As New SqlCommand(strsql, conn)
            cmd.CommandType = CommandType.Text
            cmd.ExecuteNonQuery()
            conn.Close()
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Fills the placeholder template from ApplicationConfiguration, choosing SQL login credentials
    ''' or integrated SSPI by AuthMode; Timeout=30 is the connection timeout in seconds. The query
    ''' helpers and clsDeleteClientData call this for every new connection.
    ''' </summary>
    Public Function ConnectionString() As String
        Dim ConnString As String = ""
        If ApplicationConfiguration.AuthMode = ApplicationConfiguration.AuthenticationMode.SQLServer Then
            ConnString = "Server=%ServerName%;initial catalog=%DatabaseName%;user id=%DBUserName%;pwd =%DBPassword%;Timeout=30"
            ConnString = ConnString.Replace("%DBUserName%", ApplicationConfiguration.DatabaseUserName)
            ConnString = ConnString.Replace("%DBPassword%", ApplicationConfiguration.DatabasePassword)
        Else
            ConnString = "Server=%ServerName%;initial catalog=%DatabaseName%;Integrated Security=SSPI;Timeout=30"
        End If
        ConnString = ConnString.Replace("%ServerName%", ApplicationConfiguration.ServerName)
        ConnString = ConnString.Replace("%DatabaseName%", ApplicationConfiguration.DatabaseName)
        Return ConnString
    End Function

End Class
