' Finds the plugin check tables in the database and works on their rows. Plugin names come from
' the database catalogue or from the first table of an XML file. The catalogue list holds user
' tables whose names start with Check. GetPluginTotalCount turns that list into one UNION query of
' row counts. DeletePluginData and UpdateRecovedStatus change rows in tables named by the caller.
' Each statement runs through a new clsDBTransaction, with table names bracket-quoted by QuoteName
' and text literals escaped by clsPlugins.SqlText.
Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Text

Public Class clsPluginData

    ''' <summary>
    ''' Wraps a name in square brackets and doubles any closing bracket inside it, so a]b becomes
    ''' [a]]b] and Nothing becomes [].
    ''' </summary>
    Private Shared Function QuoteName(ByVal Name As String) As String
        If Name Is Nothing Then Name = ""
        Return "[" & Name.Replace("]", "]]") & "]"
    End Function

    Public Shared Function GetPluginNameAsDataset() As DataSet
        Dim dbt As clsDBTransaction = New clsDBTransaction()
        ' Type 'U' limits the catalogue search to user tables, and only names starting with Check
        ' count as plugins; the result table is named Plugins.
        Dim ds As DataSet = dbt.GetData("Select Name from SysObjects Where Name like 'Check%' And Type='U'", "Plugins")
        Return ds
    End Function

    Public Shared Function GetPluginNameAsDataTable() As DataTable
        Dim dbt As clsDBTransaction = New clsDBTransaction()
        Dim ds As DataSet = dbt.GetData("Select Name from SysObjects Where Name like 'Check%' And Type='U'", "Plugins")
        ' The first table holds the Name column that GetPluginTotalCount reads to build its count
        ' query.
        If Not ds Is Nothing Then
            Return ds.Tables(0)
        Else
            Return Nothing
        End If
    End Function

    Public Shared Function GetPluginNameFromFile(ByVal FilePath As String) As DataTable
        Dim _PluginConfig As DataSet = New DataSet()
        _PluginConfig.ReadXml(FilePath)

        If Not _PluginConfig Is Nothing Then

            Dim dt As New DataTable()
            Dim col As DataColumn = Nothing
            Dim rowNew As DataRow = Nothing
            Dim rowCurrent As DataRow = Nothing

            col = New DataColumn("PluginName", GetType(String))
            dt.Columns.Add(col)
            ' Only the first table of the XML is read; a row is kept only when its Node_Id_0 value
            ' prints as non-empty (a null prints as empty), and its Text value becomes PluginName.
            For Each rowCurrent In _PluginConfig.Tables(0).Rows
                If rowCurrent("Node_Id_0").ToString() <> "" Then
                    rowNew = dt.NewRow()
                    rowNew("PluginName") = rowCurrent("Text")
                    dt.Rows.Add(rowNew)
                End If
            Next
            Return dt
        End If
        Return Nothing
    End Function

    Public Function GetPluginTotalCount() As DataSet
        Dim dst As DataSet = Nothing
        Dim dt As DataTable

        Dim strQuery As String = ""

        Dim objUnonStr As StringBuilder = New StringBuilder()
        dt = clsPluginData.GetPluginNameAsDataTable()

        If Not dt Is Nothing Then
            ' With no check tables found, no query is run and Nothing is returned.
            If dt.Rows.Count > 0 Then
                For Each r As DataRow In dt.Rows
                    ' Builds one SELECT per table, labelled with the table name as an escaped
                    ' literal and each followed by UNION; tables CheckA and CheckB give "Select
                    ' 'CheckA' ... From [CheckA] UNION Select 'CheckB' ... From [CheckB] UNION".
                    objUnonStr.Append(" Select '" & clsPlugins.SqlText(r("Name").ToString()) & "' As CheckName, Count(*) As TotalRecords From " & QuoteName(r("Name").ToString()))
                    objUnonStr.Append(" UNION")
                Next

                strQuery = objUnonStr.ToString()
                If strQuery.IndexOf("UNION") <> -1 Then
                    ' Cuts from the last UNION onward, which is the trailing one appended after
                    ' the final table, leaving a complete query.
                    strQuery = strQuery.Substring(0, strQuery.LastIndexOf("UNION")).Trim()
                End If

                Dim dbt As clsDBTransaction = New clsDBTransaction()
                dst = dbt.GetData(strQuery, "Plugins")
            End If
        End If
        Return dst
    End Function

    Public Function DeletePluginData(ByVal PluginList As ArrayList, ByVal beforeCheckDate As DateTime) As Boolean
        Dim Result As Boolean = True
        Dim dbt As clsDBTransaction
        Dim SqlQuery As New StringBuilder()
        For Each CheckName As String In PluginList
            ' All deletes go into one batch sharing the single @CheckDate parameter, removing rows
            ' dated before beforeCheckDate from each listed table; an empty list sends an empty
            ' batch.
            SqlQuery.Append(" Delete From " + QuoteName(CheckName) + " Where " + QuoteName(CheckName) + ".CheckDate<@CheckDate; ")
        Next
        dbt = New clsDBTransaction()
        dbt.ExecuteNonQuery(SqlQuery.ToString(), "@CheckDate", beforeCheckDate)

        ' Result is never changed, so the method returns True.
        Return (Result)
    End Function

    Public Shared Function UpdateRecovedStatus(ByVal ID As Integer, ByVal CheckName As String, ByVal HostName As String, ByVal Recovered As Int16) As Boolean

        ' ID and Recovered are numbers joined in directly, HostName is escaped as a literal, and
        ' RecoveredDate takes the server clock through Getdate().
        Dim SQLQuery As String = "Update " + QuoteName(CheckName) + " Set Recovered=" & Recovered & " , RecoveredDate=Getdate() Where ID=" & ID & " And HostName='" & clsPlugins.SqlText(HostName) & "'"

        Dim dbt As clsDBTransaction = New clsDBTransaction()
        dbt.ExecuteNonQuery(SQLQuery.ToString())
        Return True
    End Function

End Class
