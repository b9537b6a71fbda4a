Imports System.Data
Imports System.Data.OleDb
Imports Microsoft.VisualBasic
Imports System.Security.Cryptography

''' <summary>
''' Queues commands for client agents in tblAction and tells the client-update list that the host
''' has new "Action" data.
''' </summary>
Public Class ActionManager
    Inherits clsBasePage

#Region "Enums"
    Public Enum ActionType
        Service
        Process
        System
        VNC
        Other
    End Enum

    Public Enum CommandType
        Start
        [Stop]
        Restart
    End Enum

    Public Enum Result
        Wait
        Done
        [Error]
    End Enum

    Public Enum SystemCommandType
        LogOff
        PowerOff
        Reboot
        Shutdown
        Suspend
        Hibernate
    End Enum
#End Region

#Region "Members"
    Dim mHostName As String
    Dim mActionType As ActionType
    Dim mCommand As CommandType
    Dim mResult As Result
    Dim mCheckName As String = "Action"
#End Region

    ' Doubles single quotes so that a value can stand inside a SQL string literal
    Private Shared Function SqlText(ByVal value As String) As String
        Return Replace(value, "'", "''")
    End Function

    ' Maps a requested sort column onto one of the columns of the action list
    Private Shared Function ActionSortColumn(ByVal column As String) As String
        ' Only these fixed names can reach an Order By. Brackets, spaces and case are ignored, so
        ' "[hostname]" becomes " HostName". An empty or unknown name falls back to InitiateDate.
        Dim columns() As String = {"ID", "HostName", "Type", "Command", "CommandArgs", "Result", "InitiateDate", "PerformDate", "SentToClient", "UniqueColumns"}
        Dim name As String = ""
        If column IsNot Nothing Then name = column.Trim().Trim("["c, "]"c).Trim()
        For Each c As String In columns
            If String.Equals(c, name, StringComparison.OrdinalIgnoreCase) Then Return " " & c
        Next
        Return " InitiateDate"
    End Function

    Function InsertAction(ByVal HostName As String, ByVal type As ActionManager.ActionType, ByVal cmd As ActionManager.CommandType, ByVal cmdArgs As String) As String

        Dim strError As String = ""
        Dim db As clsDBTransaction

        ' CStr of an enum gives its number, and Enum.Parse turns that back into the name, so
        ' CommandType.Restart is stored as "Restart". Result 0 (Wait), a NULL PerformDate and
        ' IsSentToClient 0 are exactly what GetActions picks up.
        Dim sSql As String = " Insert Into tblAction([HostName],[Type],[Command],[CommandArgs],[Result],[InitiateDate],[PerformDate],[IsSentToClient]) " & _
                             "Values('" & SqlText(HostName) & "','" & System.Enum.Parse(GetType(ActionType), CStr(type)).ToString & "','" & System.Enum.Parse(GetType(CommandType), CStr(cmd)).ToString & "','" & SqlText(cmdArgs) & "', 0, GetDate(), NULL,0)"

        db = New clsDBTransaction
        db.ExecuteNonQuery(sSql)


        ' we need to set the data sent to server in order to
        ' send it for the client when it sends in update
        ' this info needs to be saved for users list

        clsPlugins.InsertIntoClientUpdate(HostName, mCheckName)

        ' Always returns an empty string.
        Return strError
    End Function

    Function InsertServiceAction(ByVal serviceID As String, ByVal HostName As String) As String
        Dim strError As String = ""
        Dim db As clsDBTransaction

        ' The command follows the service's current status: Stopped gives Start and Running gives
        ' Stop. Any other status stores a NULL command. The row's host comes from Services, not
        ' from the HostName argument.
        Dim sSql As String = " Insert Into tblAction([HostName],[Type],[Command],[CommandArgs],[Result],[InitiateDate],[PerformDate],[IsSentToClient]) Select HostName," & _
                          "'" & ActionType.Service.ToString & "',(Case Status When 'Stopped' Then 'Start' When 'Running' Then 'Stop' End) As Action" & _
                          ", ServiceName , 0, GetDate(), NULL , 0" & _
                          " From Services Where ID=" & Val(serviceID)

        ' Val keeps only the leading number, so "12x" becomes 12 and text becomes 0. If no row
        ' matches, nothing is inserted, but the client update is still recorded.
        db = New clsDBTransaction
        db.ExecuteNonQuery(sSql)

        ' we need to set the data sent to server in order to
        ' send it for the client when it sends in update
        ' this info needs to be saved for users list

        clsPlugins.InsertIntoClientUpdate(HostName, mCheckName)


        Return strError
    End Function

    Function InsertProcessAction(ByVal ProcessID As String, ByVal HostName As String) As String
        Dim strError As String = ""
        Dim db As clsDBTransaction

        ' Processes can only be stopped. CommandArgs carries the process id.
        Dim sSql As String = " Insert Into tblAction([HostName],[Type],[Command],[CommandArgs],[Result],[InitiateDate],[PerformDate],[IsSentToClient]) Select HostName," & _
                          "'" & ActionType.Process.ToString & "'" & _
                          ",'" & CommandType.Stop.ToString & "'" & _
                          ", ProcessID , 0, GetDate(), NULL, 0" & _
                          " From Processes Where ProcessID=" & Val(ProcessID)

        db = New clsDBTransaction
        db.ExecuteNonQuery(sSql)

        ' we need to set the data sent to server in order to
        ' send it for the client when it sends in update
        ' this info needs to be saved for users list

        clsPlugins.InsertIntoClientUpdate(HostName, mCheckName)


        Return strError
    End Function

    Function InsertSystemAction(ByVal HostName As String, ByVal type As ActionManager.ActionType, ByVal cmd As ActionManager.SystemCommandType, ByVal cmdArgs As String) As String
        Dim strError As String = ""
        Dim db As clsDBTransaction

        ' The system command name goes into the same Command column as service commands, so the
        ' agent has to read it together with Type.
        Dim sSql As String = " Insert Into tblAction([HostName],[Type],[Command],[CommandArgs],[Result],[InitiateDate],[PerformDate],[IsSentToClient]) " & _
                             "Values('" & SqlText(HostName) & "','" & System.Enum.Parse(GetType(ActionType), CStr(type)).ToString & "','" & System.Enum.Parse(GetType(SystemCommandType), CStr(cmd)).ToString & "','" & SqlText(cmdArgs) & "', 0, GetDate(), NULL, 0)"

        db = New clsDBTransaction
        db.ExecuteNonQuery(sSql)

        ' we need to set the data sent to server in order to
        ' send it for the client when it sends in update
        ' this info needs to be saved for users list

        clsPlugins.InsertIntoClientUpdate(HostName, mCheckName)

        Return strError
    End Function

    'Should return dataset for the agent to see to make an action and update the result to the server
    Function GetActions(ByVal HostName As String) As DataSet
        Dim dSet As DataSet
        Dim db As clsDBTransaction

        'SQL:
        'Result state here is Wait, so we dont get any of the actions that failed.
        'Additionally, we should MAYBE just get only ONE action to make on each request.
        'But that would double any traffic.
        'ACTION:
        'We retrieve all ACTIONS (which have not yet been sent to client) first
        Dim str As String = "Select [ID],[HostName],[Type],[Command],[CommandArgs],[Result],[InitiateDate],[PerformDate], (Case [IsSentToClient] When 1 Then 'Yes' Else 'No' End) As SentToClient From tblAction " & _
                            "Where [HostName]='" & SqlText(HostName) & "' AND Result = 0 AND [PerformDate]  IS NULL And [IsSentToClient]=0 "


        ' This only reads the rows. UpdateIsSentToClient marks them, so its Where clause must stay
        ' identical to this one.
        db = New clsDBTransaction
        dSet = db.GetData(str, "Actions")

        ' Callers get Nothing, never an empty table, when there is nothing to do.
        If dSet IsNot Nothing AndAlso dSet.Tables("Actions").Rows.Count = 0 Then
            dSet = Nothing
        End If

        Return dSet
    End Function

    Shared Function UpdateIsSentToClient(ByVal HostName As String) As Boolean
        Dim db As clsDBTransaction

        ' Marks every waiting, unsent action of the host, including any row inserted after
        ' GetActions read them.
        Dim str As String = " Update tblAction Set [IsSentToClient]=1 " & _
                            " Where [HostName]='" & SqlText(HostName) & "' AND Result = 0 AND [PerformDate]  IS NULL And [IsSentToClient]=0 "

        db = New clsDBTransaction
        db.ExecuteNonQuery(str)

        Return True

    End Function

    Function GetActionCount(ByVal HostName As String) As Integer
        Dim iCount As Integer
        Dim db As clsDBTransaction

        ' Counts all waiting actions, whether or not they were already sent to the client.
        Dim str As String = "Select Count(*) As ActionCount From tblAction Where [HostName]='" & SqlText(HostName) & "' And Result = 0"

        db = New clsDBTransaction
        iCount = db.GetCount(str)

        Return iCount
    End Function


    'Added to return Action Dataset
    Function GetActionData(Optional ByVal HostName As String = "", Optional ByVal SortColumn As String = "", Optional ByVal MySortOrder As clsBasePage.SortOrder = clsBasePage.SortOrder.Ascending, Optional ByVal CurrentPage As Integer = 0) As DataSet

        Dim dSet As DataSet
        Dim iTotalCount As Integer
        Dim iPosition As Integer
        Dim sSql As String
        Dim db As clsDBTransaction
        Dim sCore As String = ""
        Dim sSort As String
        Dim sUniqueColumn As String = ""
        Dim sDir As String = ""
        iPosition = 0
        iTotalCount = 0
        sSql = ""
        sDir = ""
        sSort = ""
        '====================================================================
        db = New clsDBTransaction

        ' take default primary key, can be overwritten in case of a union query
        If SortColumn = "" Then SortColumn = " InitiateDate"
        ' The sort text is spliced into SQL twice below, so it has to come from the fixed list.
        SortColumn = ActionSortColumn(SortColumn)
        If MySortOrder = clsBasePage.SortOrder.Descending Then sDir = " Desc "
        sSort = SortColumn & sDir

        ' Result is turned into text here, so sorting by Result orders by 'Error', 'Success',
        ' 'Wait' and not by code.
        sCore = " Select tblAction.ID,tblAction.HostName,tblAction.Type,tblAction.Command, tblAction.CommandArgs,(Case tblAction.Result When 0 then 'Wait' When 1 then 'Success' When 2 then 'Error' End) As Result,tblAction.InitiateDate,tblAction.PerformDate,  (Case [IsSentToClient] When 1 Then 'Yes' Else 'No' End) As SentToClient  From tblAction "

        sUniqueColumn = " ID "
        ' Number of rows to skip. Page 2 with a page size of 10 skips 20 rows, and page 0 gives
        ' Top 0, which excludes nothing.
        iPosition = CurrentPage * HomepagePageSize
        iTotalCount = db.GetCount("Select Count(*) From (" & sCore & ") As Actions")

        sSql = "Select Top " & HomepagePageSize & " ID, HostName, Type, Command, CommandArgs, Result, InitiateDate, PerformDate, SentToClient, " & sUniqueColumn & " as UniqueColumns From (" & sCore & ") As Actions"

        ' The page is the first rows whose ID is not among the skipped ones. Both queries must use
        ' the same order, or pages overlap. Equal sort values can move rows across page edges.
        sSql &= " Where " & sUniqueColumn & " not In ( Select Top " & iPosition & sUniqueColumn & "From (" & sCore & ") As Tmp Order By " & sSort & ") Order By " & sSort

        ' A second table carries the total row count for the pager.
        sSql &= " ; " & vbTab & "Select " & iTotalCount & " as TotalRecords "

        dSet = db.GetData(sSql, "Actions")
        Return dSet

    End Function
End Class
