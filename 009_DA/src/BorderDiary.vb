' Reads, pages, inserts, updates and deletes rows of the BorderDiary table by building SQL text
' and handing it to clsDBTransaction. Each public member forwards to a private DA_ function that
' builds the statement and runs it. Every value placed in the SQL first passes through a helper:
' SqlText doubles quotes, SqlNumber forces a whole number, and SqlSortColumn and SqlSortOrder
' accept only known column names and directions. The paged query returns two result sets: one page
' of rows and the total row count.
Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.Data.SqlClient

Public Class BorderDiary

    Public Shared Function SelectAll() As DataSet
        SelectAll = DA_SelectAll()
    End Function

    Private Shared Function DA_SelectAll() As DataSet
        Dim strSQL As String = ""
        Dim result As DataSet
        ' All rows for every host, newest first, returned in a DataSet table named "Table".
        strSQL = " Select [ID], [InsertDate], [HostName], [Note], [User] " & _
                 "From BorderDiary Order by [InsertDate] Desc"
        result = Nothing
        Dim objData As New clsDBTransaction
        result = objData.GetData(strSQL, "Table")
        DA_SelectAll = result
    End Function

    Public Shared Function SelectAllByHostName(ByVal HostName As String, ByVal SortColumn As String, ByVal SortOrder As String, ByVal CurrentPage As Integer, ByVal PageSize As Integer) As DataSet
        SelectAllByHostName = DA_SelectAllByHostName(HostName, SortColumn, SortOrder, CurrentPage, PageSize)
    End Function

    ''' <summary>
    ''' Builds one page of a single host's rows by excluding the IDs of all earlier pages, then adds
    ''' a second statement that returns the total count.
    ''' </summary>
    Private Shared Function DA_SelectAllByHostName(ByVal HostName As String, ByVal SortColumn As String, ByVal SortOrder As String, ByVal CurrentPage As Integer, ByVal PageSize As Integer) As DataSet
        Dim objData As New clsDBTransaction
        Dim strSQL, cmd As String
        Dim pkcol As String = ""
        Dim sortcmd As String
        Dim seccol As String
        Dim topN As Integer
        Dim totalRows As Integer

        sortcmd = ""
        seccol = ""
        cmd = ""
        Dim condition As String = ""
        ' In VB a Nothing string equals "", so a missing sort column also falls back to
        ' InsertDate.
        If SortColumn = "" Then SortColumn = " InsertDate "
        ' SqlSortOrder can return "", which leaves SQL Server's default ascending order.
        sortcmd &= SqlSortColumn(SortColumn) & SqlSortOrder(SortOrder)
        cmd &= " Select [ID], [InsertDate], [HostName], [Note], [User] From BorderDiary "
        condition &= " WHERE HostName='" & SqlText(HostName) & "' "

        pkcol = " ID "

        ' Rows to skip, which makes CurrentPage zero-based: page 0 gives Top 0 and skips nothing;
        ' page 2 with size 10 skips 20 rows and returns rows 21–30.
        topN = CurrentPage * PageSize
        ' The count runs as its own query first, and its number is placed as a literal in the
        ' paged batch.
        totalRows = objData.GetCount("Select Count(*) From (" + cmd + condition + ") As BorderDiary")
        strSQL = "Select Top " & PageSize & " [ID], [InsertDate], [HostName], [Note], [User], " & pkcol & " as UniqueColumns From (" + cmd + condition + ") As BorderDiary"
        ' The inner subquery must use the same sort as the outer one, or the skipped IDs would not
        ' be the rows of the earlier pages.
        strSQL = strSQL & " Where " & pkcol & " not In ( Select Top " & topN & pkcol & "From (" + cmd + condition + ") As Tmp Order By " & sortcmd & ") Order By " & sortcmd
        ' Second result set: a single-row table whose TotalRecords column lets the caller work out
        ' the page count.
        strSQL = strSQL & " ; " & vbTab & "Select " & totalRows & " as TotalRecords "


        Dim result As DataSet
        result = objData.GetData(strSQL, "BorderDiary")
        DA_SelectAllByHostName = result
    End Function

    Public Shared Sub Insert(ByVal InsertDate As DateTime, ByVal HostName As String, ByVal Notes As String, ByVal User As String)
        DA_Insert(InsertDate, HostName, Notes, User)
    End Sub

    Private Shared Function DA_Insert(ByVal InsertDate As DateTime, ByVal HostName As String, ByVal Notes As String, ByVal User As String) As Boolean
        Dim strSQL As String = ""
        ' Quotes in the note are removed, not escaped, so a stored note never contains an
        ' apostrophe.
        Notes = Notes.Replace("'", "")
        ' The stored InsertDate comes from the database server's GetDate().
        strSQL = " Insert Into BorderDiary([InsertDate], [HostName], [Note], [User]) " + _
                 "Values(GetDate(),'" & SqlText(HostName) & "','" & Notes & "','" & SqlText(User) & "')"

        Dim objData As New clsDBTransaction
        objData.ExecuteNonQuery(strSQL)
        DA_Insert = True

    End Function

    Public Shared Sub Update(ByVal ID As String, ByVal InsertDate As DateTime, ByVal HostName As String, ByVal Notes As String, ByVal User As String)
        DA_Update(ID, InsertDate, HostName, Notes, User)
    End Sub

    Private Shared Function DA_Update(ByVal ID As String, ByVal InsertDate As DateTime, ByVal HostName As String, ByVal Notes As String, ByVal User As String) As Boolean
        Dim strSQL As String = ""
        Notes = Notes.Replace("'", "")
        ' The row must match both ID and HostName, so an ID that belongs to another host updates
        ' no row.
        strSQL = " Update BorderDiary Set [HostName]='" & SqlText(HostName) & "',[Note]='" & Notes & "', [User]='" & SqlText(User) & "' Where [ID]=" & SqlNumber(ID) & " And [HostName]='" & SqlText(HostName) & "' "

        Dim objData As New clsDBTransaction
        objData.ExecuteNonQuery(strSQL)
        DA_Update = True
    End Function

    Public Shared Sub Delete(ByVal ID As String)
        DA_Delete(ID)
    End Sub

    Private Shared Function DA_Delete(ByVal ID As String) As Boolean
        Dim strSQL As String = ""
        strSQL = " Delete From BorderDiary Where [ID]=" & SqlNumber(ID)

        Dim objData As New clsDBTransaction
        objData.ExecuteNonQuery(strSQL)
        DA_Delete = True
    End Function

    Private Shared Function SqlText(ByVal Value As String) As String
        If Value Is Nothing Then Return ""
        Return Value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' TryParse leaves 0 on failure, so "12a" or Nothing becomes "0" and the statement targets ID
    ''' 0.
    ''' </summary>
    Private Shared Function SqlNumber(ByVal Value As String) As String
        Dim Number As Long = 0
        Long.TryParse(Value, Number)
        Return Number.ToString
    End Function

    ''' <summary>
    ''' Accepts only the five listed columns, compared without regard to case and with brackets and
    ''' spaces trimmed; "[note]" gives " [Note] ", and any other name falls back to InsertDate.
    ''' </summary>
    Private Shared Function SqlSortColumn(ByVal Value As String) As String
        Dim name As String = Value.Trim().Trim("["c, "]"c).Trim()
        For Each col As String In New String() {"ID", "InsertDate", "HostName", "Note", "User"}
            If String.Compare(col, name, True) = 0 Then Return " [" & col & "] "
        Next
        Return " InsertDate "
    End Function

    ''' <summary>
    ''' Only ASC or DESC, in any case, pass through; any other value gives "".
    ''' </summary>
    Private Shared Function SqlSortOrder(ByVal Value As String) As String
        If Value Is Nothing Then Return ""
        Dim dir As String = Value.Trim().ToUpper()
        If dir = "ASC" OrElse dir = "DESC" Then Return " " & dir
        Return ""
    End Function

End Class
