Imports System.Management
Imports Microsoft.Win32
Imports System.Xml
Imports System.Data
Imports PelveNia.Org.Mentalis.Utilities
Imports System.Runtime.InteropServices
Imports PelveNia.Common

''' <summary>
''' Reads remote actions from the configuration, runs them, and records each result in the
''' monitoring database. System actions run last and are carried across the restart through the
''' registry.
''' </summary>
Public Class ActionManager

#Region " Private Classes "

    ''' <summary>
    ''' Wait marks an action whose outcome is not known yet. A System action is logged with Wait
    ''' because the machine may go down before its outcome can be written.
    ''' </summary>
    Private Enum ActionResult
        Wait
        Done
        [Error]
    End Enum

    Private Class Action
        Private mID As Short
        Private mHostName As String
        Private mType As String
        Private mCommand As String
        Private mCommandArgs As String
        Private mResult As ActionResult

        Public Property ID() As Short
            Get
                Return mID
            End Get
            Set(ByVal Value As Short)
                mID = Value
            End Set
        End Property
        Public Property HostName() As String
            Get
                Return mHostName
            End Get
            Set(ByVal Value As String)
                mHostName = Value
            End Set
        End Property
        Public Property Type() As String
            Get
                Return mType
            End Get
            Set(ByVal Value As String)
                mType = Value
            End Set
        End Property
        Public Property Command() As String
            Get
                Return mCommand
            End Get
            Set(ByVal Value As String)
                mCommand = Value
            End Set
        End Property
        Public Property CommandArgs() As String
            Get
                Return mCommandArgs
            End Get
            Set(ByVal Value As String)
                mCommandArgs = Value
            End Set
        End Property
        Public Property Result() As ActionResult
            Get
                Return mResult
            End Get
            Set(ByVal Value As ActionResult)
                mResult = Value
            End Set
        End Property
    End Class
    ''' <summary>
    ''' Starts or stops Windows services through WMI. ServiceAction must hold the WMI method name
    ''' before PerformAction is called, and it is cleared after a normal run.
    ''' </summary>
    Private Class Srvices
        Private mServiceAction As String = ""

        Public Function PerformAction(ByVal HostName As String, ByVal Command As String, ByVal CommandArgs As String) As ActionResult
            Try
                ' Any early exit or caught exception leaves the result as Error.
                PerformAction = ActionResult.Error

                ' Set an event handler for asynchronous invocation of the StartService
                ' or StopService method, and invoke it on the Win32_Service object specified in the query. 
                Dim WatcherA As New Global.System.Management.ManagementOperationObserver
                Dim CompletedA As New PelveNia.completionHandler.MyHandler
                AddHandler WatcherA.ObjectReady, New ObjectReadyEventHandler(AddressOf CompletedA.Done)

                ' Backslashes are doubled before quotes are escaped, so the backslash added in
                ' front of a quote is not doubled again. Every service with this display name is
                ' invoked through the same observer.
                For Each toService As ManagementObject In getServiceCollection(HostName, "Select * from Win32_Service Where DisplayName = '" & Replace(Replace(CommandArgs, "\", "\\"), "'", "\'") & "'")
                    ' ServiceAction holds the name of the method
                    ' being invoked.
                    toService.InvokeMethod(WatcherA, ServiceAction, Nothing)
                Next

                ' Polls every 500 ms. The counter passes 10 only after 11 waits, so Error is
                ' returned after about 5.5 seconds.
                Dim lintTimeout As Integer = 0
                Do Until CompletedA.IsComplete = True
                    If lintTimeout > 10 Then
                        PerformAction = ActionResult.Error
                        Exit Function
                    End If
                    Call Global.System.Threading.Thread.Sleep(500)
                    lintTimeout = lintTimeout + 1
                Loop
                If lintTimeout <> 10 Then
                    ' A returnValue of 0 is the WMI success code. Any other code counts as Error.
                    If CompletedA.ReturnObject.Properties("returnValue").Value.ToString = "0" Then
                        PerformAction = ActionResult.Done
                    Else
                        PerformAction = ActionResult.Error
                    End If
                End If
                ' Cleared so the next service action has to set the method name again.
                mServiceAction = ""
            Catch ex As Exception
                Logging.TextFileLogging(ex.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Returns Nothing when the query fails. The For Each in PerformAction then throws, and the
        ''' exception is logged with an Error result.
        ''' </summary>
        Private Function getServiceCollection(ByVal stringMachineName As String, ByVal stringQuery As String) As ManagementObjectCollection
            'connectionOptions contains the userName and passwords to be used for connectionScope
            '    [based on whether it remote box or current box]
            Dim connectionOptions As Global.System.Management.ConnectionOptions
            'managementScope represents the namespace on remote/local box
            Dim managementScope As Global.System.Management.ManagementScope
            'objectQuery represents the query to be executed while quering for the required services
            Dim objectQuery As Global.System.Management.ObjectQuery
            'objectSeacher is the wmi searcher used to seacrh for the services according to the query on particular scope
            Dim objectSearcher As Global.System.Management.ManagementObjectSearcher

            getServiceCollection = Nothing
            'Connect to the remote/local computers
            connectionOptions = New Global.System.Management.ConnectionOptions
            ' Default ConnectionOptions connect with the credentials of the running account.
            managementScope = New Global.System.Management.ManagementScope("\\" & stringMachineName & "\root\cimv2", connectionOptions)
            'initialize the object query with the wmi query
            objectQuery = New Global.System.Management.ObjectQuery(stringQuery)
            'Initialize the object searcher with the query and the scope
            objectSearcher = New Global.System.Management.ManagementObjectSearcher(managementScope, objectQuery)
            'finally get the service collection
            Try
                getServiceCollection = objectSearcher.Get()
            Catch ex As Exception
            End Try
        End Function

        Public Property ServiceAction() As String
            Get
                Return mServiceAction
            End Get
            Set(ByVal Value As String)
                mServiceAction = Value
            End Set
        End Property
    End Class
    ''' <summary>
    ''' Ends a process through the WMI Terminate method. ProcessID must be set before the call,
    ''' because the query uses it and not CommandArgs.
    ''' </summary>
    Private Class Process
        Private stringProcessID As String

        Public Function PerformAction(ByVal HostName As String, ByVal Command As String, ByVal CommandArgs As String) As ActionResult
            Try
                PerformAction = ActionResult.Error

                ' Set an event handler for asynchronous invocation of the Terminate
                ' method, and invoke it on the Win32_Process object specified in the query. 
                Dim WatcherA As New Global.System.Management.ManagementOperationObserver
                Dim CompletedA As New PelveNia.completionHandler.MyHandler
                AddHandler WatcherA.ObjectReady, New ObjectReadyEventHandler(AddressOf CompletedA.Done)

                For Each toProcess As ManagementObject In getProcessCollection(HostName, "Select * from Win32_Process Where ProcessID = '" & Replace(Replace(ProcessID, "\", "\\"), "'", "\'") & "'")
                    ' "Terminate" in this case, is the name of the method
                    ' being invoked.
                    toProcess.InvokeMethod(WatcherA, "Terminate", Nothing)
                Next
                ' Polls every 500 ms and gives up after 10 waits, which is about 5 seconds.
                Dim lintTimeout As Integer = 0
                Do Until CompletedA.IsComplete = True
                    If lintTimeout = 10 Then
                        PerformAction = ActionResult.Error
                        Exit Function
                    End If
                    Call Global.System.Threading.Thread.Sleep(500)
                    lintTimeout = lintTimeout + 1
                Loop
                If lintTimeout <> 10 Then
                    ' A returnValue of 0 is the WMI success code. Any other code counts as Error.
                    If CompletedA.ReturnObject.Properties("returnValue").Value.ToString = "0" Then
                        PerformAction = ActionResult.Done
                    Else
                        PerformAction = ActionResult.Error
                    End If
                End If
                ' Cleared so a stale id is never reused by the next process action.
                ProcessID = ""
            Catch ex As Exception
                Logging.TextFileLogging(ex.ToString)
            End Try
        End Function

        Private Function getProcessCollection(ByVal stringMachineName As String, ByVal stringQuery As String) As ManagementObjectCollection
            'connectionOptions contains the userName and passwords to be used for connectionScope
            '    [based on whether it remote box or current box]
            Dim connectionOptions As Global.System.Management.ConnectionOptions
            'managementScope represents the namespace on remote/local box
            Dim managementScope As Global.System.Management.ManagementScope
            'objectQuery represents the query to be executed while quering for the required processes
            Dim objectQuery As Global.System.Management.ObjectQuery
            'objectSeacher is the wmi searcher used to seacrh for the processes according to the query on particular scope
            Dim objectSearcher As Global.System.Management.ManagementObjectSearcher

            getProcessCollection = Nothing
            'Connect to the remote/local computers
            connectionOptions = New Global.System.Management.ConnectionOptions
            managementScope = New Global.System.Management.ManagementScope("\\" & stringMachineName & "\root\cimv2", connectionOptions)
            'initialize the object query with the wmi query to fetch the process
            objectQuery = New Global.System.Management.ObjectQuery(stringQuery)
            'Initialize the object searcher with the query and the scope
            objectSearcher = New Global.System.Management.ManagementObjectSearcher(managementScope, objectQuery)
            'finally get the process collection
            Try
                getProcessCollection = objectSearcher.Get()
            Catch ex As Exception
            End Try

        End Function

        Public Property ProcessID() As String
            Get
                Return stringProcessID
            End Get
            Set(ByVal Value As String)
                stringProcessID = Value
            End Set
        End Property
    End Class
    ''' <summary>
    ''' Runs the session and power actions on this machine through WindowsController. Command is
    ''' matched case-sensitively after trimming, and an unknown command does nothing.
    ''' </summary>
    Private Class System

        Public Function PerformAction(ByVal HostName As String, ByVal Command As String, ByVal CommandArgs As String) As ActionResult
            Try
                ' The return value stays Error in every case. The caller ignores it, and success
                ' is recorded only after the restart.
                PerformAction = ActionResult.Error
                Select Case Command.Trim.ToString
                    Case "LogOff"
                        ' Logs off the user from the computer.
                        WindowsController.ExitWindows(RestartOptions.LogOff, False)
                    Case "PowerOff"
                        ' Shuts down all processes, logs the user off,
                        ' closes the system and turns off the power. The system
                        ' must support the power-off feature.
                        WindowsController.ExitWindows(RestartOptions.PowerOff, False)
                    Case "Reboot"
                        ' Shuts down all processes, logs the user off,
                        ' closes the system and restarts the system.
                        WindowsController.ExitWindows(RestartOptions.Reboot, False)
                    Case "Shutdown"
                        ' Shuts down all processes, logs the user off
                        ' and closes the system.
                        WindowsController.ExitWindows(RestartOptions.ShutDown, False)
                    Case "Suspend"
                        ' Suspends the system (sleep state).
                        WindowsController.ExitWindows(RestartOptions.Suspend, False)
                    Case "Hibernate"
                        ' Suspends the system into hibernation (S4 state).
                        WindowsController.ExitWindows(RestartOptions.Hibernate, False)
                End Select
            Catch pe_e As PrivilegeException
                Logging.TextFileLogging(pe_e.ToString)
            Catch ex As Exception
                Logging.TextFileLogging(ex.ToString)
            End Try
        End Function
        ''' <summary>
        ''' Written before the action runs so the action survives a reboot or shutdown.
        ''' LogActionFromRegistryToDatabase reads it back on the next start.
        ''' </summary>
        Public Function LogActionToRegistry(ByVal sysAction As Action)
            WriteStringValue("HKEY_LOCAL_MACHINE\SOFTWARE\PelveNia\Actions\ID", sysAction.ID)
            WriteStringValue("HKEY_LOCAL_MACHINE\SOFTWARE\PelveNia\Actions\HostName", sysAction.HostName)
            WriteStringValue("HKEY_LOCAL_MACHINE\SOFTWARE\PelveNia\Actions\Type", sysAction.Type)
            WriteStringValue("HKEY_LOCAL_MACHINE\SOFTWARE\PelveNia\Actions\Command", sysAction.Command)
            WriteStringValue("HKEY_LOCAL_MACHINE\SOFTWARE\PelveNia\Actions\CommandArgs", sysAction.CommandArgs)
            WriteStringValue("HKEY_LOCAL_MACHINE\SOFTWARE\PelveNia\Actions\Result", sysAction.Result)
        End Function
        ''' <summary>
        ''' Returns False and leaves the key in place when any of the five values is missing. The
        ''' stored Result is not read: reaching this point is logged as Done.
        ''' </summary>
        Public Function LogActionFromRegistryToDatabase() As Boolean
            Dim strID As String = ""
            Dim strHostName As String = ""
            Dim strType As String = ""
            Dim strCommand As String = ""
            Dim strCommandArgs As String = ""
            If ReadValue("HKEY_LOCAL_MACHINE\SOFTWARE\PelveNia\Actions\ID", strID) = False Then
                Return False
            End If
            If ReadValue("HKEY_LOCAL_MACHINE\SOFTWARE\PelveNia\Actions\HostName", strHostName) = False Then
                Return False
            End If
            If ReadValue("HKEY_LOCAL_MACHINE\SOFTWARE\PelveNia\Actions\Type", strType) = False Then
                Return False
            End If
            If ReadValue("HKEY_LOCAL_MACHINE\SOFTWARE\PelveNia\Actions\Command", strCommand) = False Then
                Return False
            End If
            If ReadValue("HKEY_LOCAL_MACHINE\SOFTWARE\PelveNia\Actions\CommandArgs", strCommandArgs) = False Then
                Return False
            End If
            Dim DS As New DataSet
            Dim DT As DataTable = CreateStructure()
            Dim DRow As DataRow
            DRow = DT.NewRow()
            DRow.Item("ID") = strID
            DRow.Item("HostName") = strHostName
            DRow.Item("Type") = strType
            DRow.Item("Command") = strCommand
            DRow.Item("CommandArgs") = strCommandArgs
            DRow.Item("Result") = ActionResult.Done
            DT.Rows.Add(DRow)
            If DT.Rows.Count > 0 Then
                DS.Tables.Add(DT)
                Call Logging.LogActionResult(strHostName, CheckName, DS)
                ' Deleting the key stops the same action from being logged again on a later start.
                Call DeleteKey("SOFTWARE\PelveNia\", "Actions")
            End If
        End Function
    End Class
    ''' <summary>
    ''' Starts or stops the remote-support viewer through clsVNC.
    ''' </summary>
    Private Class VNC
        Public Function PerformAction(ByVal HostName As String, ByVal Command As String, ByVal CommandArgs As String) As ActionResult
            Using objVNC As clsVNC = New clsVNC()
                Try
                    PerformAction = ActionResult.Error
                    Select Case Command.Trim.ToUpper.ToString
                        Case "START"
                            Dim VNCPassword As String = ""
                            ' A password stored in the registry overrides the one in clsVNC.
                            ' Without a stored password, clsVNC's own Password is kept.
                            If ReadValue("HKEY_LOCAL_MACHINE\SOFTWARE\PelveNia\AddOn\VNC\Password", VNCPassword) = False Then
                                VNCPassword = objVNC.Password
                            End If
                            objVNC.Password = VNCPassword
                            objVNC.StartVNCServer()
                        Case "STOP"
                            objVNC.StopVNCServer()
                    End Select
                    ' Any ErrorMessage from clsVNC makes the action Error, for both start and
                    ' stop.
                    If objVNC.ErrorMessage <> "" Then
                        Logging.TextFileLogging(objVNC.ErrorMessage)
                        Exit Function
                    Else
                        PerformAction = ActionResult.Done
                    End If
                Catch ex As Exception
                    Logging.TextFileLogging(ex.ToString)
                End Try
            End Using
        End Function

    End Class

