' Sends the agent's monitoring output to three places: a text file appended beside the executable,
' the Windows event log, and a remote logger reached through objHMLogger. Each remote sender first
' checks LoggingEnabled, then starts an asynchronous Begin call with a matching private responder
' as its callback. That responder calls the paired End method and writes any reply other than
' "Success" to the text file. Exceptions in senders and responders are passed to TextFileLogging,
' which drops its own errors, so only EventLogging lets an exception reach its caller. GetData is
' the one remote call here that waits for its answer.
Option Explicit On

Imports Microsoft.Win32
Imports System.Data.SqlClient
Imports System.Xml
Imports System.Management
Imports System.Reflection

Module Logging

    ' Logging functions
    Public VerboseLogging As Boolean = False
    Public LoggingEnabled As Boolean = False

    ''' <summary>
    ''' Writes the current time, the message and a dashed separator as one entry, each on its own
    ''' line. Any failure, such as a locked or read-only file, is caught and dropped, so callers can
    ''' use it freely inside their own Catch blocks.
    ''' </summary>
    Public Function TextFileLogging(ByVal MessageString As String)
        Try
            Dim objFSO, objLogFile, objLog As Object
            objFSO = CreateObject("Scripting.FileSystemObject")
            ' With FileSystemObject, mode 8 opens the file for appending and True creates log.txt
            ' if it does not exist. The file lives in the application base directory, not the
            ' working directory.
            objLogFile = objFSO.OpenTextFile(System.AppDomain.CurrentDomain.BaseDirectory & "\log.txt", 8, True)
            ' Chr(13) & Chr(10) is a CRLF pair, so one call produces three lines: timestamp,
            ' message and separator.
            objLogFile.WriteLine((CStr(Now) & Chr(13) & Chr(10) & MessageString & Chr(13) & Chr(10) & "------------------------------------------------------------------------"))
            objLogFile.Close()
        Catch ex As System.Exception
        End Try
    End Function

    ''' <summary>
    ''' Turns a check result into a one-table DataSet of name/type/value rows and hands it to the
    ''' remote logger asynchronously. Each row of LogValues must have at least three columns,
    ''' because indexes 0 to 2 of the second dimension are read.
    ''' </summary>
    Public Sub Log2DB(ByVal Hostname As String, ByVal CheckName As String, ByVal Result As Integer, ByVal MessageString As String, ByVal LogValues(,) As String)
        Try
            Dim stResult As String
            ' Result codes 0 to 3 map to OK, Warning, Critical and Recovery. Any other value, such
            ' as -1 or 4, becomes "N/A". The numeric Result is still what gets sent, and the text
            ' label only travels as the async state.
            Select Case Result
                Case 0
                    stResult = "OK"
                Case 1
                    stResult = "Warning"
                Case 2
                    stResult = "Critical"
                Case 3
                    stResult = "Recovery"
                Case Else
                    stResult = "N/A"
            End Select

            If VerboseLogging Then
                TextFileLogging("Actually logging: " & Hostname & " - " & CheckName & "=" & stResult & " - " & MessageString)
            End If
            If LoggingEnabled Then
                Dim ChecksDataSet As New DataSet
                Dim ValuesTable As New DataTable
                Dim ChecksColumn As DataColumn
                Dim ValuesRow As DataRow
                Dim i As Integer
                ChecksColumn = New DataColumn
                ChecksColumn.ColumnName = "ColumnName"
                ChecksColumn.DataType = GetType(System.String)
                ValuesTable.Columns.Add(ChecksColumn)
                ChecksColumn = New DataColumn
                ChecksColumn.ColumnName = "DataType"
                ChecksColumn.DataType = GetType(System.String)
                ValuesTable.Columns.Add(ChecksColumn)
                ChecksColumn = New DataColumn
                ChecksColumn.ColumnName = "Value"
                ChecksColumn.DataType = GetType(System.String)
                ValuesTable.Columns.Add(ChecksColumn)
                ' Rows are copied from the last LogValues row to the first. With three rows, i
                ' runs 3, 2, 1 and reads indexes 2, 1 and 0, so the table holds them in reverse
                ' order. With zero rows, the loop is skipped and an empty table is sent.
                i = LogValues.GetLength(0)
                While i > 0
                    ValuesRow = ValuesTable.NewRow()
                    ValuesRow("ColumnName") = LogValues(i - 1, 0)
                    ValuesRow("DataType") = LogValues(i - 1, 1)
                    ValuesRow("Value") = LogValues(i - 1, 2)
                    ValuesTable.Rows.Add(ValuesRow)
                    i = i - 1
                End While
                ChecksDataSet.Tables.Add(ValuesTable)
                ' stResult is passed as the async state object, and Log2DBResponder is called when
                ' the remote call completes.
                objHMLogger.BeginLog(m_HostName, CheckName, Result, MessageString, ChecksDataSet, AddressOf Log2DBResponder, stResult)
                ValuesTable.Dispose()
                ChecksDataSet.Dispose()
            End If
        Catch ex As Exception
            TextFileLogging(ex.ToString())
        End Try

    End Sub

    Private Sub Log2DBResponder(ByVal Result As IAsyncResult)
        Try
            ' EndLog returns the server's reply text, and any reply other than exactly "Success"
            ' is treated as an error to record. Exceptions raised by EndLog, for example from the
            ' transport, are caught and logged in the same way.
            Dim stResult As String = objHMLogger.EndLog(Result)
            If stResult <> "Success" Then
                TextFileLogging(stResult)
            End If
        Catch ex As Exception
            TextFileLogging(ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Priority "High" becomes an Error entry and "Medium" becomes a Warning. Anything else,
    ''' including Nothing or a different case such as "high", becomes Information. Number is used as
    ''' the event ID under the source "PelveNia". There is no Try here, so event-log failures reach
    ''' the caller.
    ''' </summary>
    Public Function EventLogging(ByVal MessageString As String, ByVal Priority As String, ByVal Number As Integer)
        Select Case Priority
            Case "High"
                System.Diagnostics.EventLog.WriteEntry("PelveNia", MessageString, System.Diagnostics.EventLogEntryType.Error, Number)
            Case "Medium"
                System.Diagnostics.EventLog.WriteEntry("PelveNia", MessageString, System.Diagnostics.EventLogEntryType.Warning, Number)
            Case Else
                System.Diagnostics.EventLog.WriteEntry("PelveNia", MessageString, System.Diagnostics.EventLogEntryType.Information, Number)
        End Select
    End Function

    ''' <summary>
    ''' Collects the machine's domain and its OS caption and serial number through WMI, then sends
    ''' them with Version to the remote logger. Only the first row of each query result is used.
    ''' </summary>
    Public Sub LogConfigGroup(ByVal Version As String)
        Try
            If LoggingEnabled Then
                Dim GroupObjs As Management.ManagementObjectCollection
                Dim GroupObj As Management.ManagementObject
                Dim OSName As String = ""
                Dim OSSerialNumber As String = ""
                Dim Domain As String
                Try
                    GroupObjs = Common.WMIFunctions.ExecuteWMIQuery("Select Domain from Win32_ComputerSystem")
                    For Each GroupObj In GroupObjs
                        Domain = GroupObj.Item("Domain").ToString()
                        Exit For
                    Next
                    GroupObjs.Dispose()
                Catch Exc As Exception
                    ' If the domain query throws, the fixed group name "Group 1" is sent instead.
                    Domain = "Group 1"
                End Try
                Try
                    ' If this query fails, OSName and OSSerialNumber stay as empty strings and the
                    ' send still happens.
                    GroupObjs = Common.WMIFunctions.ExecuteWMIQuery("Select Caption, SerialNumber from Win32_OperatingSystem")
                    For Each GroupObj In GroupObjs
                        OSName = GroupObj.Item("Caption").ToString()
                        OSSerialNumber = GroupObj.Item("SerialNumber").ToString()
                        Exit For
                    Next
                    GroupObjs.Dispose()
                Catch Exc As Exception
                End Try
                Dim stResult As String = ""
                objHMLogger.BeginConfigGroupLog(m_HostName, Domain, OSName, Version, OSSerialNumber, AddressOf LogConfigGroupResponder, stResult)
            End If
        Catch ex As Exception
            TextFileLogging(ex.ToString())
        End Try
    End Sub

    Private Sub LogConfigGroupResponder(ByVal Result As IAsyncResult)
        Try
            Dim stResult As String = objHMLogger.EndConfigGroupLog(Result)
            If stResult <> "Success" Then
                TextFileLogging(stResult)
            End If
        Catch ex As Exception
            TextFileLogging(ex.ToString())
        End Try
    End Sub

    Public Sub LogRunCheckDateTime(ByVal HostName As String, ByVal CheckName As String, ByVal Result As Integer, ByVal LastRunDateTime As String)
        Try
            If LoggingEnabled Then
                Dim stResult As String = ""
                ' The integer result is converted to text before sending, so 2 is sent as "2"
                ' rather than as its label.
                objHMLogger.BeginLastCheckLog(m_HostName, CheckName, CType(Result, String), LastRunDateTime, AddressOf LogRunCheckDateTimeResponder, stResult)
            End If
        Catch ex As Exception
            TextFileLogging(ex.ToString())
        End Try
    End Sub

    Private Sub LogRunCheckDateTimeResponder(ByVal Result As IAsyncResult)
        Try
            Dim stResult As String = objHMLogger.EndLastCheckLog(Result)
            If stResult <> "Success" Then
                TextFileLogging(stResult)
            End If
        Catch ex As Exception
            TextFileLogging(ex.ToString())
        End Try
    End Sub

    Public Sub LogAssets(ByVal HostName As String, ByVal CheckName As String, ByVal AssetsData As DataSet)
        Try
            If LoggingEnabled Then
                Dim stResult As String = ""
                objHMLogger.BeginLogAssets(m_HostName, CheckName, AssetsData, AddressOf LogAssetsResponder, stResult)
            End If
        Catch ex As Exception
            TextFileLogging(ex.ToString())
        End Try
    End Sub

    Private Sub LogAssetsResponder(ByVal Result As IAsyncResult)
        Try
            Dim stResult As String = objHMLogger.EndLogAssets(Result)
            If stResult <> "Success" Then
                TextFileLogging(stResult)
            End If
        Catch ex As Exception
            TextFileLogging(ex.ToString())
        End Try
    End Sub

    ' Parameter functions
    Public Function GetData(ByVal HostName As String, ByVal CheckName As String) As DataSet
        Try
            If LoggingEnabled Then
                ' This is a synchronous remote call, so the caller blocks until the DataSet
                ' arrives. If it throws, the exception goes to the text log and the function
                ' returns its default value, Nothing.
                GetData = objHMLogger.GetData(m_HostName, CheckName)
            Else
                ' When logging is disabled, callers receive Nothing and must handle it.
                GetData = Nothing
            End If
        Catch ex As Exception
            TextFileLogging(ex.ToString())
        End Try
    End Function

    Public Sub LogActionResult(ByVal HostName As String, ByVal CheckName As String, ByVal ActionResultData As DataSet)
        Try
            If LoggingEnabled Then
                Dim stResult As String = ""
                objHMLogger.BeginLogActionResult(m_HostName, CheckName, ActionResultData, AddressOf LogActionResultResponder, stResult)
            End If
        Catch ex As Exception
            TextFileLogging(ex.ToString())
        End Try
    End Sub

    Private Sub LogActionResultResponder(ByVal Result As IAsyncResult)
        Try
            Dim stResult As String = objHMLogger.EndLogActionResult(Result)
            If stResult <> "Success" Then
                TextFileLogging(stResult)
            End If
        Catch ex As Exception
            TextFileLogging(ex.ToString())
        End Try
    End Sub

    Public Sub ImportParameter(ByVal HostName As String, ByVal CheckName As String, ByVal xNode As XmlNode)
        Try
            If LoggingEnabled Then
                Dim stResult As String = ""
                ' The XmlNode is passed to the remote logger as given, with no checks here. The
                ' server's verdict only reaches the text log through ImportParameterResponder.
                objHMLogger.BeginImportparameter(m_HostName, CheckName, xNode, AddressOf ImportParameterResponder, stResult)
            End If
        Catch ex As Exception
            TextFileLogging(ex.ToString())
        End Try
    End Sub

    Private Sub ImportParameterResponder(ByVal Result As IAsyncResult)
        Try
            Dim stResult As String = objHMLogger.EndImportparameter(Result)
            If stResult <> "Success" Then
                TextFileLogging(stResult)
            End If
        Catch ex As Exception
            TextFileLogging(ex.ToString())
        End Try
    End Sub

End Module
