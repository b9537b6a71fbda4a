' Counts monitoring check results across the plugin tables whose names come from clsPluginData, as
' aggregated tables for dashboards and charts. Each counting method builds one T-SQL batch that
' creates a #tblCount temporary table and fills it with one grouped SELECT per plugin table,
' joined by UNION ALL. A final SELECT turns the Result codes 2, 1 and 0 into Critical, Warning and
' Information columns. The time-window methods first seed a zero row for every hour, minute or
' day, so buckets with no checks still show up as zero. FormatNotification then reorders the rows
' so the window runs from oldest to newest. Each method returns Nothing when there is no plugin
' table.
Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Data.SqlClient
Imports Telerik.WebControls


Public Class clsNotification

    ''' <summary>
    ''' Only Day and Hour are handled by FormatNotification.
    ''' </summary>
    Enum NotificationFormat
        Month   'not available yet
        Week    'not available yet
        Day
        Hour
    End Enum

    ''' <summary>
    ''' Per-hour counts for the 24 hours that end now: today's hours up to the current hour plus
    ''' yesterday's later hours.
    ''' </summary>
    Public Shared Function GetLast24HourNotificationCount(ByVal Recovered As Boolean) As DataSet

        Dim dTablePlugin As DataTable = clsPluginData.GetPluginNameAsDataTable

        If dTablePlugin Is Nothing = False Then

            Dim drRow As DataRow
            Dim dSet As DataSet
            Dim GroupBy As String
            Dim i As Int16
            Dim objData As clsDBTransaction


            Dim ResultSelect As String
            Dim sqlString As String
            Dim sqlWhere As String

            sqlString = ""
            ' SET NOCOUNT ON keeps the CREATE and INSERT statements from reporting row counts
            ' ahead of the final SELECT.
            sqlString = "SET NOCOUNT ON" & vbCrLf
            sqlString += "Create Table #tblCount" & vbCrLf
            sqlString += "(" & vbCrLf
            sqlString += "chkdate int," & vbCrLf
            sqlString += "Result int," & vbCrLf
            sqlString += "countvalue int," & vbCrLf
            sqlString += ")" & vbCrLf
            sqlString += "insert into #tblCount " & vbCrLf
            ResultSelect = ""
            sqlWhere = ""
            GroupBy = ""

            i = 0
            ' Seeds hours 0–23 with zero counts, so every hour appears in the output.
            For i = 0 To 23
                sqlString += " select " & i & " , 0, 0 " & vbCrLf
                sqlString += " UNION ALL" & vbCrLf
            Next

            Dim RecoverString As String = ""
            ' When Recovered is False, rows already marked recovered are left out of the counts.
            If Recovered = False Then
                RecoverString = " And Recovered = 0 "
            End If
            ResultSelect = " distinct datepart(hour,CheckDate) , Result, count(*) "
            GroupBy = " datepart(hour,CheckDate),Result "


            ' The FLOOR cast removes the time of day, so only the calendar date is compared; at
            ' 14:xx this takes today's hours 0–14.
            sqlWhere = " CAST(FLOOR(CAST(CheckDate AS FLOAT))AS DATETIME) = CAST(FLOOR(CAST(@CheckDate AS FLOAT))AS DATETIME) And datepart(hour,CheckDate) <=" & Now.Hour.ToString & RecoverString
            For Each drRow In dTablePlugin.Rows
                sqlString += " select " & ResultSelect & " from  " & drRow("Name") & " where " & sqlWhere & " Group by " & GroupBy & vbCrLf
                sqlString += " UNION ALL" & vbCrLf
            Next

            ' @CheckDate-1 means yesterday; at 14:xx this takes yesterday's hours 15–23, which
            ' completes the 24-hour window without overlap.
            sqlWhere = " CAST(FLOOR(CAST(CheckDate AS FLOAT))AS DATETIME) = CAST(FLOOR(CAST(@CheckDate-1 AS FLOAT))AS DATETIME) And datepart(hour,CheckDate) >" & Now.Hour.ToString & RecoverString
            For Each drRow In dTablePlugin.Rows
                sqlString += " select " & ResultSelect & " from  " & drRow("Name") & " where " & sqlWhere & " Group by " & GroupBy & vbCrLf
                sqlString += " UNION ALL" & vbCrLf
            Next

            ' Removes the trailing UNION ALL left by the last loop pass, so the INSERT's SELECT
            ' list ends cleanly.
            If sqlString.IndexOf("UNION ALL") <> -1 Then
                sqlString = sqlString.Substring(0, sqlString.LastIndexOf("UNION ALL")).Trim
            End If
            sqlString += " select distinct chkdate," & vbCrLf
            ' Sums the seeded and real counts for each bucket and Result code; ISNULL turns an
            ' empty sum into 0.
            sqlString += " (select isnull(sum(countvalue), 0) from #tblCount a where a.Result = 2 and a.chkdate = org.chkdate) as Critical," & vbCrLf
            sqlString += " (select isnull(sum(countvalue), 0) from #tblCount b where b.Result = 1 and b.chkdate = org.chkdate) as Warning," & vbCrLf
            sqlString += " (select isnull(sum(countvalue), 0) from #tblCount c where c.Result = 0 and c.chkdate = org.chkdate) as Information" & vbCrLf
            sqlString += " from #tblCount org " & vbCrLf
            ' The temporary table is dropped in the same batch, after the final SELECT has
            ' produced the result set.
            sqlString += " drop table #tblCount" & vbCrLf
            sqlString += "SET NOCOUNT OFF" & vbCrLf

            dSet = Nothing
            objData = New clsDBTransaction
            ' Now is passed as the @CheckDate parameter, while the hour bounds are placed in the
            ' SQL text as literals.
            dSet = objData.GetData(sqlString, "@CheckDate", Now, "Table")

            If Not dSet Is Nothing Then
                ' At 14:xx the rows come out ordered 15–23 and then 0–14, so the chart reads from
                ' oldest to newest.
                FormatNotification(dSet, NotificationFormat.Day)
            End If

            Return dSet

        Else

            Return Nothing

        End If

    End Function

    ''' <summary>
    ''' Per-minute counts for the 60 minutes that end now, in the same way as the 24-hour method but
    ''' with minutes in place of hours.
    ''' </summary>
    Public Shared Function GetLastHourNotificationCount(ByVal Recovered As Boolean) As DataSet

        Dim dTablePlugin As DataTable = clsPluginData.GetPluginNameAsDataTable

        If dTablePlugin Is Nothing = False Then

            Dim drRow As DataRow
            Dim dSet As DataSet
            Dim GroupBy As String
            Dim i As Int16
            Dim objData As clsDBTransaction


            Dim ResultSelect As String
            Dim sqlString As String
            Dim sqlWhere As String

            sqlString = ""

            sqlString = "SET NOCOUNT ON" & vbCrLf
            sqlString += "Create Table #tblCount" & vbCrLf
            sqlString += "(" & vbCrLf
            sqlString += "chkdate int," & vbCrLf
            sqlString += "Result int," & vbCrLf
            sqlString += "countvalue int," & vbCrLf
            sqlString += ")" & vbCrLf
            sqlString += "insert into #tblCount " & vbCrLf
            ResultSelect = ""
            sqlWhere = ""
            GroupBy = ""

            i = 0
            ' Seeds minutes 0–59; these are joined with UNION rather than UNION ALL, which makes
            ' no difference here because each seed row is distinct.
            For i = 0 To 59
                sqlString += " select " & i & " , 0, 0 " & vbCrLf
                sqlString += " UNION " & vbCrLf
            Next

            Dim RecoverString As String = ""
            If Recovered = False Then
                RecoverString = " And Recovered = 0 "
            End If
            ResultSelect = " distinct datepart(minute,CheckDate) , Result, count(*) "
            GroupBy = " datepart(minute,CheckDate),Result "


            ' At 09:20 this takes minutes 0–20 of hour 9 today.
            sqlWhere = " CAST(FLOOR(CAST(CheckDate AS FLOAT))AS DATETIME) = CAST(FLOOR(CAST(@CheckDate AS FLOAT))AS DATETIME) And datepart(hour,CheckDate)=" & Now.Hour.ToString & " And datepart(minute,CheckDate) <=" & Now.Minute.ToString & RecoverString
            For Each drRow In dTablePlugin.Rows
                sqlString += " select " & ResultSelect & " from  " & drRow("Name") & " where " & sqlWhere & " Group by " & GroupBy & vbCrLf
                sqlString += " UNION ALL" & vbCrLf
            Next

            ' The previous hour's later minutes complete the window; at 09:20 that is hour 8,
            ' minutes 21–59.
            Dim PrevHour As Integer = Now.Hour - 1
            Dim PrevDate As String = "@CheckDate"
            ' Just after midnight the previous hour is 23 of the day before, so the date also
            ' moves back by one day.
            If PrevHour < 0 Then
                PrevHour = 23
                PrevDate = "@CheckDate-1"
            End If
            sqlWhere = " CAST(FLOOR(CAST(CheckDate AS FLOAT))AS DATETIME) = CAST(FLOOR(CAST(" & PrevDate & " AS FLOAT))AS DATETIME) And datepart(hour,CheckDate)=" & PrevHour.ToString & " And datepart(minute,CheckDate) >" & Now.Minute.ToString & RecoverString
            For Each drRow In dTablePlugin.Rows
                sqlString += " select " & ResultSelect & " from  " & drRow("Name") & " where " & sqlWhere & " Group by " & GroupBy & vbCrLf
                sqlString += " UNION ALL" & vbCrLf
            Next

            If sqlString.IndexOf("UNION ALL") <> -1 Then
                sqlString = sqlString.Substring(0, sqlString.LastIndexOf("UNION ALL")).Trim
            End If
            sqlString += " select distinct chkdate," & vbCrLf
            sqlString += " (select isnull(sum(countvalue), 0) from #tblCount a where a.Result = 2 and a.chkdate = org.chkdate) as Critical," & vbCrLf
            sqlString += " (select isnull(sum(countvalue), 0) from #tblCount b where b.Result = 1 and b.chkdate = org.chkdate) as Warning," & vbCrLf
            sqlString += " (select isnull(sum(countvalue), 0) from #tblCount c where c.Result = 0 and c.chkdate = org.chkdate) as Information" & vbCrLf
            sqlString += " from #tblCount org " & vbCrLf
            sqlString += " drop table #tblCount" & vbCrLf
            sqlString += "SET NOCOUNT OFF" & vbCrLf

            dSet = Nothing
            objData = New clsDBTransaction
            dSet = objData.GetData(sqlString, "@CheckDate", Now, "Table")

            If Not dSet Is Nothing Then
                ' Reordering is skipped when the query returns no rows.
                If dSet.Tables(0).Rows.Count > 0 Then
                    FormatNotification(dSet, NotificationFormat.Hour)
                End If
            End If

            Return dSet

        Else

            Return Nothing

        End If

    End Function

    ''' <summary>
    ''' Rebuilds the first table so that buckets later than the current hour or minute come first,
    ''' followed by those up to now; it reads Now again, so it relies on the clock reading the same
    ''' hour or minute as the query did.
    ''' </summary>
    Private Shared Sub FormatNotification(ByRef dSetData As DataSet, ByVal notifFormat As NotificationFormat)

        Dim dRow As DataRow
        Dim drView1 As DataRowView
        Dim dTable As DataTable
        ' Two views over the same table split the rows at the current hour or minute; the caller's
        ' NotificationFormat picks which.
        Dim dView1 As DataView = New DataView(dSetData.Tables(0))
        Dim dView2 As DataView = New DataView(dSetData.Tables(0))

        Select Case notifFormat
            Case NotificationFormat.Day
                dView1.RowFilter = "chkdate >" & Now.Hour.ToString
                dView2.RowFilter = "chkdate <=" & Now.Hour.ToString
            Case NotificationFormat.Hour
                dView1.RowFilter = "chkdate >" & Now.Minute.ToString
                dView2.RowFilter = "chkdate <=" & Now.Minute.ToString
        End Select

        ' Clone copies only the columns, giving an empty table with the same schema to fill in the
        ' new order.
        dTable = dSetData.Tables(0).Clone

        For Each drView1 In dView1
            dRow = dTable.NewRow

            dRow("chkdate") = drView1("chkdate")
            dRow("Critical") = drView1("Critical")
            dRow("Warning") = drView1("Warning")
            dRow("Information") = drView1("Information")

            dTable.Rows.Add(dRow)
        Next

        For Each drView1 In dView2
            dRow = dTable.NewRow

            dRow("chkdate") = drView1("chkdate")
            dRow("Critical") = drView1("Critical")
            dRow("Warning") = drView1("Warning")
            dRow("Information") = drView1("Information")

            dTable.Rows.Add(dRow)
        Next

        ' The DataSet object is kept and only its tables are replaced, so the caller sees the
        ' reordered table in the DataSet it passed in.
        dSetData.Tables.Clear()
        dSetData.Tables.Add(dTable)
    End Sub

    ''' <summary>
    ''' Counts per host of the checks since CheckDate, split into Critical, Warning and Information;
    ''' no seed rows are added, so only hosts with matching checks appear.
    ''' </summary>
    Public Shared Function GetNotificationCountByHostName(ByVal CheckDate As Date, ByVal Recovered As Boolean) As DataSet

        Dim dTablePlugin As DataTable = clsPluginData.GetPluginNameAsDataTable

        If dTablePlugin Is Nothing = False Then

            Dim drRow As DataRow
            Dim dSet As DataSet
            Dim GroupBy As String
            Dim objData As clsDBTransaction


            Dim ResultSelect As String
            Dim sqlString As String
            Dim sqlWhere As String
            Dim RecoverString As String
            sqlString = ""
            sqlString = "SET NOCOUNT ON" & vbCrLf
            sqlString += "Create Table #tblCount" & vbCrLf
            sqlString += "(" & vbCrLf
            ' The bucket key here is the host name, not a time slot.
            sqlString += "HostName varchar(128)," & vbCrLf
            sqlString += "Result int," & vbCrLf
            sqlString += "countvalue int," & vbCrLf
            sqlString += ")" & vbCrLf
            sqlString += "insert into #tblCount " & vbCrLf
            ResultSelect = ""
            sqlWhere = ""
            GroupBy = ""
            RecoverString = ""


            ResultSelect = " distinct HostName , Result, count(*) "
            GroupBy = " HostName ,Result "

            If Recovered = False Then
                RecoverString = " And Recovered = 0 "
            End If
            ' The lower bound is inclusive and there is no upper bound, so every check from
            ' CheckDate onward is counted.
            sqlWhere = " Where CheckDate>= @CheckDate " & RecoverString

            For Each drRow In dTablePlugin.Rows
                sqlString += " select " & ResultSelect & " from  " & drRow("Name") & sqlWhere & " Group by " & GroupBy & vbCrLf
                sqlString += " UNION ALL" & vbCrLf
            Next

            If sqlString.IndexOf("UNION ALL") <> -1 Then
                sqlString = sqlString.Substring(0, sqlString.LastIndexOf("UNION ALL")).Trim
            End If
            sqlString += " select distinct HostName," & vbCrLf
            sqlString += " (select isnull(sum(countvalue), 0) from #tblCount a where a.Result = 2 and a.HostName = org.HostName) as Critical," & vbCrLf
            sqlString += " (select isnull(sum(countvalue), 0) from #tblCount b where b.Result = 1 and b.HostName = org.HostName) as Warning," & vbCrLf
            sqlString += " (select isnull(sum(countvalue), 0) from #tblCount c where c.Result = 0 and c.HostName = org.HostName) as Information" & vbCrLf
            sqlString += " from #tblCount org " & vbCrLf
            sqlString += " drop table #tblCount" & vbCrLf
            sqlString += "SET NOCOUNT OFF" & vbCrLf

            objData = New clsDBTransaction
            dSet = objData.GetData(sqlString, "@CheckDate", CheckDate, "Table")
            Return dSet

        Else

            Return Nothing

        End If

    End Function

    ''' <summary>
    ''' One row per plugin table, holding the count of checks since CheckDate whose Result is 0, 1
    ''' or 2.
    ''' </summary>
    Public Shared Function GetNotificationCountByPlugin(ByVal CheckDate As Date, ByVal Recovered As Boolean) As DataSet

        Dim dTablePlugin As DataTable = clsPluginData.GetPluginNameAsDataTable

        If dTablePlugin Is Nothing = False Then

            Dim drRow As DataRow
            Dim dSet As DataSet
            Dim objData As clsDBTransaction

            Dim sqlString As String = ""
            Dim sqlWhere As String = ""
            Dim RecoverString As String = ""

            If Recovered = False Then
                RecoverString = " And Recovered = 0 "
            End If
            sqlWhere = " Where CheckDate>= @CheckDate  And (Result=0 or Result=1 or Result=2) " & RecoverString
            For Each drRow In dTablePlugin.Rows
                ' The table name is also emitted as a string literal, so each count row carries
                ' the name of the plugin it came from.
                sqlString += " select '" & drRow("Name") & "' As PluginName , Count(*) As Count from  " & drRow("Name") & sqlWhere
                sqlString += " UNION ALL" & vbCrLf
            Next

            If sqlString.IndexOf("UNION ALL") <> -1 Then
                sqlString = sqlString.Substring(0, sqlString.LastIndexOf("UNION ALL")).Trim
            End If

            objData = New clsDBTransaction
            dSet = objData.GetData(sqlString, "@CheckDate", CheckDate, "Table")

            Return dSet

        Else

            Return Nothing

        End If

    End Function

    ''' <summary>
    ''' Per-day counts for the plugins the caller lists, over the last 30 or 7 days, depending on
    ''' RecordFilter.
    ''' </summary>
    Public Shared Function GetChartData(ByVal PluginList As ArrayList, ByVal RecordFilter As ApplicationConfiguration.ShowRecords, ByVal CheckDate As Date, ByVal Recovered As Boolean) As DataSet
        Try

            If PluginList Is Nothing = False Then

                Dim i As Int16
                Dim dTableResult As DataSet
                Dim item As Object
                Dim ResultSelect As String
                Dim orderBy As String
                Dim objData As clsDBTransaction
                Dim sqlString As String
                Dim sqlWhere As String
                Dim GroupBy As String
                Dim RecoverString As String

                sqlString = ""
                sqlString = "SET NOCOUNT ON" & vbCrLf
                sqlString += "Create Table #tblCount" & vbCrLf
                sqlString += "(" & vbCrLf
                ' chkdate holds a date string here, not a number, so that it can match the text
                ' produced by convert style 9.
                sqlString += "chkdate varchar(20)," & vbCrLf
                sqlString += "Result int," & vbCrLf
                sqlString += "countvalue int," & vbCrLf
                sqlString += ")" & vbCrLf
                sqlString += "insert into #tblCount " & vbCrLf

                RecoverString = ""
                ResultSelect = ""
                sqlWhere = ""
                GroupBy = ""
                orderBy = ""
                If Recovered = False Then
                    RecoverString = " And Recovered = 0 "
                End If


                Select Case RecordFilter
                    Case ApplicationConfiguration.ShowRecords.LastMonth
                        ' convert style 9 cut to varchar(12) keeps the month, day and year, so
                        ' checks are grouped by calendar day.
                        ResultSelect = " distinct convert(varchar(12),CheckDate, 9) , Result, count(*) "
                        sqlWhere = " CheckDate >= @CheckDate " & RecoverString
                        GroupBy = " convert(varchar(12),CheckDate, 9),Result "

                        i = 0
                        ' Seeds the 30 days ending on today's date on the server, so days without
                        ' checks still show as zero.
                        For i = 0 To 29
                            sqlString += " Select convert(varchar(12),GetDate() -" & i.ToString & ", 9) , 0, 0 " & vbCrLf
                            sqlString += " UNION ALL" & vbCrLf
                        Next
                        ' Only the month view is sorted; the sort is on the chkdate text, newest
                        ' first.
                        orderBy = " Order By chkdate Desc"
                    Case ApplicationConfiguration.ShowRecords.LastWeek
                        ResultSelect = " distinct convert(varchar(12),CheckDate, 9) , Result, count(*) "
                        sqlWhere = " CheckDate >= @CheckDate " & RecoverString
                        GroupBy = " convert(varchar(12),CheckDate, 9),Result "

                        i = 0
                        For i = 0 To 6
                            sqlString += " Select convert(varchar(12),GetDate() -" & i.ToString & ", 9) , 0, 0 " & vbCrLf
                            sqlString += " UNION ALL" & vbCrLf
                        Next
                End Select

                For Each item In PluginList
                    ' Each list item is converted to a String by late binding, so the list must
                    ' hold table names.
                    Dim pluginName As String = item
                    sqlString += " select " & ResultSelect & " from  " & pluginName.ToString & " where " & sqlWhere & " Group by " & GroupBy & vbCrLf
                    sqlString += " UNION ALL" & vbCrLf
                Next

                If sqlString.IndexOf("UNION ALL") <> -1 Then
                    sqlString = sqlString.Substring(0, sqlString.LastIndexOf("UNION ALL")).Trim
                End If
                sqlString += " select distinct chkdate," & vbCrLf
                sqlString += " (select isnull(sum(countvalue), 0) from #tblCount a where a.Result = 2 and a.chkdate = org.chkdate) as Critical," & vbCrLf
                sqlString += " (select isnull(sum(countvalue), 0) from #tblCount b where b.Result = 1 and b.chkdate = org.chkdate) as Warning," & vbCrLf
                sqlString += " (select isnull(sum(countvalue), 0) from #tblCount c where c.Result = 0 and c.chkdate = org.chkdate) as Information" & vbCrLf
                sqlString += " from #tblCount org " & orderBy & vbCrLf
                sqlString += " drop table #tblCount" & vbCrLf
                sqlString += "SET NOCOUNT OFF" & vbCrLf
                dTableResult = New DataSet
                objData = New clsDBTransaction
                ' CheckDate bounds the counted rows, while the seeded days come from the server's
                ' GetDate(), so the two ranges line up only when the caller passes the matching
                ' start date.
                dTableResult = objData.GetData(sqlString, "@CheckDate", CheckDate, "Table")
                Return dTableResult

            End If

        Catch ex As Exception

            ' Any exception during building or running the query results in Nothing rather than an
            ' error.
            Return Nothing

        End Try

        Return Nothing

    End Function

End Class