#End Region

#Region " Private Member Variables "
    Private ArrayAction As ArrayList = New ArrayList()
    ''' <summary>
    ''' Identifies these rows to Logging.LogActionResult.
    ''' </summary>
    Private Shared CheckName As String = "Action"
#End Region

#Region " Private Methods "

    Private Sub AddAction(ByVal oAction As Action)
        ArrayAction.Add(oAction)
    End Sub
    ''' <summary>
    ''' ID and Result are Short columns, so an ActionResult is stored as its numeric value.
    ''' </summary>
    Private Shared Function CreateStructure() As DataTable
        Dim Table As New DataTable
        ' Create the columns in the DataTable.
        Dim Col As DataColumn = New DataColumn("ID", GetType(Short))
        ' Add the new column to the table.
        Table.Columns.Add(Col)

        Col = New DataColumn("HostName", GetType(String))
        ' Add the new column to the table.
        Table.Columns.Add(Col)

        Col = New DataColumn("Type", GetType(String))
        ' Add the new column to the table.
        Table.Columns.Add(Col)

        Col = New DataColumn("Command", GetType(String))
        ' Add the new column to the table.
        Table.Columns.Add(Col)

        Col = New DataColumn("CommandArgs", GetType(String))
        ' Add the new column to the table.
        Table.Columns.Add(Col)

        Col = New DataColumn("Result", GetType(Short))
        ' Add the new column to the table.
        Table.Columns.Add(Col)

        Return Table
    End Function
