' Stands in for the service (PelveNia.exe) as the host of plug-ins in tests: records what the
' plug-ins hand to its Logging and ProcessNotification modules.
Public Module Host
    Public Calls As New List(Of String)

    Sub Main()
    End Sub

    ''' <summary>
    ''' Makes this program the entry assembly of the calling AppDomain, as when a plug-in runs
    ''' inside the service.
    ''' </summary>
    Public Sub BecomeEntryAssembly()
        If Reflection.Assembly.GetEntryAssembly() Is Nothing Then AppDomain.CurrentDomain.ExecuteAssembly(GetType(Host).Assembly.Location)
    End Sub
End Module

Public Module Logging
    Public Sub TextFileLogging(ByVal MessageString As String)
        SyncLock Calls : Calls.Add("TextFileLogging " & MessageString) : End SyncLock
    End Sub
    Public Sub Log2DB(ByVal Hostname As String, ByVal CheckName As String, ByVal Result As Integer, ByVal MessageString As String, ByVal LogValues(,) As String)
        Dim Fields As String = ""
        For Row As Integer = 0 To LogValues.GetUpperBound(0)
            Fields &= " " & LogValues(Row, 0) & "=" & LogValues(Row, 2)
        Next
        SyncLock Calls : Calls.Add("Log2DB " & CheckName & " " & Result & " " & MessageString & " |" & Fields) : End SyncLock
    End Sub
    Public Sub LogRunCheckDateTime(ByVal HostName As String, ByVal CheckName As String, ByVal Result As Integer, ByVal LastRunDateTime As String)
        SyncLock Calls : Calls.Add("LogRunCheckDateTime " & CheckName & " " & Result) : End SyncLock
    End Sub
End Module

Public Module ProcessNotification
    Public Sub ProcessNotificationEngine(ByVal Hostname As String, ByVal CheckName As String, ByVal Result As Integer, ByVal PreviousStatus As Integer, ByVal LastNotification As Date, ByVal MessageString As String, Optional ByVal DontEvaluatePreviousResult As Boolean = False)
        SyncLock Calls : Calls.Add("ProcessNotificationEngine " & CheckName & " " & Result & " " & MessageString) : End SyncLock
    End Sub
    Public Sub ProcessNotificationEngineSMS(ByVal Hostname As String, ByVal CheckName As String, ByVal Result As Integer, ByVal PreviousStatus As Integer, ByVal LastNotification As Date, ByVal MessageString As String, Optional ByVal DontEvaluatePreviousResult As Boolean = False)
        SyncLock Calls : Calls.Add("ProcessNotificationEngineSMS " & CheckName & " " & Result & " " & MessageString) : End SyncLock
    End Sub
End Module
