' Forwards each kind of logging or lookup request to the MSSQL class. Every method builds a fresh
' MSSQL instance, passes its arguments through unchanged and returns that call's result. No state
' is kept between calls, so they need no particular order.
Namespace DBLog
Public Class Universal
    ''' <summary>
    ''' Result arrives here as an Integer, while LastCheckLog takes its result as a String.
    ''' </summary>
    Public Function Log(ByVal Hostname As String, ByVal CheckName As String, ByVal Result As Integer, ByVal MessageString As String, ByVal LogValues As DataSet) As String
        Dim MSSQL As New MSSQL
        Return MSSQL.MSSQLExecuteLog(Hostname, CheckName, Result, MessageString, LogValues)
    End Function

    Public Function LastCheckLog(ByVal Hostname As String, ByVal CheckName As String, ByVal Result As String, ByVal LastCheck As String) As String
        Dim MSSQL As New MSSQL
        Return MSSQL.MSSQLExecuteLastLog(Hostname, CheckName, Result, LastCheck)
    End Function

    Public Function ConfigGroupLog(ByVal Hostname As String, ByVal WorkGroup As String, ByVal OSName As String, ByVal HMClientVersion As String, ByVal OSSerialNo As String) As String
        Dim MSSQL As New MSSQL
        Return MSSQL.MSSQLExecuteConfigGroupLog(Hostname, WorkGroup, OSName, HMClientVersion, OSSerialNo)
    End Function

    Public Function LogAssets(ByVal Hostname As String, ByVal CheckName As String, ByVal AssetsData As DataSet) As String
        Dim MSSQL As New MSSQL
        Return MSSQL.MSSQLExecuteLogAssets(Hostname, CheckName, AssetsData)
    End Function

    ''' <summary>
    ''' Unlike the other methods, which return the String from their MSSQL call, this one hands back
    ''' the DataSet that MSSQLGetData produces for the given host and check.
    ''' </summary>
    Public Function GetData(ByVal Hostname As String, ByVal CheckName As String) As DataSet
        Dim MSSQL As New MSSQL
        Return MSSQL.MSSQLGetData(Hostname, CheckName)
    End Function

    Public Function LogActionResult(ByVal Hostname As String, ByVal CheckName As String, ByVal ActionResultData As DataSet) As String
        Dim MSSQL As New MSSQL
        Return MSSQL.MSSQLExecuteLogActionResult(Hostname, CheckName, ActionResultData)
    End Function
End Class
End Namespace
