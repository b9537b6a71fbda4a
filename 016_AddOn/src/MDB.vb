' Keeps the settings for an Access (Jet) database file and writes per-host check results into
' tables in that file. The settings live in module fields. MDBReadValues and MDBWriteValues move
' them to and from the registry, and MDBImport and MDBExport move them to and from XML.
' ConnectionString turns the file name field into a Jet provider string, and MDBTestConnection can
' create a missing file through ADOX. MDBExecuteLog checks its input, builds a parameterized
' INSERT or UPDATE, opens the shared connection on first use, creates the target table when the
' write reports it missing, and closes the connection afterwards unless the stay-connected flag is
' set.
Imports System.Data.OleDb
Imports System.Xml
Imports ADOX
Module MDB
    Public Priv_MDBFileName As String = ""
    ''' <summary>
    ''' Shared connection, created by MDBExecuteLog on its first call and reused afterwards;
    ''' StartConn and StopConn assume it already exists and on Nothing only log the resulting
    ''' exception.
    ''' </summary>
    Private MDBConn As OleDbConnection
    ''' <summary>
    ''' Holds the text of the most recent caught exception; MDBTestConnection returns it in its
    ''' failure message.
    ''' </summary>
    Private MDBLastLog As String = ""
    ''' <summary>
    ''' When False, MDBExecuteLog closes the connection after each write.
    ''' </summary>
    Public Priv_MDBStayConnected As Boolean = True

    Public Function MDBReadValues() As Boolean
        Try
            ' Stops at the first registry read that fails, so when the file name read fails the
            ' stay-connected value is not read at all.
            If ReadValue("HKLM\SOFTWARE\PelveNia\DBLogging\MDB\FileName", Priv_MDBFileName) = False Then
                Return False
            End If
            If ReadValue("HKLM\SOFTWARE\PelveNia\DBLogging\MDB\StayConnected", Priv_MDBStayConnected) = False Then
                Return False
            End If
            Return True
        Catch ex As Exception
            TextFileLogging(ex.ToString)
            Return False
        End Try
    End Function
    Public Function MDBWriteValues() As Boolean
        Try
            ' Writes stop at the first failure and return False; nothing here undoes values
            ' already written.
            If WriteStringValue("HKLM\SOFTWARE\PelveNia\DBLogging\MDB\FileName", Priv_MDBFileName) = False Then Return False
            If WriteStringValue("HKLM\SOFTWARE\PelveNia\DBLogging\MDB\StayConnected", Priv_MDBStayConnected) = False Then Return False

            If WriteStringValue("HKLM\SOFTWARE\PelveNia\DBLogging\Type", Priv_Type) = False Then Return False
            If WriteStringValue("HKLM\SOFTWARE\PelveNia\DBLogging\Enabled", Priv_Enabled) = False Then Return False
            Return True
        Catch ex As Exception
            TextFileLogging(ex.ToString)
            Return False
        End Try
    End Function
    Public Function MDBImport(ByVal FileName As String, Optional ByVal Simulate As Boolean = False) As Boolean
        Try
            Dim ImportXML As New Xml.XmlDocument
            ImportXML.Load(FileName)
            Dim SearchString As String = ""

            Dim HasError As Boolean = False
            ' Both parameters are checked before anything is assigned, so with Simulate the call
            ' only validates the file; a failed lookup is recognised by the **Error** marker.
            SearchString = SearchParameter(ImportXML, "MDBFileName")
            If SearchString = "**Error**" Then HasError = True
            SearchString = SearchParameter(ImportXML, "MDBStayConnected")
            If SearchString = "**Error**" Then HasError = True

            ' Fields change only on a real import with both values found, so one field is never
            ' updated without the other.
            If Simulate = False And HasError = False Then
                Priv_MDBFileName = SearchParameter(ImportXML, "MDBFileName")
                Priv_MDBStayConnected = SearchParameter(ImportXML, "MDBStayConnected")

            End If
            Return HasError = False
        Catch ex As Exception
            ' After the message box the function falls through and returns the Boolean default,
            ' False.
            MsgBox(ex.ToString)
        End Try

    End Function
    Public Function MDBExport() As XmlElement
        Try
            Dim ExportXML As New XmlDocument
            Dim xmlMainElement As XmlElement = ExportXML.CreateElement("DBLogging")
            CreateAppendElement(xmlMainElement, "DBLoggingEnabled", Priv_Enabled)
            CreateAppendElement(xmlMainElement, "DBLoggingType", Priv_Type)

            CreateAppendElement(xmlMainElement, "MDBFileName", Priv_MDBFileName)
            CreateAppendElement(xmlMainElement, "MDBStayConnected", Priv_MDBStayConnected)
            Return xmlMainElement
        Catch ex As Exception
            ' On an exception the function returns Nothing after showing the message.
            MsgBox(ex.ToString)
        End Try
    End Function
    Private Sub CreateDB(ByVal dbPath As String)
        Try
            Dim adoxCatalog As New ADOX.Catalog()
            ' Uses the same Jet provider string that ConnectionString builds, so the new file can
            ' be opened with it right away.
            adoxCatalog.Create("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & dbPath)
            MsgBox("Database created succesfully !", MsgBoxStyle.Information, "PelveNia")
        Catch ex As Exception
            MsgBox("Create Database fail" & vbCrLf & ex.Message, MsgBoxStyle.Critical, "PelveNia Interface")
            MDBLastLog = ex.ToString
        End Try
    End Sub
    Private Sub CreateTableSchema(ByVal MDBConn As OleDbConnection, ByVal table_name As String, ByVal AdditionalFields As String(,))
        Dim MDBCommand As New OleDbCommand
        If MDBConn.State <> ConnectionState.Open Then
            MDBConn.Open()
        End If
        Dim strAdditionalFields As String = ""
        Dim ArrayIndex As Integer
        ' Rows are walked from last to first, so columns come out in reverse array order: rows
        ' (Size, Number) and (Path, String255) give ",Path varchar (255) NULL,Size int NULL".
        For ArrayIndex = AdditionalFields.GetLength(0) To 1 Step -1
            Dim FieldType As String = AdditionalFields(ArrayIndex - 1, 1)
            Select Case FieldType
                Case "Number"
                    strAdditionalFields &= "," & AdditionalFields(ArrayIndex - 1, 0) & " int NULL"
                Case "String255"
                    strAdditionalFields &= "," & AdditionalFields(ArrayIndex - 1, 0) & " varchar (255) NULL"
                Case "Text"
                    strAdditionalFields &= "," & AdditionalFields(ArrayIndex - 1, 0) & " text NULL"
                ' Any unrecognised type abandons the whole table, so no table with only some of
                ' the columns is created.
                Case Else
                    TextFileLogging("Failed to create DB Structure" & vbCrLf & "Additional Field Type: " & AdditionalFields(ArrayIndex - 1, 1))
                    Exit Sub
            End Select

        Next
        ' HostName allows 64 characters, matching the check in MDBExecuteLog; AddedRemoved
        ' defaults to 1, the flag that the UPDATE path clears.
        Dim strCheckStructure As String = "CREATE TABLE " & table_name & " ( [ID] int IDENTITY  NOT NULL , " & _
                                            "[HostName] varchar(64) NOT NULL  " & strAdditionalFields & _
                                            " , [LastUpdate] datetime NOT NULL, " & _
                                            "[AddedRemoved] [bit] NOT NULL DEFAULT (1))"

        Try
            MDBCommand = New OleDbCommand(strCheckStructure, MDBConn)
            MDBCommand.ExecuteNonQuery()
        Catch sqlException As OleDbException
            TextFileLogging("Failed to create DB Structure" & vbCrLf & sqlException.Message)
            MDBLastLog = sqlException.ToString
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Success leaves the connection open; any failure to open is read as a missing database.
    ''' </summary>
    Private Function CheckDBExistance(ByVal MDBConn As OleDbConnection) As Boolean
        Try
            MDBConn.Open()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    Private Function ConnectionString() As String

        ' Returns an error text instead of a provider string when no file name is set. Otherwise
        ' the file name replaces the placeholder, e.g. C:\data\log.mdb gives
        ' "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=C:\data\log.mdb;".
        If Priv_MDBFileName = "" Then
            Return "Missing File Name"
        Else
            ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=%filename%;"
        End If
        ConnectionString = Replace(ConnectionString, "%filename%", Priv_MDBFileName)
    End Function
    Public Function MDBTestConnection() As String
        Dim OleDBConnectionString As String
        Try
            If Priv_MDBFileName = "" Then
                Return "Missing parameters"
            End If
            OleDBConnectionString = ConnectionString()

            Dim MDBConnection As OleDbConnection = New OleDbConnection(OleDBConnectionString)
            ' Any open failure leads to the prompt; choosing Yes creates the file at the
            ' configured path without testing the connection again.
            If CheckDBExistance(MDBConnection) = False Then
                If MsgBox("Database doesn't exist, do you want to create it now ?", MsgBoxStyle.YesNo, "PelveNia") = MsgBoxResult.Yes Then
                    CreateDB(Priv_MDBFileName)
                    MDBConnection.Close()
                    Return "DB Created"
                Else
                    MDBConnection.Close()
                    Return "DB Missing"
                End If
            End If
            Return "Test connection completed succesfully"

        Catch sqlException As OleDbException
            MDBLastLog = sqlException.ToString
            Return "Connection failed" & vbCrLf & MDBLastLog
        End Try
    End Function
    Public Sub StartConn()
        Try
            ' Errors are logged and kept in MDBLastLog rather than raised, so callers are not told
            ' the open failed.
            MDBConn.Open()
        Catch ex As Exception
            TextFileLogging(ex.ToString)
            MDBLastLog = ex.ToString
        End Try
    End Sub
    Public Sub StopConn()
        Try
            If MDBConn.State = ConnectionState.Open Then
                MDBConn.Close()
            End If
        Catch ex As Exception
            TextFileLogging(ex.ToString)
            MDBLastLog = ex.ToString
        End Try
    End Sub
    Public Sub MDBExecuteLog(ByVal HostName As String, ByVal CheckName As String, ByVal LogValues As String(,), Optional ByVal Action As String = "Insert")
        Dim MDBCommand As OleDbCommand
        Dim SqlInsert As String = ""
        Try
            ' The length check runs before quotes are stripped and matches the varchar(64)
            ' HostName column.
            If HostName = "" Or Len(HostName) > 64 Then
                TextFileLogging("HostName parameter is invalid")
                Exit Sub
            End If

            HostName = Replace(HostName, "'", "")

            ' CheckName is joined into the SQL as the table name rather than passed as a
            ' parameter, so it is limited to 25 characters and rejected if it holds a quote, hash,
            ' space, asterisk or semicolon.
            If (CheckName = "" Or Len(CheckName) > 25) Or InStr(CheckName, "'") Or InStr(CheckName, "#") Or InStr(CheckName, " ") Or InStr(CheckName, "*") Or InStr(CheckName, ";") Then
                TextFileLogging("CheckName parameter is invalid")
                Exit Sub
            End If

            Dim counter As Integer
            ' Each row holds the field name in column 0, its type in column 1 (read only by
            ' CreateTableSchema) and its value in column 2. Values are cut to 255 characters and
            ' stripped of single quotes, and because arrays are passed by reference the caller's
            ' array changes too.
            For counter = 0 To UBound(LogValues)
                If Len(LogValues(counter, 2)) > 255 Then
                    LogValues(counter, 2) = Left(LogValues(counter, 2), 255)
                End If
                LogValues(counter, 2) = Replace(LogValues(counter, 2), "'", "")
            Next

            ' Parameters are positional, so this list must follow the placeholder order: HostName
            ' first, then the values in the same last-to-first row order used for the field names.
            Dim ParamValues As New ArrayList
            ParamValues.Add(HostName)

            ' The comparison ignores case and surrounding spaces; any other Action text takes the
            ' UPDATE branch.
            If Action.ToUpper.ToString.Trim = "Insert".ToUpper.ToString.Trim Then
                Dim strFieldNames As String = ""
                Dim strValueFields As String = ""
                Dim ArrayIndex As Integer
                For ArrayIndex = LogValues.GetLength(0) To 1 Step -1
                    strFieldNames &= ", [" & LogValues(ArrayIndex - 1, 0) & "]"
                    strValueFields &= ",?"
                    ParamValues.Add(LogValues(ArrayIndex - 1, 2))
                Next
                ' For CheckName Disk and the single row (Size, Number, 10) this yields "INSERT
                ' INTO Disk([HostName] , [Size] , [LastUpdate],[AddedRemoved]) VALUES(?  ,?,
                ' GetDate(),1)" with the parameters host and 10.
                SqlInsert = "INSERT INTO " & CheckName & "([HostName] " & strFieldNames _
                            & " , [LastUpdate],[AddedRemoved]) VALUES(?  " _
                            & strValueFields & ", GetDate(),1)"
            Else
                Dim strValueFields As String = ""
                Dim ArrayIndex As Integer
                For ArrayIndex = LogValues.GetLength(0) To 1 Step -1
                    strValueFields &= " AND [" & LogValues(ArrayIndex - 1, 0) & "]="
                    strValueFields &= "?"
                    ParamValues.Add(LogValues(ArrayIndex - 1, 2))
                Next
                ' Drops the leading " AND" (4 characters) so the conditions can follow the
                ' HostName test, e.g. " AND [Size]=? AND [Path]=?" becomes " [Size]=? AND
                ' [Path]=?".
                strValueFields = strValueFields.Substring(4, strValueFields.Length - 4)

                ' Instead of deleting rows, the update marks matching active rows (AddedRemoved =
                ' 1) as removed by setting the flag to 0 and refreshing LastUpdate.
                SqlInsert = "UPDATE " _
                                & CheckName & "  SET " & vbCrLf & " [AddedRemoved] = 0, " & vbCrLf _
                                & " [LastUpdate] = GetDate() " _
                                & vbCrLf & " WHERE  HostName =? AND " & strValueFields & " AND [AddedRemoved] = 1"
            End If

            ' Builds and opens the connection on the first call; on later calls StartConn reopens
            ' it if an earlier call closed it.
            If MDBConn Is Nothing Then
                MDBConn = New OleDbConnection(ConnectionString)
                MDBConn.Open()
            ElseIf MDBConn.State <> ConnectionState.Open Then
                StartConn()
            End If
            MDBCommand = New OleDbCommand(SqlInsert, MDBConn)
            Dim ParamValue As Object
            For Each ParamValue In ParamValues
                MDBCommand.Parameters.Add(New OleDbParameter("?", ParamValue))
            Next
            Try
                MDBCommand.ExecuteNonQuery()
            Catch sqlException As OleDbException
                ' For the code treated here as a missing table, the table is built from LogValues
                ' and the same command runs again with its parameters still attached.
                If sqlException.ErrorCode = -2147217865 Then
                    'DB Missing
                    CreateTableSchema(MDBConn, CheckName, LogValues)
                    If SqlInsert <> "" Then
                        Try
                            MDBCommand.CommandText = SqlInsert
                            MDBCommand.ExecuteNonQuery()
                        Catch ex As Exception
                            TextFileLogging(sqlException.ToString)
                        End Try
                    End If
                Else
                    'Unknown error
                    TextFileLogging(sqlException.ToString)
                End If

                ' The original exception is logged in both branches, including after a successful
                ' retry.
                TextFileLogging(sqlException.ToString)
            End Try

            MDBCommand.Dispose()

            ' With StayConnected off, the connection is closed after every write and reopened by
            ' the next call.
            If Priv_MDBStayConnected = False Then
                StopConn()
            End If

        Catch ex As Exception
            ' Connection and command errors raised outside the inner handler end here, logged and
            ' kept in MDBLastLog, never passed to the caller.
            TextFileLogging(ex.ToString)
            MDBLastLog = ex.ToString
            Exit Sub
        End Try
    End Sub


End Module