#End Region

#Region " Public Methods "
    ''' <summary>
    ''' Each key is checked for the "**Error**" marker before it is read. An action missing any key
    ''' is skipped and the others still load. The loop is inclusive: a NoOfAction of 3 reads
    ''' Action_0 through Action_3. A value that CShort cannot convert throws and ends the whole
    ''' loop.
    ''' </summary>
    Public Function ReadActions(ByRef Doc As Global.System.Xml.XmlDocument)
        Dim strErrorMSG As String
        Dim bError As Boolean = False
        Dim shtStepCounter As Short
        Dim shtNumberOfActions As Short

        Try
            strErrorMSG = SearchParameter(Doc, "Actions", "NoOfAction")
            If strErrorMSG = "**Error**" Then
                bError = True
            End If

            If Not bError Then
                shtNumberOfActions = CShort(SearchParameter(Doc, "Actions", "NoOfAction"))

                For shtStepCounter = 0 To shtNumberOfActions
                    strErrorMSG = SearchParameter(Doc, "Action_" & shtStepCounter, "ID")
                    If strErrorMSG = "**Error**" Then
                        bError = True
                    End If
                    strErrorMSG = SearchParameter(Doc, "Action_" & shtStepCounter, "HostName")
                    If strErrorMSG = "**Error**" Then
                        bError = True
                    End If
                    strErrorMSG = SearchParameter(Doc, "Action_" & shtStepCounter, "Type")
                    If strErrorMSG = "**Error**" Then
                        bError = True
                    End If
                    strErrorMSG = SearchParameter(Doc, "Action_" & shtStepCounter, "Command")
                    If strErrorMSG = "**Error**" Then
                        bError = True
                    End If
                    strErrorMSG = SearchParameter(Doc, "Action_" & shtStepCounter, "CommandArgs")
                    If strErrorMSG = "**Error**" Then
                        bError = True
                    End If
                    If Not bError Then
                        Dim oAction As New Action
                        With oAction
                            .ID = CShort(SearchParameter(Doc, "Action_" & shtStepCounter, "ID"))
                            .HostName = SearchParameter(Doc, "Action_" & shtStepCounter, "HostName")
                            .Type = SearchParameter(Doc, "Action_" & shtStepCounter, "Type")
                            .Command = SearchParameter(Doc, "Action_" & shtStepCounter, "Command")
                            .CommandArgs = SearchParameter(Doc, "Action_" & shtStepCounter, "CommandArgs")
                            .Result = ActionResult.Wait
                        End With
                        AddAction(oAction)
                    End If
                    ' Reset so one bad action does not skip the actions after it.
                    bError = False
                Next shtStepCounter
            End If
        Catch ex As Exception
            Logging.TextFileLogging(ex.ToString)
        End Try
    End Function
    ''' <summary>
    ''' Runs every queued action and logs all results in one DataSet. The System action runs only
    ''' after that logging, because it may end the session or stop the machine.
    ''' </summary>
    Public Sub PerformAction()
        Try
            If ArrayAction.Count > 0 Then
                Dim DS As New DataSet
                Dim DT As DataTable = CreateStructure()
                Dim DRow As DataRow
                Dim PrivilegeActioun As Action = Nothing
                Dim srvActions As New Srvices
                Dim PrActions As New Process
                Dim sysActions As New System
                Dim vncAction As New VNC
                For Each nextAction As Action In ArrayAction
                    Select Case nextAction.Type.Trim
                        Case "Service"
                            ' Only an exact, case-sensitive "Start" starts the service. Any other
                            ' command stops it.
                            If String.Compare(nextAction.Command.Trim, "Start") = 0 Then
                                srvActions.ServiceAction = "StartService"
                            Else
                                srvActions.ServiceAction = "StopService"
                            End If
                            nextAction.Result = srvActions.PerformAction(nextAction.HostName, nextAction.Command, nextAction.CommandArgs)
                        Case "Process"
                            ' The process id is taken from CommandArgs.
                            PrActions.ProcessID = nextAction.CommandArgs
                            nextAction.Result = PrActions.PerformAction(nextAction.HostName, nextAction.Command, nextAction.CommandArgs)
                        Case "System"
                            ' A later System action replaces an earlier one, so only the last one
                            ' runs.
                            PrivilegeActioun = nextAction
                            nextAction.Result = ActionResult.Wait
                        Case "VNC"
                            nextAction.Result = vncAction.PerformAction(nextAction.HostName, nextAction.Command, nextAction.CommandArgs)
                    End Select

                    DRow = DT.NewRow()
                    DRow.Item("ID") = nextAction.ID
                    DRow.Item("HostName") = nextAction.HostName
                    DRow.Item("Type") = nextAction.Type
                    DRow.Item("Command") = nextAction.Command
                    DRow.Item("CommandArgs") = nextAction.CommandArgs
                    DRow.Item("Result") = nextAction.Result
                    DT.Rows.Add(DRow)
                Next
                If DT.Rows.Count > 0 Then
                    DS.Tables.Add(DT)
                    Call Logging.LogActionResult(m_HostName, CheckName, DS)
                End If
                ' The registry record is written before the action, so it exists if the machine
                ' goes down.
                If Not (PrivilegeActioun Is Nothing) Then
                    sysActions.LogActionToRegistry(PrivilegeActioun)
                    sysActions.PerformAction(PrivilegeActioun.HostName, PrivilegeActioun.Command, PrivilegeActioun.CommandArgs)
                End If
            End If
        Catch ex As Exception
            Logging.TextFileLogging(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Call this at startup to record the System action from before the restart.
    ''' </summary>
    Public Sub LogLastSystemAction()
        Try
            Dim sysAction As New System
            sysAction.LogActionFromRegistryToDatabase()
        Catch ex As Exception
            Logging.TextFileLogging(ex.ToString)
        End Try
    End Sub
#End Region

End Class
