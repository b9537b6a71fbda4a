''' <summary>
''' Keeps the database-logging settings (an enabled flag and a backend type) in module-level fields,
''' loads and saves them through the registry, and exports them as XML. The Universal class sends
''' each logging or query call to the routine for the configured backend. Because the fields are
''' shared, every Universal instance sees the same settings, and creating a new instance re-reads
''' the registry and overwrites them. Each Universal method returns without effect when logging is
''' disabled or the type has no branch.
''' </summary>
Friend Module Universal_Private

    ''' <summary>
    ''' These defaults stay in force until ReadValues succeeds, and the constructor restores them
    ''' when it fails.
    ''' </summary>
    Public Priv_Enabled As Boolean = False
    Public Priv_Type As String = "None"

    ''' <summary>
    ''' Returns False for Oracle, which has no settings; the constructor then resets it to disabled with type None.
    ''' </summary>
    Public Function ReadValues() As Boolean
        ' Function reads values from registries, returns true if successful
        Try
            ' Type is read before Enabled, and a failure on either returns False at once, so the
            ' backend-specific settings are never read.
            If ReadValue("HKLM\SOFTWARE\PelveNia\DBLogging\Type", Priv_Type) = False Then ReadValues = False : Exit Function

            If ReadValue("HKLM\SOFTWARE\PelveNia\DBLogging\Enabled", Priv_Enabled) = False Then ReadValues = False : Exit Function

            ' "None" forces the flag off whatever the registry holds. Type strings not listed here
            ' fall out of the Select and return the default False.
            Select Case Priv_Type
                Case "None"
                    Priv_Enabled = False
                    Return True
                Case "MSSQL"
                    Return MSSQLReadValues()
                Case "MySQL"
                    Return MySQLReadValues()
                Case "MDB"
                    Return MDBReadValues()
                Case "Oracle"
            End Select

        Catch ex As Exception
            ' The exception is logged and turned into False, so the constructor falls back to
            ' disabled with type None.
            TextFileLogging(ex.ToString)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Only "None", or "MSSQL" with a successful MSSQL write, returns True. Every other type leaves
    ''' the Select without a Return and yields False.
    ''' </summary>
    Public Function WriteValues() As Boolean
        ' Function writes values to registry, returns true if successful
        Try
            If WriteStringValue("HKLM\SOFTWARE\PelveNia\DBLogging\Type", Priv_Type) = False Then WriteValues = False : Exit Function

            ' The parentheses pass a copy of the flag, so the callee cannot change the shared
            ' field even through a ByRef parameter.
            If WriteStringValue("HKLM\SOFTWARE\PelveNia\DBLogging\Enabled", (Priv_Enabled)) = False Then WriteValues = False : Exit Function

            Select Case Priv_Type
                Case "None"
                    Return True
                Case "MSSQL"
                    Return MSSQLWriteValues()
                Case "MySQL"
                Case "Access"
                Case "Oracle"
            End Select

        Catch ex As Exception
            TextFileLogging(ex.ToString)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The element belongs to a fresh XmlDocument, so a caller must import it before appending it
    ''' to another document. On an exception it shows a message box and returns Nothing.
    ''' </summary>
    Public Function NoneExport() As XML.XmlElement
        NoneExport = Nothing
        ' Function exports databse definitions
        Try
            Dim xmlFile As New XML.XmlDocument
            Dim xmlElem1 As XML.XmlElement = xmlFile.CreateElement("DBLogging")

            CreateAppendElement(xmlElem1, "DBLoggingEnabled", Priv_Enabled)
            CreateAppendElement(xmlElem1, "DBLoggingType", Priv_Type)

            Return xmlElem1

        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Function

End Module

Friend Class Universal

    Sub New()
        If ReadValues() = False Then
            Priv_Enabled = False
            Priv_Type = "None"
        End If
    End Sub

    Public Sub ServiceLog(ByVal HostName As String, ByVal CheckName As String, ByVal serviceName As ArrayList, ByVal serviceDesc As ArrayList, ByVal status As ArrayList, ByVal startUpType As ArrayList)
        ' The parallel ArrayLists go unchanged to the MSSQL routine, the only backend handled
        ' here.
        If Priv_Enabled = False Then Exit Sub
        Select Case Priv_Type
            Case "MSSQL"
                MSSQLExecuteServiceLog(HostName, CheckName, serviceName, serviceDesc, status, startUpType)
            Case "MySQL"
            Case "MDB"
            Case "Oracle"
        End Select
    End Sub

    Public Sub ProcessLog(ByVal HostName As String, ByVal CheckName As String, ByVal ProcessName As ArrayList, ByVal PageFault As ArrayList, ByVal MemoryUsage As ArrayList)
        If Priv_Enabled = False Then Exit Sub
        Select Case Priv_Type
            Case "MSSQL"
                MSSQLExecuteProcessLog(HostName, CheckName, ProcessName, PageFault, MemoryUsage)
            Case "MySQL"
            Case "MDB"
            Case "Oracle"
        End Select
    End Sub

    ''' <summary>
    ''' Action defaults to "Insert" and is passed unchanged to each of the three backends.
    ''' </summary>
    Public Sub Log(ByVal HostName As String, ByVal CheckName As String, ByVal LogValues(,) As String, Optional ByVal Action As String = "Insert")
        If Priv_Enabled = False Then Exit Sub
        Select Case Priv_Type
            Case "MSSQL"
                MSSQLExecuteLog(HostName, CheckName, LogValues, Action)
            Case "MySQL"
                MySQLExecuteLog(HostName, CheckName, LogValues, Action)
            Case "MDB"
                MDBExecuteLog(HostName, CheckName, LogValues, Action)
            Case "Oracle"
        End Select
    End Sub

    Public Sub LogUtilInfo(ByVal HostName As String, ByVal CheckName As String, ByVal LogValues(,) As String, ByVal ValueTypeName As String, Optional ByVal DeleteOneRecord As Boolean = False, Optional ByVal ID As String = "")
        If Priv_Enabled = False Then Exit Sub
        Select Case Priv_Type
            Case "MSSQL"
                ' DeleteOneRecord and ID reach only the MSSQL routine, and the MySQL call receives
                ' just the first four arguments.
                MSSQLExecuteLogUtil(HostName, CheckName, LogValues, ValueTypeName, DeleteOneRecord, ID)
            Case "MySQL"
                MySQLExecuteLogUtil(HostName, CheckName, LogValues, ValueTypeName)
            Case "MDB"
            Case "Oracle"
        End Select
    End Sub

    ''' <summary>
    ''' Returns Nothing when disabled and for MDB, Oracle or any unlisted type. The MySQL path does
    ''' not use HostName.
    ''' </summary>
    Public Function GetData(ByVal HostName As String, ByVal TableName As String, Optional ByVal FilterAddedRemoved As Boolean = True) As DataSet
        If Priv_Enabled = True Then
            Select Case Priv_Type
                Case "MSSQL"
                    Return MSSQLGetData(HostName, TableName, FilterAddedRemoved)
                Case "MySQL"
                    Return MySQLGetData(TableName, FilterAddedRemoved)
                Case "MDB"
                Case "Oracle"
            End Select
        End If
    End Function
End Class
