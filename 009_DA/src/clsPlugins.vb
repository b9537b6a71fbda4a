' Reads and writes plugin configuration rows, kept either per client host in ClientConfig or per
' named configuration in ConfigType. A ConfigType argument of "Clients" picks the host table, and
' any other value picks the named-configuration table. GetData loads the matching rows, and
' ReadValue then looks up a single parameter in that DataSet. Each statement is built as text,
' with SqlText escaping each literal, and runs through a new clsDBTransaction.
Imports Microsoft.VisualBasic
Imports System.Data

Public Class clsPlugins
    ''' <summary>
    ''' Doubles single quotes so a value fits inside a SQL string literal, e.g. it's becomes it''s;
    ''' Nothing is returned unchanged.
    ''' </summary>
    Friend Shared Function SqlText(ByVal Value As String) As String
        If Value Is Nothing Then Return Value
        Return Value.Replace("'", "''")
    End Function

    Public Shared Function GetData(ByVal ConFigType As String, ByVal PluginName As String, Optional ByVal GroupName As String = "", Optional ByVal ClientName As String = "", Optional ByVal ConfigName As String = "") As DataSet
        Dim ds As DataSet = New DataSet()

        Dim SqlQuery As String
        If ConFigType = "Clients" Then
            ' Columns are converted to varchar(500) before comparing, so only their first 500
            ' characters take part in the match.
            SqlQuery = "Select HostName,PlugName, Parameter, Value " & _
                     " From ClientConfig Where Convert(varchar(500),ClientConfig.HostName)='" + SqlText(ClientName) + "' " & _
                     " And Convert(varchar(500),ClientConfig.PlugName)= '" + SqlText(PluginName) + "'"
        Else
            SqlQuery = "Select ConfigName, PlugName,Parameter,Value From ConfigType Where Convert(varchar(500),ConfigName)='" + SqlText(ConfigName) + "' And Convert(varchar(500),PlugName)='" + SqlText(PluginName) + "'"
        End If

        Dim dbt As clsDBTransaction = New clsDBTransaction()
        ' The result table is named Table; ReadValue expects the first table to hold Parameter and
        ' Value columns.
        ds = dbt.GetData(SqlQuery, "Table")
        Return ds
    End Function


    ''' <summary>
    ''' Runs the text exactly as given, so the caller must already have escaped any literal in it.
    ''' </summary>
    Public Shared Sub ExecuteNonQuery(ByVal SqlQuery As String)
        Dim dbt As clsDBTransaction = New clsDBTransaction()
        dbt.ExecuteNonQuery(SqlQuery)
    End Sub

    Public Shared Sub WriteValue(ByVal HostName As String, ByVal PluginName As String, ByVal Parameter As String, ByVal Value As String, ByVal ConfigType As String, Optional ByVal ConfigName As String = "")
        Dim SqlQuery As String
        If ConfigType = "Clients" Then
            ' Values are positional, in the table's column order: host, plugin, parameter, value.
            SqlQuery = "Insert Into ClientConfig Values('" + SqlText(HostName) + "', '" + SqlText(PluginName) + "', '" + SqlText(Parameter) + "', '" + SqlText(Value) + "')"
        ElseIf HostName = "update" Then
            SqlQuery = "UPDATE ConfigType  SET CONFIGNAME='" + SqlText(ConfigName) + "' WHERE  Convert(varchar(500),ConfigName)='" + SqlText(PluginName) + "'"
        Else
            SqlQuery = "Insert Into ConfigType Values('" + SqlText(ConfigName) + "', '" + SqlText(PluginName) + "', '" + SqlText(Parameter) + "', '" + SqlText(Value) + "')"
        End If

        Dim dbt As clsDBTransaction = New clsDBTransaction()
        dbt.ExecuteNonQuery(SqlQuery)
    End Sub
    ''' <summary>
    ''' Read configuration value from DB as per the param 
    ''' </summary>
    ''' <param name="KeyName">Name of the Param to be looked for</param>
    ''' <param name="KeyValue">Return value of the Param</param>
    ''' <param name="dSet">DataSet collection</param>
    Public Shared Function ReadValue(ByVal KeyName As String, ByRef KeyValue As String, ByRef dSet As DataSet) As Boolean
        Dim result As Boolean = False
        Try
            ' Stops at the first row whose Parameter equals KeyName and copies its Value; when no
            ' row matches, KeyValue keeps its old value.
            For Each row As DataRow In dSet.Tables(0).Rows
                If row("Parameter") = KeyName Then
                    KeyValue = row("Value")
                    result = True
                    GoTo gotoExit
                End If
            Next
        Catch ex As Exception
        End Try
gotoExit:
        Return result
    End Function

    Public Shared Sub DeleteValue(ByVal HostName As String, ByVal PluginName As String, ByVal ConfigType As String, Optional ByVal ConfigName As String = "")
        Dim SqlQuery As String
        If ConfigType = "Clients" Then
            SqlQuery = "Delete From ClientConfig Where Convert(varchar(500),HostName)='" + SqlText(HostName) + "' And Convert(varchar(500),PlugName)='" + SqlText(PluginName) + "'"
        ElseIf HostName = "" And PluginName = "" Then
            SqlQuery = "Delete From ConfigType Where Convert(varchar(500),ConfigName)='" + SqlText(ConfigName) + "'"
        Else
            SqlQuery = "Delete From ConfigType Where Convert(varchar(500),ConfigName)='" + SqlText(ConfigName) + "' And Convert(varchar(500),PlugName)='" + SqlText(PluginName) + "'"
        End If

        Dim dbt As clsDBTransaction = New clsDBTransaction()
        dbt.ExecuteNonQuery(SqlQuery)
    End Sub
    Public Shared Sub InsertIntoClientUpdate(ByVal HostName As String, ByVal CheckName As String)
        Dim SqlQuery As String = ""

        ' Deleting any existing host and plugin pair before inserting, in one batch, leaves a
        ' single ClientUpdate row for them however often this is called.
        SqlQuery = "DELETE FROM ClientUpdate WHERE CONVERT(VARCHAR(100),HostName)='" + SqlText(HostName) + "' AND CONVERT(VARCHAR(100),PluginName)='" + SqlText(CheckName) + "';" & vbNewLine
        SqlQuery += "INSERT INTO ClientUpdate VALUES('" + SqlText(HostName) + "','" + SqlText(CheckName) + "')"
        Dim dbt As clsDBTransaction = New clsDBTransaction()
        dbt.ExecuteNonQuery(SqlQuery)

    End Sub
End Class
