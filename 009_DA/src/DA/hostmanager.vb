' Supplies SQL Server data access for trouble tickets and additional assets, plus a routine that
' creates the database. Ticket and asset methods build SQL text by concatenation, doubling single
' quotes in string values and passing IDs through Val, then hand it to clsDBTransaction to execute
' or to fill a DataSet. Paged queries take the Top page-size rows whose ID is not among the first
' page-times-size IDs in the same order, then add a result set holding the total count.
' clsDatabaseSetup needs its server, database and user properties set before CreateDatabase, which
' creates the database when USE fails and then runs a bundled script batch by batch.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.HttpContext
Imports System.IO
Namespace DA
''' <summary>
''' Stateless shared methods over the TroubleTicket table; each call opens its own clsDBTransaction,
''' and status is stored as 0, 1 or 2, shown as Open, InCourse and Finished by SelectTroubleTicket.
''' </summary>
Public Class clsTroubleTicket

    Public Shared Function Insert(ByVal myTroubleTicket As TroubleTicket) As Long
        Dim result As Long

        ' DateStart comes from the server clock and DateFinish starts as NULL; HostName and Notes
        ' have quotes doubled, so O'Neil becomes O''Neil, and the status enum is written as its
        ' integer into the Status column.
        Dim mySQL As String = "Insert Into TroubleTicket([HostName],[DateStart],[Note],[Status],[DateFinish])" & _
                        " Values('" & Replace(myTroubleTicket.HostName, "'", "''") & "',GetDate(),'" & Replace(myTroubleTicket.Notes, "'", "''") & "','" & CInt(myTroubleTicket.TicketStatus) & "',NULL)"
        Dim myConnection As New clsDBTransaction()
        ' Returns whatever clsDBTransaction.ExecuteNonQuery reports, unchanged.
        result = myConnection.ExecuteNonQuery(mySQL)
        Return result
    End Function

    Public Shared Function Update(ByVal myTroubleTicket As TroubleTicket) As Long
        ' DateFinish is stamped with server time only when the new status is Finished; any other
        ' status writes NULL, so reopening a finished ticket clears its finish date.
        Dim statusDateFinished As String = " NULL "
        If myTroubleTicket.TicketStatus = TroubleTicket.Status.Finished Then
            statusDateFinished = " GetDate() "
        End If

        ' The row must match both ID and HostName; if the host on the object differs from the
        ' stored one, nothing is updated.
        Dim mySQL As String = " Update TroubleTicket Set" & _
                              " [Status]=" & CInt(myTroubleTicket.TicketStatus) & ", [DateFinish]=" & statusDateFinished & ", [Note]='" & Replace(myTroubleTicket.Notes, "'", "''") & _
                              "' Where [HostName]='" & Replace(myTroubleTicket.HostName, "'", "''") & "' And [ID]=" & myTroubleTicket.ID

        Dim myConnection As New clsDBTransaction
        Dim result As Long = myConnection.ExecuteNonQuery(mySQL)
        Return result
    End Function

    Public Shared Function SelectAll() As DataTable

        Dim mySQL As String = "Select [ID],[HostName],[DateStart],[Note],[Status],[DateFinish] From TroubleTicket"
        Dim myConnection As New clsDBTransaction()
        Dim myDataSet As DataSet = myConnection.GetData(mySQL, "Table")
        ' GetData may give back Nothing, and then callers get Nothing rather than an empty table.
        If Not myDataSet Is Nothing Then
            Return myDataSet.Tables(0)
        End If
        Return Nothing
    End Function


    Public Shared Function GetCountByHost() As DataTable
        ' Groups by host and uses correlated subqueries to count that host's tickets per status
        ' code, giving rows such as HostName, Open 3, InCourse 1, Finished 5; hosts with no
        ' tickets never appear.
        Dim mySQL As String = " Select HostName, (select Count(ID) from TroubleTicket a where a.[Status] = 0 and a.[HostName] = tt.[HostName]) as [Open]," & _
                              " (select Count(ID) from TroubleTicket a where a.[Status] = 1 and a.[HostName] = tt.[HostName]) as [InCourse]," & _
                              " (select Count(ID) from TroubleTicket a where a.[Status] = 2 and a.[HostName] = tt.[HostName]) as [Finished] " & _
                              " From TroubleTicket tt Group By HostName "
        Dim myConnection As New clsDBTransaction()
        Dim myDataSet As DataSet = myConnection.GetData(mySQL, "Table")
        If Not myDataSet Is Nothing Then
            Return myDataSet.Tables(0)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns a DataSet with two tables: the requested zero-based page of tickets, filtered by
    ''' host and status, and a one-row table holding TotalRecords for the pager.
    ''' </summary>
    Public Shared Function SelectTroubleTickets(ByVal HostName As String, _
                                                ByVal Status As String, Optional ByVal SortColumn As String = "", _
                                                Optional ByVal SortOrder As String = "", Optional ByVal CurrentPage As Int16 = 0, _
                                                Optional ByVal Pagesize As Int16 = 10) As DataSet


        Dim TotalRecords As Integer
        Dim StartRowIndex As Integer
        Dim mySQL As String
        Dim DB As New clsDBTransaction()
        Dim SortCommand As String = ""
        Dim RowNumberQuery As String = ""
        Dim UniqueID As String = ""
        Dim sortExpression As String = ""
        Dim WhereClause As String = ""
        ' Maps status names to their stored codes; Status is a String, so it becomes "0", "1" or
        ' "2", and any other text is left as it is for Val below.
        Select Case Status
            Case "Open"
                Status = 0
            Case "InCourse"
                Status = 1
            Case "Finished"
                Status = 2
        End Select

        If SortColumn = "" Then
            SortColumn = " DateStart "
        End If
        ' Column and order are joined and checked against the listed columns; "hostname" with
        ' "desc" yields " [HostName] DESC ", while an unknown column or extra words yield Nothing
        ' and the DateStart fallback.
        sortExpression = BuildSortExpression(SortColumn & " " & SortOrder, _
                                             New String() {"ID", "HostName", "DateStart", "Note", "Status", "DateFinish"})
        If sortExpression Is Nothing Then
            sortExpression = " DateStart "
        End If

        RowNumberQuery = " Select [ID],[HostName],[DateStart],[Note],[Status],[DateFinish] From TroubleTicket "

        '=========== That are all Form where clauses ============
        If (HostName <> "") And (Status <> "") Then
            ' An empty HostName or Status means no filter on that field; when both are given the
            ' two filters are combined with And.
            WhereClause = " WHERE HostName='" & Replace(HostName.ToString, "'", "''") & "' And Status=" & Val(Status)
        ElseIf (HostName <> "") And Status = "" Then
            WhereClause = " WHERE HostName='" & Replace(HostName.ToString, "'", "''") & "' "
        ElseIf HostName = "" And (Status <> "") Then
            WhereClause = " WHERE Status=" & Val(Status)
        ElseIf HostName = "" And Status = "" Then
            WhereClause = ""
        End If

        UniqueID = " ID "
        ' Zero-based page arithmetic: page 2 with size 10 gives 20, the number of leading rows to
        ' skip.
        StartRowIndex = CurrentPage * Pagesize
        ' Counts the filtered rows on their own so the total is independent of the page being
        ' fetched.
        TotalRecords = DB.GetCount("Select Count(*) From (" & _
                                    RowNumberQuery + WhereClause & ") As TroubleTickets")

        ' The outer query takes Pagesize rows and repeats ID as UniqueColumns.
        mySQL = "Select Top " & Pagesize & " [ID],[HostName],[DateStart],[Note],[Status],[DateFinish], " & _
                    UniqueID & " as UniqueColumns From (" & _
                    RowNumberQuery & _
                    WhereClause & ") As TroubleTickets"

        ' Skips rows by excluding the first StartRowIndex IDs under the same sort; on page 0 the
        ' inner Top 0 is empty, so NOT IN excludes nothing. Both ORDER BY clauses must use the
        ' same expression or pages would overlap.
        mySQL = mySQL & " Where " & UniqueID & " not In ( Select Top " & StartRowIndex & _
                UniqueID & " From (" & RowNumberQuery & _
                WhereClause & ") As Tmp Order By " + sortExpression + ")" & _
                " Order By " + sortExpression
        ' Appends a second statement so GetData returns the total as its own table.
        mySQL = mySQL & " ; " & vbTab & "Select " & TotalRecords & " as TotalRecords "

        Dim myDataSet As DataSet = DB.GetData(mySQL, "TroubleTicket")
        Return myDataSet

    End Function

    ''' <summary>
    ''' Accepts one or two words separated by spaces or tabs: a column, optionally in brackets,
    ''' matched case-insensitively against allowedColumns, then an optional ASC or DESC. The result
    ''' uses the allowed list's spelling, bracketed and padded with spaces, so "[id] asc" becomes "
    ''' [ID] ASC ". Empty input, three or more words, an unlisted column or any other direction word
    ''' returns Nothing.
    ''' </summary>
    Private Shared Function BuildSortExpression(ByVal expression As String, ByVal allowedColumns As String()) As String
        Dim parts As String() = expression.Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
        If parts.Length = 0 OrElse parts.Length > 2 Then
            Return Nothing
        End If
        Dim column As String = parts(0).Trim("["c, "]"c)
        Dim matched As String = Nothing
        For Each allowed As String In allowedColumns
            If String.Compare(allowed, column, True) = 0 Then
                matched = allowed
                Exit For
            End If
        Next
        If matched Is Nothing Then
            Return Nothing
        End If
        Dim result As String = " [" & matched & "]"
        ' A lone column carries no direction, so SQL Server sorts it ascending.
        If parts.Length = 2 Then
            Select Case parts(1).ToUpper()
                Case "ASC", "DESC"
                    result &= " " & parts(1).ToUpper()
                Case Else
                    Return Nothing
            End Select
        End If
        Return result & " "
    End Function

    Public Shared Function SelectTroubleTicket(ByVal ID As String, ByVal HostName As String) As DataTable
        ' Status codes are turned into names and the date columns renamed for display; a ticket is
        ' found only if both ID and HostName match.
        Dim mySQL As String = " Select [ID],[HostName],[DateStart] As [Start Date],[Note]," & _
                              "(Case [Status] When 0 Then 'Open' When 1 Then 'InCourse' When 2 Then 'Finished' End) As Status, " & _
                              "[DateFinish] As [Finish Date] From TroubleTicket " & _
                              " Where [ID]=" & Val(ID) & " And [HostName]='" & Replace(HostName, "'", "''") & "'"

        Dim myConnection As New clsDBTransaction()
        Dim myDataSet As DataSet = myConnection.GetData(mySQL, "Table")
        If Not myDataSet Is Nothing Then
            Return myDataSet.Tables(0)
        End If
        Return Nothing
    End Function
End Class
End Namespace
''' <summary>
''' Holds connection settings and runs database creation; SQL errors during creation and any error
''' while running the script are reported through ErrorMessage and a False result.
''' </summary>
Public Class clsDatabaseSetup
    Private m_ServerName As String
    Private m_DatabaseName As String
    Private m_UseIntegratedSecurity As Boolean
    Private m_DBUserName As String
    ''' <summary>
    ''' Substituted into the connection string only when integrated security is off.
    ''' </summary>
    Private m_DBPassword As String
    ''' <summary>
    ''' Cleared at the start of CreateDatabase and set by whichever step fails.
    ''' </summary>
    Private m_ErrorMessage As String

    Property ServerName() As String
        Get
            Return m_ServerName
        End Get
        Set(ByVal Value As String)
            m_ServerName = Value
        End Set
    End Property

    Property DatabaseName() As String
        Get
            Return m_DatabaseName
        End Get
        Set(ByVal Value As String)
            m_DatabaseName = Value
        End Set
    End Property

    Property DBUserName() As String
        Get
            Return m_DBUserName
        End Get
        Set(ByVal Value As String)
            m_DBUserName = Value
        End Set
    End Property

    Property DBPassword() As String
        Get
            Return m_DBPassword
        End Get
        Set(ByVal Value As String)
            m_DBPassword = Value
        End Set
    End Property


    Property ErrorMessage() As String
        Get
            Return m_ErrorMessage
        End Get
        Set(ByVal Value As String)
            m_ErrorMessage = Value
        End Set
    End Property

    Property UseIntegratedSecurity() As Boolean
        Get
            Return m_UseIntegratedSecurity
        End Get
        Set(ByVal Value As Boolean)
            m_UseIntegratedSecurity = Value
        End Set
    End Property

    ''' <summary>
    ''' Order matters: the database must exist before the script runs, because the script connection
    ''' switches to m_DatabaseName. A missing server, database or user name throws, and the user
    ''' name is required even with integrated security.
    ''' </summary>
    Public Function CreateDatabase() As Boolean
        If m_ServerName = "" Then
            Throw New ApplicationException("You must have to specify server name")
        End If

        If m_DatabaseName = "" Then
            Throw New ApplicationException("You must have to specify Database Name")
        End If

        If m_DBUserName = "" Then
            Throw New ApplicationException("You must have to specify Database User Name")
        End If
        ' Reset so a message left by an earlier call is not mistaken for this one's.
        m_ErrorMessage = ""

        ' When creation fails the function ends without a Return and so yields False, with
        ' ErrorMessage already set.
        If runCreateDB() Then
            Return ExecuteScript()
        End If

    End Function

    ''' <summary>
    ''' Connects without a database, creates the named database only when USE on it fails, and
    ''' returns True if it already existed or was just created.
    ''' </summary>
    Private Function runCreateDB() As Boolean
        Dim MSSQLConn As New SqlClient.SqlConnection()
        Try
            MSSQLConn.ConnectionString = ConnectionString()
            MSSQLConn.Open()
            'if database is not exist, I'll create it
            If CheckDBExistance(MSSQLConn) = False Then
                ' CheckDBExistance closes the connection when the database exists; when it does
                ' not, the still-open connection is reused for CREATE DATABASE.
                If CreateDB(MSSQLConn, m_DatabaseName) = False Then
                    MSSQLConn.Close()
                    Return (False) 'faulse
                End If
            End If
            Return (True)
        Catch ex As SqlClient.SqlException
            m_ErrorMessage = ex.Message
            Return (False) 'faulse
        Finally
            ' Finally closes the connection on every path, including the early return.
            MSSQLConn.Close()
        End Try

    End Function
    ''' <summary>
    ''' Reads App_Data/hmscript.sql from the web application and sends it in batches: a line
    ''' beginning with GO ends the current batch, which is executed, and is itself not sent. Lines
    ''' CREATE TABLE…, GO, INSERT… give two batches, the last sent after the loop. Without an HTTP
    ''' context the load fails and ErrorMessage says the script could not be loaded.
    ''' </summary>
    Private Function ExecuteScript() As Boolean
        'Run the Script
        Dim sr As StreamReader = Nothing
        Try
            sr = New StreamReader(HttpContext.Current.Server.MapPath("~/App_Data/hmscript.sql"))
        Catch ex As Exception
            m_ErrorMessage = " can not load the script"
            If Not sr Is Nothing Then sr.Dispose()
            Return (False)
        End Try

        Dim ScriptStr As String = ""
        Dim ReadLine As String = ""

        Dim MSSQLConn As New SqlClient.SqlConnection()
        MSSQLConn.ConnectionString = ConnectionString()
        Dim cmd As New SqlCommand
        cmd.Connection() = MSSQLConn
        Try
            cmd.Connection.Open()
            ' Batches run in the target database, not the login's default one.
            cmd.Connection.ChangeDatabase(m_DatabaseName)
            While Not sr.EndOfStream
                ReadLine = sr.ReadLine()
                ' InStr returns 1 only when the upper-cased line starts with GO; GO later in a
                ' line stays part of the batch.
                If InStr(UCase(ReadLine), UCase("GO")) = 1 Then
                    cmd.CommandText = ScriptStr
                    cmd.ExecuteNonQuery()
                    ScriptStr = ""
                Else
                    ScriptStr &= ReadLine & vbCrLf
                End If
            End While
            ' Text after the last GO line still runs.
            If Len(ScriptStr) > 0 Then
                cmd.CommandText = ScriptStr
                cmd.ExecuteNonQuery()
            End If
            Return (True)
        Catch ex As Exception
            Try
                ' Attempts a rollback in case the failed batch left a transaction open; errors
                ' from this attempt are swallowed so the original message is kept.
                cmd.CommandText = " ROLLBACK TRANSACTION "
                cmd.ExecuteNonQuery()
            Catch exRollBack As Exception
            End Try
            m_ErrorMessage = " Script run fail " & vbCrLf & ex.Message
            Return (False)
        Finally
            cmd.Dispose()
            sr.Close()
            MSSQLConn.Close()
        End Try
    End Function

    ''' <summary>
    ''' Builds either a Windows-authentication or a SQL-login connection string with no initial
    ''' catalog; placeholders take the property values, so server X gives Data Source=X;Integrated
    ''' Security=SSPI.
    ''' </summary>
    Private Function ConnectionString() As String
        Dim ConnStr As String
        If m_UseIntegratedSecurity Then
            ConnStr = "Data Source=%sqlservername%;Integrated Security=SSPI"
        ElseIf Not m_UseIntegratedSecurity Then
            ConnStr = "Data Source=%sqlservername%;User Id=%user%;Password=%password%"
        Else
            Throw New ApplicationException("Authentication type is invalid")
        End If

        ConnStr = Replace(ConnStr, "%sqlservername%", m_ServerName)
        ConnStr = Replace(ConnStr, "%user%", m_DBUserName)
        ConnStr = Replace(ConnStr, "%password%", m_DBPassword)
        Return ConnStr
    End Function

    ''' <summary>
    ''' Treats a successful USE of the database as proof that it exists and any exception as
    ''' absence; closing brackets in the name are doubled so it stays inside the [ ] quoting.
    ''' </summary>
    Private Function CheckDBExistance(ByVal MSSQLConn As SqlClient.SqlConnection) As Boolean
        Dim cmd As New SqlClient.SqlCommand()
        Try
            Dim dbTest = "USE [" & Replace(m_DatabaseName, "]", "]]") & "]"
            cmd.Connection = MSSQLConn
            cmd.CommandText = dbTest
            If cmd.ExecuteNonQuery <> 1 Then
            End If
            MSSQLConn.Close()
            Return (True)
        Catch ex As Exception
            Return (False)
        End Try
    End Function

    Private Function CreateDB(ByVal MSSQLConn As SqlClient.SqlConnection, ByVal database_name As String) As Boolean
        ' The name is bracket-escaped the same way; a SqlException sets ErrorMessage and returns
        ' False.
        Dim dbTest = "CREATE DATABASE [" & Replace(database_name, "]", "]]") & "]"
        Dim cmd As New SqlClient.SqlCommand(dbTest, MSSQLConn)
        Try
            cmd.ExecuteNonQuery()
            Return (True)

        Catch ex As SqlClient.SqlException
            m_ErrorMessage = "Create Database fail" & vbCrLf & ex.Message
            Return (False)
        End Try
    End Function

End Class
''' <summary>
''' Pairs an editable asset record with its persistence: instance Insert, Update and Delete use the
''' fields, while shared methods query or flag rows by ID.
''' </summary>
Public Class clsAdditionalAssets
    Private m_Name As String
    Private m_Category As String
    Private m_Producer As String
    Private m_Location As String
    Private m_Notes As String
    Private m_IsRemoved As Boolean
    ''' <summary>
    ''' Kept as text and turned into a number with Val when used in SQL; empty means no stored row,
    ''' so Update and Delete return False.
    ''' </summary>
    Private m_ID As String

    Property Name() As String
        Get
            Return m_Name
        End Get
        Set(ByVal Value As String)
            m_Name = Value
        End Set
    End Property

    Property Category() As String
        Get
            Return m_Category
        End Get
        Set(ByVal Value As String)
            m_Category = Value
        End Set
    End Property

    Property Producer() As String
        Get
            Return m_Producer
        End Get
        Set(ByVal Value As String)
            m_Producer = Value
        End Set
    End Property

    Property Location() As String
        Get
            Return m_Location
        End Get
        Set(ByVal Value As String)
            m_Location = Value
        End Set
    End Property
    Property Notes() As String
        Get
            Return m_Notes
        End Get
        Set(ByVal Value As String)
            m_Notes = Value
        End Set
    End Property
    Property IsRemoved() As Boolean
        Get
            Return m_IsRemoved
        End Get
        Set(ByVal Value As Boolean)
            m_IsRemoved = Value
        End Set
    End Property
    Property ID() As String
        Get
            Return m_ID
        End Get
        Set(ByVal Value As String)
            m_ID = Value
        End Set
    End Property

    ''' <summary>
    ''' Builds a tree with a fixed root and a New Additional Asset node, then one child per category
    ''' labelled with its count, so category Printer with 3 rows gives text Printer(3) and value
    ''' Printer.
    ''' </summary>
    Public Function NavigationMenu() As Telerik.WebControls.RadTreeNode
        Dim rootNode As New Telerik.WebControls.RadTreeNode
        With rootNode
            .Text = "Additional Assets"
            .Value = "AdditionalAssets"
            .ImageUrl = "xpAdmin.gif"
        End With

        Dim newAdditionalAssets As New Telerik.WebControls.RadTreeNode
        With newAdditionalAssets
            .Text = "New Additional Asset"
            .Value = "NewAdditionalAssets"
            .ImageUrl = "blue.gif"
        End With
        ' The New node is added first, ahead of any category nodes.
        rootNode.Nodes.Add(newAdditionalAssets)

        Dim AdditonalAssetCategory As DataTable = GetAdditionalAssetsWithCategoryCount()
        If Not AdditonalAssetCategory Is Nothing AndAlso AdditonalAssetCategory.Rows.Count > 0 Then
            Dim categoryNode As New Telerik.WebControls.RadTreeNode
            For Each myRow As DataRow In AdditonalAssetCategory.Rows
                categoryNode = New Telerik.WebControls.RadTreeNode
                With categoryNode
                    ' CategotyCount must match the alias used in
                    ' GetAdditionalAssetsWithCategoryCount.
                    .Text = myRow("Category").ToString & "(" & myRow("CategotyCount") & ")"
                    .Value = myRow("Category").ToString
                    .ImageUrl = "blue.gif"
                End With
                rootNode.Nodes.Add(categoryNode)
            Next
        End If
        Return rootNode
    End Function

    ''' <summary>
    ''' Returns Nothing rather than an empty table when there are no assets, so the menu then gets
    ''' no category nodes.
    ''' </summary>
    Private Function GetAdditionalAssetsWithCategoryCount() As DataTable
        Dim DB As New clsDBTransaction()
        Dim mySQL As String = " Select Category, Count(Name) As CategotyCount From AdditionalAssets Group By Category "
        Dim myDataSet As DataSet = DB.GetData(mySQL, "AdditionalAssets")
        If Not myDataSet Is Nothing AndAlso myDataSet.Tables(0).Rows.Count > 0 Then
            Return myDataSet.Tables(0)
        End If
        Return Nothing
    End Function
    Public Shared Function SelectAll(ByVal Name As String, ByVal Category As String, ByVal SortColumn As String, ByVal SortOrder As String, ByVal CurrentPage As Integer, ByVal PageSize As Integer) As DataSet
        'calling the DataAccess Method
        Return DA_SelectAllAdditionalAssets(Name, Category, SortColumn, SortOrder, CurrentPage, PageSize)
    End Function

    ''' <summary>
    ''' Category "ALL" returns every row unpaged in a single table, without the TotalRecords table;
    ''' otherwise an empty Name or Category means no filter on that field, and results are paged
    ''' like SelectTroubleTickets.
    ''' </summary>
    Private Shared Function DA_SelectAllAdditionalAssets(ByVal Name As String, ByVal Category As String, ByVal SortColumn As String, ByVal SortOrder As String, ByVal CurrentPage As Integer, ByVal PageSize As Integer) As DataSet
        Dim TotalRecords As Integer
        Dim StartRowIndex As Integer
        Dim mySQL As String
        Dim DB As New clsDBTransaction()
        Dim SortCommand As String = ""
        Dim RowNumberQuery As String = ""
        Dim UniqueID As String = ""
        Dim sortExpression As String = ""
        Dim sortDirection As String = ""
        Dim WhereClause As String = ""

        If SortColumn = "" Then
            SortColumn = " Name"
        End If

        ' Direction comes only from SortOrder and only when it is exactly DESC in upper case;
        ' anything else sorts ascending.
        If SortOrder = "DESC" Then
            sortDirection = " Desc "
        End If

        ' Only the column is validated here; the direction is appended afterwards.
        sortExpression = BuildSortExpression(SortColumn, _
                                             New String() {"ID", "Name", "Category", "Producer", "Location", "Notes", "InsertDate", "IsRemoved", "RemovedDate"})
        If sortExpression Is Nothing Then
            sortExpression = " Name"
        End If
        sortExpression = sortExpression & sortDirection

        RowNumberQuery = " Select ID,Name,Category,Producer,Location,Notes,InsertDate,IsRemoved,RemovedDate From AdditionalAssets "

        If Category <> "ALL" Then

            If (Name <> "") And (Category <> "") Then
                WhereClause = " WHERE Name='" & Replace(Name, "'", "''") & "' And Category='" & Replace(Category, "'", "''") & "'"
            ElseIf Name = "" And (Category <> "") Then
                WhereClause = " WHERE Category='" + Replace(Category, "'", "''") + "'"
            ElseIf Name <> "" And Category = "" Then
                WhereClause = " WHERE Name='" & Replace(Name, "'", "''") & "'"
            End If

            UniqueID = " ID "
            ' Zero-based: page 0 skips nothing, page 3 of size 20 skips 60 IDs.
            StartRowIndex = CurrentPage * PageSize
            TotalRecords = DB.GetCount("Select Count(*) From (" & _
                                        RowNumberQuery + WhereClause & ") As AdditionalAssets")

            mySQL = "Select Top " & PageSize & " ID, Name, Category, Producer, Location, Notes, InsertDate, IsRemoved, RemovedDate, " & _
                        UniqueID & " as UniqueColumns From (" & _
                        RowNumberQuery & _
                        WhereClause & ") As AdditionalAssets"

            ' Same NOT IN paging as the ticket query; the inner and outer ORDER BY share
            ' sortExpression.
            mySQL = mySQL & " Where " & UniqueID & " not In ( Select Top " & StartRowIndex & _
                    UniqueID & "From (" & RowNumberQuery & _
                    WhereClause & ") As Tmp Order By " + sortExpression + ")" & _
                    " Order By " + sortExpression
            mySQL = mySQL & " ; " & vbTab & "Select " & TotalRecords & " as TotalRecords "

            Dim myDataSet As DataSet = DB.GetData(mySQL, "AdditionalAssets")
            Return myDataSet
        Else
            'Select all Rows from the table
            Dim myDataSet As DataSet = DB.GetData(RowNumberQuery, "AdditionalAssets")
            Return myDataSet
        End If
    End Function

    ''' <summary>
    ''' Same rules as the sort check in clsTroubleTicket; here the caller passes only the column,
    ''' but a trailing ASC or DESC in SortColumn is still accepted.
    ''' </summary>
    Private Shared Function BuildSortExpression(ByVal expression As String, ByVal allowedColumns As String()) As String
        Dim parts As String() = expression.Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
        If parts.Length = 0 OrElse parts.Length > 2 Then
            Return Nothing
        End If
        Dim column As String = parts(0).Trim("["c, "]"c)
        Dim matched As String = Nothing
        For Each allowed As String In allowedColumns
            If String.Compare(allowed, column, True) = 0 Then
                matched = allowed
                Exit For
            End If
        Next
        If matched Is Nothing Then
            Return Nothing
        End If
        Dim result As String = " [" & matched & "]"
        If parts.Length = 2 Then
            Select Case parts(1).ToUpper()
                Case "ASC", "DESC"
                    result &= " " & parts(1).ToUpper()
                Case Else
                    Return Nothing
            End Select
        End If
        Return result & " "
    End Function
    Public Function Insert() As Boolean
        Return DA_InsertAdditionalAssets(m_Name, m_Category, m_Producer, _
                                         m_Location, m_Notes, m_IsRemoved)
    End Function

    Private Function DA_InsertAdditionalAssets(ByVal Name As String, ByVal Category As String, ByVal Producer As String, ByVal Location As String, ByVal Notes As String, ByVal IsRecoved As Boolean) As Boolean
        Dim mySQL As String = ""

        ' New rows always start with IsRemoved 0, an InsertDate from the server and a NULL
        ' RemovedDate, whatever m_IsRemoved holds.
        mySQL = "Insert Into AdditionalAssets([Name],[Category],[Producer],[Location],[Notes],[InsertDate],[IsRemoved],[RemovedDate]) " & _
                " Values('" & Replace(Name, "'", "''") & "','" & Replace(Category, "'", "''") & "','" & Replace(Producer, "'", "''") & "','" & Replace(Location, "'", "''") & "','" & Replace(Notes, "'", "''") & "',Getdate(), 0, NULL )"
        Dim myConnection As New clsDBTransaction()
        myConnection.ExecuteNonQuery(mySQL)
        ' Returns True without looking at what ExecuteNonQuery reports.
        Return True

    End Function

    Public Function Update() As Boolean
        If m_ID = "" Then
            Return (False)
        End If
        ' IsRemoved is sent as 1 or 0; this update leaves RemovedDate alone, which
        ' ChangeIsRemovedStatus maintains.
        Return DA_UpdateAdditionalAssets(m_ID, m_Name, m_Category, m_Producer, _
                                         m_Location, m_Notes, IIf(m_IsRemoved, 1, 0))

    End Function
    Private Function DA_UpdateAdditionalAssets(ByVal ID As String, ByVal Name As String, ByVal Category As String, ByVal Producer As String, ByVal Location As String, ByVal Notes As String, ByVal IsRemoved As Int16) As Boolean
        Dim mySQL As String = ""
        ' Overwrites every editable column of the row with this ID; Val turns text such as 42 into
        ' 42 and non-numeric text into 0.
        mySQL = "Update AdditionalAssets Set" & _
                " [Name]='" & Replace(Name, "'", "''") & "',[Category]='" & Replace(Category, "'", "''") & "', [Producer]='" & Replace(Producer, "'", "''") & "',[Location]='" & _
                Replace(Location, "'", "''") & "',[Notes]='" & Replace(Notes, "'", "''") & "',[IsRemoved]=" & IsRemoved & _
                " Where [ID]=" & Val(ID)

        Dim myConnection As New clsDBTransaction()
        myConnection.ExecuteNonQuery(mySQL)
        Return True
    End Function

    Public Function Delete() As Boolean
        If m_ID = "" Then
            Return (False)
        End If
        Return DA_DeleteAdditionalAssets(m_ID)
    End Function

    Private Function DA_DeleteAdditionalAssets(ByVal ID As String) As Boolean
        Dim mySQL As String = ""

        ' Removes the row itself, unlike ChangeIsRemovedStatus, which only flags it.
        mySQL = " Delete From AdditionalAssets " & _
               " Where [ID]=" & Val(ID)

        Dim myConnection As New clsDBTransaction()
        myConnection.ExecuteNonQuery(mySQL)
        Return True

    End Function

    Public Shared Function ChangeIsRemovedStatus(ByVal ID As String, ByVal Removed As Boolean) As Boolean
        'calling the DataAccess Method
        Return DA_IsRemovedStatus(ID, Removed)
    End Function

    Private Shared Function DA_IsRemovedStatus(ByVal ID As String, ByVal Removed As Boolean) As Boolean
        Dim mySQL As String = ""
        ' Flagging stamps RemovedDate with server time; unflagging sets it back to NULL.
        If Removed Then
            mySQL = " Update AdditionalAssets Set [IsRemoved]=1, [RemovedDate]=GetDate()" & _
                    " Where [ID]=" & Val(ID)
        Else
            mySQL = " Update AdditionalAssets Set [IsRemoved]=0, [RemovedDate]=NULL" & _
                    " Where [ID]=" & Val(ID)
        End If

        Dim myConnection As New clsDBTransaction
        myConnection.ExecuteNonQuery(mySQL)
        Return True
    End Function

    Public Shared Function GetAdditionalAsset(ByVal ID As String) As DataSet
        'calling the DataAccess Method
        Return DA_GetAdditionalAsset(ID)
    End Function

    ''' <summary>
    ''' Returns the DataSet exactly as GetData gives it, including Nothing.
    ''' </summary>
    Private Shared Function DA_GetAdditionalAsset(ByVal ID As String) As DataSet
        Dim DB As New clsDBTransaction()
        Dim mySQL As String
        mySQL = " Select ID,Name,Category,Producer,Location,Notes,InsertDate,IsRemoved,RemovedDate" & _
                     " From AdditionalAssets Where ID=" & Val(ID)
        Dim myDataSet As DataSet = DB.GetData(mySQL, "Table")
        Return myDataSet
    End Function

End Class
