' Removes every stored row for a set of host names from the monitoring tables inside one SQL
' transaction, so either all hosts are deleted or none are. The connection string is taken from
' clsDBTransaction. One command is reused for every host, with its text and @HostName parameter
' replaced on each pass, and the method reports success only after Commit.
Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.Data.Sql
Imports System.Web
Imports System.Data.SqlClient
Imports System.Text


Public Class clsDeleteClientData
    ''' <summary>
    ''' Deletes the client related data.
    ''' </summary>
    ''' <param name="arrlstClient">List of clients to be deleted.</param>
    ''' <returns>Boolean.</returns>
    ''' <remarks></remarks>
    Public Function DeleteClients(arrlstClient As ArrayList) As Boolean

        Dim DeleteStatus As Boolean = False

        ' clsDBTransaction is created only to read its connection string; this method manages its
        ' own connection and transaction.
        Dim myDBTransaction As New clsDBTransaction
        Dim connstring As String = myDBTransaction.ConnectionString()
        myDBTransaction = Nothing

        Dim conn As New SqlConnection(connstring)

        Dim tr As SqlTransaction = Nothing
        Dim cmd As New SqlCommand()
        Dim DeleteSQL As New StringBuilder

        Try
            conn.Open()
            tr = conn.BeginTransaction

            ' The command is bound to the transaction before the loop with empty text; the real
            ' batch is assigned for each host below.
            cmd = New SqlCommand(DeleteSQL.ToString, conn)
            cmd.Transaction = tr
            cmd.CommandType = CommandType.Text
            Dim strClient As String

            ' Each element must be a String; any other type throws, which rolls back every delete.
            ' An empty list runs no deletes but still commits and returns True.
            For Each strClient In arrlstClient
                ' Each statement converts HostName to varchar(128) before comparing, so every
                ' table is matched the same way against the one @HostName value.
                DeleteSQL.Append("  Delete From [ConfigGroup] Where Convert(varchar(128),HostName)=@HostName;")
                DeleteSQL.Append("  Delete From [ClientConfig] Where Convert(varchar(128),HostName)=@HostName;")
                DeleteSQL.Append("  Delete From [LastCheckInfo] Where Convert(varchar(128),HostName)=@HostName;")
                DeleteSQL.Append("  Delete From [UtilizationInfo] Where Convert(varchar(128),HostName)=@HostName;")
                DeleteSQL.Append("  Delete From [Hardware] Where Convert(varchar(128),HostName)=@HostName;")
                DeleteSQL.Append("  Delete From [Software] Where Convert(varchar(128),HostName)=@HostName;")
                DeleteSQL.Append("  Delete From [Services] Where Convert(varchar(128),HostName)=@HostName;")
                DeleteSQL.Append("  Delete From [Processes] Where Convert(varchar(128),HostName)=@HostName;")
                DeleteSQL.Append("  Delete From [TroubleTicket] Where Convert(varchar(128),HostName)=@HostName;")
                DeleteSQL.Append("  Delete From [BorderDiary] Where Convert(varchar(128),HostName)=@HostName;")
                DeleteSQL.Append("  Delete From [CheckImap4] Where Convert(varchar(128),HostName)=@HostName;")
                DeleteSQL.Append("  Delete From [CheckMemory] Where Convert(varchar(128),HostName)=@HostName;")
                DeleteSQL.Append("  Delete From [CheckOracle] Where Convert(varchar(128),HostName)=@HostName;")
                DeleteSQL.Append("  Delete From [CheckMalwareProcess] Where Convert(varchar(128),HostName)=@HostName;")
                DeleteSQL.Append("  Delete From [CheckSMTP] Where Convert(varchar(128),HostName)=@HostName;")
                DeleteSQL.Append("  Delete From [CheckMSSQL] Where Convert(varchar(128),HostName)=@HostName;")
                DeleteSQL.Append("  Delete From [CheckDisk] Where Convert(varchar(128),HostName)=@HostName;")
                DeleteSQL.Append("  Delete From [CheckEvent] Where Convert(varchar(128),HostName)=@HostName;")
                DeleteSQL.Append("  Delete From [CheckMySQL] Where Convert(varchar(128),HostName)=@HostName;")
                DeleteSQL.Append("  Delete From [CheckHttp] Where Convert(varchar(128),HostName)=@HostName;")
                DeleteSQL.Append("  Delete From [CheckSQLSec] Where Convert(varchar(128),HostName)=@HostName;")
                DeleteSQL.Append("  Delete From [CheckFTP] Where Convert(varchar(128),HostName)=@HostName;")
                DeleteSQL.Append("  Delete From [CheckServices] Where Convert(varchar(128),HostName)=@HostName;")
                DeleteSQL.Append("  Delete From [CheckPing] Where Convert(varchar(128),HostName)=@HostName;")
                DeleteSQL.Append("  Delete From [CheckNumOfProcesses] Where Convert(varchar(128),HostName)=@HostName;")
                DeleteSQL.Append("  Delete From [CheckNetwork] Where Convert(varchar(128),HostName)=@HostName;")
                DeleteSQL.Append("  Delete From [CheckCPU] Where Convert(varchar(128),HostName)=@HostName;")
                DeleteSQL.Append("  Delete From [CheckFolderChanges] Where Convert(varchar(128),HostName)=@HostName;")
                DeleteSQL.Append("  Delete From [CheckAdminGroup] Where Convert(varchar(128),HostName)=@HostName;")
                DeleteSQL.Append("  Delete From [CheckPOP3] Where Convert(varchar(128),HostName)=@HostName;")
                DeleteSQL.Append("  Delete From [CheckInstalledSW] Where Convert(varchar(128),HostName)=@HostName;")
                DeleteSQL.Append("  Delete From [CheckSchedTasks] Where Convert(varchar(128),HostName)=@HostName;")
                DeleteSQL.Append("  Delete From [CheckNTBackup] Where Convert(varchar(128),HostName)=@HostName;")
                DeleteSQL.Append("  Delete From [CheckPageFaults] Where Convert(varchar(128),HostName)=@HostName;")
                DeleteSQL.Append("  Delete From [CheckPageFaults] Where Convert(varchar(128),HostName)=@HostName;")

                cmd.CommandText = DeleteSQL.ToString()
                ' The same command is reused, so the parameters are cleared to make each batch
                ' carry exactly one @HostName value.
                cmd.Parameters.Clear()
                ' A Nothing entry is bound as an empty string.
                cmd.Parameters.AddWithValue("@HostName", If(strClient, ""))
                cmd.ExecuteNonQuery()
                ' Emptying the builder keeps each batch to the current host's statements; without
                ' it the next host's batch would also repeat the earlier ones.
                DeleteSQL.Remove(0, DeleteSQL.Length)
            Next
            ' Commit runs only after every host's batch has succeeded, which is the only point
            ' where DeleteStatus becomes True.
            tr.Commit()
            DeleteStatus = True
        Catch E As Exception
            ' tr is still Nothing if opening the connection or starting the transaction failed,
            ' and then there is nothing to roll back.
            If Not tr Is Nothing Then
                tr.Rollback()
            End If
        Finally

            ' Cleanup runs on success and failure alike, and the connection is closed last.
            If Not tr Is Nothing Then
                tr.Dispose()
            End If
            If Not cmd Is Nothing Then
                cmd.Dispose()
            End If
            conn.Close()
            conn.Dispose()
        End Try
        Return DeleteStatus
    End Function
End Class
