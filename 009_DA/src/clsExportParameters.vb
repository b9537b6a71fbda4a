' Turns configuration rows from a database into XML fragments describing logging, notification,
' monitoring-check, add-on and action settings for one client. LoadExportData fills m_dSet with
' rows keyed by PlugName and Parameter. The builders read that shared DataSet through ReadValue,
' ReadArray and ValidateCheckForExport, and add one child element per setting through
' CreateAppendElement. LoadExportData and the HostName property should be set before any builder
' runs: with nothing loaded, the plug-in builders return bare elements and DBLogging falls back to
' the None layout. Each builder creates its own XmlDocument, so the returned elements are
' detached; the caller writes them out, except that Checks streams them straight to an
' XmlTextWriter.
Imports System.Xml
Imports clsDBTransaction

Public Class clsExportParameters
    ''' <summary>
    ''' Rows loaded by LoadExportData. Tables(0) must carry PlugName, Parameter and Value columns,
    ''' because the readers below look them up by those names. It stays Nothing until a load
    ''' succeeds.
    ''' </summary>
    Private m_dSet As DataSet = Nothing
    ''' <summary>
    ''' Client name reported for every Hostname setting and used to fetch and flag actions. It is
    ''' independent of the HostName argument given to LoadExportData.
    ''' </summary>
    Private m_HostName As String = ""

#Region "Declaring properties"
    ''' <summary>
    ''' Write-only. ReadValue answers any request for the key Hostname from this value instead of
    ''' the table, so exported Hostname elements carry what was set here, or the empty string if it
    ''' was never set.
    ''' </summary>
    Public WriteOnly Property HostName() As String
        Set(ByVal Value As String)
            m_HostName = Value
        End Set
    End Property
#End Region

#Region "Helper functions"
    ''' <summary>
    ''' Builds an element in the parent's own document and appends it, so parentNode must already
    ''' belong to a document; each builder passes the detached root it created. A Nothing innerText
    ''' leaves the element without text, while an empty string sets empty text. Callers also pass
    ''' Booleans and numbers, which VB converts to text such as "True" or "600" on the way in.
    ''' </summary>
    Private Function CreateAppendElement(ByVal parentNode As XmlNode, ByVal name As String, Optional ByVal innerText As String = Nothing) As XmlElement
        Dim createdElement As XmlElement = parentNode.OwnerDocument.CreateElement(name)
        If (Not (innerText) Is Nothing) Then
            createdElement.InnerText = innerText
        End If
        parentNode.AppendChild(createdElement)
        Return createdElement
    End Function

    ''' <summary>
    ''' Looks up one setting for one plug-in. Parameter and PlugName are both compared trimmed and
    ''' upper-cased, so a stored " checkseconds " matches "CheckSeconds", and the first matching row
    ''' in table order wins. With no match defaultValue comes back; callers that pass 10 * 60 or
    ''' False receive the text "600" or "False".
    ''' </summary>
    Private Function ReadValue(ByVal KeyName As String, ByVal PlugName As String, Optional ByVal defaultValue As String = "") As String
        Dim result As String = ""

        Try
            ' Handles the key Hostname for every plug-in by ignoring PlugName and the table, so a
            ' Hostname row in the data is never read.
            If KeyName.ToUpper.ToString = "HostName".ToUpper.ToString Then
                Return m_HostName
            End If

            ' Scans Rows directly rather than a DataView, so the filter and sort that ReadArray
            ' leaves on DefaultView have no effect here. Touching m_dSet before LoadExportData
            ' throws, and the catch below turns that into an empty result.
            For Each LRow As DataRow In m_dSet.Tables(0).Rows
                If LRow("Parameter").ToString.ToUpper.Trim = KeyName.ToUpper.Trim And LRow("PlugName").ToString.ToUpper.Trim = PlugName.ToUpper.Trim Then
                    ' The Object held in Value is converted to the String return type; a failed
                    ' conversion also ends in the catch.
                    Return LRow("Value")
                End If
            Next

            Return defaultValue
        Catch ex As Exception

        End Try

        ' Reached only after an exception, so it returns the empty string.
        Return result
    End Function

    ''' <summary>
    ''' Replaces m_dSet with the rows of a named configuration when ConfigurationName is non-empty,
    ''' otherwise with the rows stored for HostName. Returns True only when GetData completes
    ''' without throwing; on any failure the result stays False and m_dSet keeps its previous
    ''' contents, because the assignment never happens.
    ''' </summary>
    Public Function LoadExportData(ByVal HostName As String, ByVal ConfigurationName As String) As Boolean
        LoadExportData = False

        Try
            Dim clsDB As New clsDBTransaction

            ' A configuration name takes precedence; HostName is consulted only when
            ' ConfigurationName is the empty string.
            If ConfigurationName <> "" Then
                ' Doubling each single quote keeps the name inside the SQL string literal, so a'b
                ' becomes 'a''b'. The column is converted to varchar(100) before the comparison.
                m_dSet = clsDB.GetData("Select *  From ConfigType Where Convert(varchar(100),ConfigName)='" & Replace(ConfigurationName, "'", "''") & "'", "Data")
            Else
                ' Uses the same quote doubling for the host; here the stored host name is compared
                ' after conversion to varchar(50).
                m_dSet = clsDB.GetData("Select * From ClientConfig Where Convert(varchar(50),Hostname)='" & Replace(HostName, "'", "''") & "'", "Data")
            End If

            LoadExportData = True
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Returns every Value of one plug-in whose Parameter starts with Filter1, ordered by
    ''' Parameter. Returns Nothing when nothing matches or an error occurs. The order is textual, so
    ''' Host_10 sorts before Host_2. Callers that rebuild numbered names use the array position, not
    ''' the stored suffix. The filter and sort remain on the table's DefaultView after return.
    ''' </summary>
    Private Function ReadArray(ByVal Filter1 As String, ByVal PlugName As String) As String()
        Dim ResultValue As String() = Nothing

        Try
            Dim DVConfig As DataView = m_dSet.Tables(0).DefaultView
            With DVConfig
                ' LIKE with a trailing % makes this a prefix match: Filter1 "Task_" selects
                ' Task_0, Task_1 and any other parameter beginning with Task_.
                .RowFilter = "PlugName='" & PlugName & "' AND Parameter like '" & Filter1 & "%'"
                .Sort = "Parameter"
            End With
            ' The array grows by one slot per row, so after three rows it holds indexes 0 to 2
            ' with the values in view order.
            For Each R1 As DataRowView In DVConfig
                If ResultValue Is Nothing Then
                    ReDim ResultValue(0)
                Else
                    ReDim Preserve ResultValue(ResultValue.Length)
                End If
                ResultValue(ResultValue.Length - 1) = R1("Value")
            Next
            Return ResultValue
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns a 2 x Count array. Row 0 holds the first Count values whose Parameter starts with
    ''' Filter1 and row 1 the first Count values starting with Filter2, both sorted by Parameter, so
    ''' column i pairs the i-th entries of the two lists. If either list has fewer than Count rows,
    ''' indexing the view throws and Nothing is returned. A Count of -1 skips allocation and also
    ''' yields Nothing.
    ''' </summary>
    Private Function ReadArray(ByVal Filter1 As String, ByVal Filter2 As String, ByVal Count As Integer, ByVal PlugName As String) As String(,)
        Dim ResultValue As String(,) = Nothing

        Try
            Dim DVConfig As DataView = m_dSet.Tables(0).DefaultView
            With DVConfig
                .RowFilter = "PlugName='" & PlugName & "' AND Parameter like '" & Filter1 & "%'"
                .Sort = "Parameter"
            End With
            With DVConfig
                Dim StartLine As Integer = Count
                If StartLine <> -1 Then
                    ' Upper bounds of 1 and Count - 1 give two rows and Count columns; with Count
                    ' 3 the columns are 0, 1 and 2.
                    ReDim ResultValue(1, StartLine - 1)
                    ' Fills from the last column down: with Count 2, column 1 is written first
                    ' from the view's second row, then column 0 from its first.
                    While StartLine > 0
                        StartLine -= 1
                        ResultValue(0, StartLine) = DVConfig(StartLine).Item("value")
                    End While
                End If
            End With
            With DVConfig
                .RowFilter = ""
            End With
            With DVConfig
                ' Re-filters the same DefaultView for Filter2, so row 1 of the array allocated
                ' above is filled from the second prefix.
                .RowFilter = "PlugName='" & PlugName & "' AND Parameter like '" & Filter2 & "%'"
                .Sort = "Parameter"
            End With
            With DVConfig
                Dim StartLine As Integer = Count
                If StartLine <> -1 Then
                    While StartLine > 0
                        StartLine -= 1
                        ResultValue(1, StartLine) = DVConfig(StartLine).Item("value")
                    End While
                End If
            End With
            Return ResultValue
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
#End Region

#Region "Member DBLogging"
    ''' <summary>
    ''' Builds the DBLogging element from the DBLogging plug-in's DBLoggingType and DBLoggingEnabled
    ''' settings. A missing type is treated as None. An enabled flag that Boolean.TryParse cannot
    ''' read, including a missing one, becomes False. "Access" and "Oracle" are recognised but
    ''' produce no element, so the result is Nothing for them, as it is when a builder fails.
    ''' </summary>
    Public Function DBLogging() As XmlElement
        Dim PlugName As String = ""
        Dim DBLoggingEnabled As Boolean = False

        Dim result As XmlElement = Nothing

        Dim LoggingPlugName As String = "DBLogging"
        PlugName = ReadValue("DBLoggingType", LoggingPlugName)
        If PlugName = "" Then
            PlugName = "None"
        End If
        If Not Boolean.TryParse(ReadValue("DBLoggingEnabled", LoggingPlugName), DBLoggingEnabled) Then
            DBLoggingEnabled = False
        End If

        ' Any type other than the four listed falls to Case Else and exports the None layout.
        Select Case PlugName
            Case "MSSQL"
                'MSSQL
                result = MSSQLExport(DBLoggingEnabled)
            Case "MySQL"
                'MySQL
                result = MySQLExport(DBLoggingEnabled)
            Case "Access"
                'Access
            Case "Oracle"
                'Oracle
            Case Else
                'None
                result = NoneExport(DBLoggingEnabled)
        End Select

        Return result
    End Function

    ''' <summary>
    ''' Emits the enabled flag, the fixed type MSSQL and the six MSSQL connection settings of the
    ''' DBLogging plug-in. Each setting appears as its stored text, or empty when absent. The
    ''' element belongs to a fresh XmlDocument but is not attached to it; any exception yields
    ''' Nothing.
    ''' </summary>
    Private Function MSSQLExport(ByVal DBLoggingEnabled As Boolean) As XmlElement
        Dim PlugName As String
        Try
            PlugName = "DBLogging"
            Dim XdcExport As New XmlDocument
            Dim XmlElement As XmlElement = XdcExport.CreateElement("DBLogging")

            ' The Boolean arrives as the text "True" or "False".
            CreateAppendElement(XmlElement, "DBLoggingEnabled", DBLoggingEnabled)
            CreateAppendElement(XmlElement, "DBLoggingType", "MSSQL")
            CreateAppendElement(XmlElement, "MSSQLServerName", ReadValue("MSSQLServerName", PlugName))
            CreateAppendElement(XmlElement, "MSSQLDatabase", ReadValue("MSSQLDatabase", PlugName))
            CreateAppendElement(XmlElement, "MSSQLLogin", ReadValue("MSSQLLogin", PlugName))
            CreateAppendElement(XmlElement, "MSSQLPassword", ReadValue("MSSQLPassword", PlugName))
            CreateAppendElement(XmlElement, "MSSQLUseIntegratedSecurity", ReadValue("MSSQLUseIntegratedSecurity", PlugName))
            CreateAppendElement(XmlElement, "MSSQLStayConnected", ReadValue("MSSQLStayConnected", PlugName))

            Return XmlElement
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Same layout as MSSQLExport but with the MySQL settings, which have no integrated-security
    ''' entry; missing settings become empty elements.
    ''' </summary>
    Private Function MySQLExport(ByVal DBLoggingEnabled As Boolean) As XmlElement
        Dim PlugName As String
        Try
            PlugName = "DBLogging"
            Dim XdcExport As New XmlDocument
            Dim XmlElement As XmlElement = XdcExport.CreateElement("DBLogging")

            CreateAppendElement(XmlElement, "DBLoggingEnabled", DBLoggingEnabled)
            CreateAppendElement(XmlElement, "DBLoggingType", "MySQL")
            CreateAppendElement(XmlElement, "MySQLServerName", ReadValue("MySQLServerName", PlugName))
            CreateAppendElement(XmlElement, "MySQLDatabase", ReadValue("MySQLDatabase", PlugName))
            CreateAppendElement(XmlElement, "MySQLLogin", ReadValue("MySQLLogin", PlugName))
            CreateAppendElement(XmlElement, "MySQLPassword", ReadValue("MySQLPassword", PlugName))
            CreateAppendElement(XmlElement, "MySQLStayConnected", ReadValue("MySQLStayConnected", PlugName))

            Return XmlElement
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Minimal layout carrying only the enabled flag and the type None. No table values are read,
    ''' so it also works before LoadExportData.
    ''' </summary>
    Private Function NoneExport(ByVal DBLoggingEnabled As Boolean) As XmlElement
        Try
            Dim XdcExport As New XmlDocument
            Dim XmlElement As XmlElement = XdcExport.CreateElement("DBLogging")

            CreateAppendElement(XmlElement, "DBLoggingEnabled", DBLoggingEnabled)
            CreateAppendElement(XmlElement, "DBLoggingType", "None")

            Return XmlElement
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
#End Region

#Region "Member Notification"
    ''' <summary>
    ''' Routes a notification type name to its builder; any value not listed reaches End Function
    ''' and returns Nothing.
    ''' </summary>
    Public Function Notification(ByVal NotificationType As String) As XmlElement
        Select Case NotificationType
            Case "NotificationRules"
                Return NotificationRules()
            Case "NotificationEMail"
                Return EMail()
            Case "NotificationNETSEND"
                Return NETSEND()
            Case "NotificationScript"
                Return Script()
            Case "NotificationSMS"
                Return SMS()
        End Select
    End Function

    ''' <summary>
    ''' Exports the rule, timeout and log file settings of NotificationRules. When the plug-in has
    ''' no rows at all, the bare root element is returned without children, which differs from the
    ''' Nothing returned after an exception.
    ''' </summary>
    Private Function NotificationRules() As XmlElement
        Dim PlugName As String

        Try
            PlugName = "NotificationRules"
            Dim XdcExport As New XmlDocument
            Dim XmlElement As XmlElement = XdcExport.CreateElement("NotificationRules")


            If ValidateCheckForExport(PlugName) = False Then
                Return XmlElement
            End If

            ' Output names differ from stored parameter names here: NotificationRule becomes Rule
            ' and NotificationTimeOut becomes TimeOut.
            CreateAppendElement(XmlElement, "Rule", ReadValue("NotificationRule", PlugName))
            CreateAppendElement(XmlElement, "TimeOut", ReadValue("NotificationTimeOut", PlugName))
            CreateAppendElement(XmlElement, "LoggingFile", ReadValue("LoggingFile", PlugName))

            Return XmlElement
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Maps the SMTP-prefixed settings of NotificationEMail to shorter element names, for example
    ''' SMTPSenderAddress to SenderAddress, while SMTPServer and SMTPAuthenticated keep their names.
    ''' An exception is swallowed and the function returns Nothing.
    ''' </summary>
    Private Function EMail() As XmlElement
        Dim PlugName As String

        Try
            PlugName = "NotificationEMail"
            Dim XdcExport As New XmlDocument
            Dim XmlElement As XmlElement = XdcExport.CreateElement("NotificationEMail")

            If ValidateCheckForExport(PlugName) = False Then Return XmlElement

            CreateAppendElement(XmlElement, "Enabled", ReadValue("SMTPEnabled", PlugName))
            CreateAppendElement(XmlElement, "SenderAddress", ReadValue("SMTPSenderAddress", PlugName))
            CreateAppendElement(XmlElement, "SenderName", ReadValue("SMTPSenderName", PlugName))
            CreateAppendElement(XmlElement, "ReceiverAddress", ReadValue("SMTPReceiverAddress", PlugName))
            CreateAppendElement(XmlElement, "SMTPServer", ReadValue("SMTPServer", PlugName))
            CreateAppendElement(XmlElement, "SMTPAuthenticated", ReadValue("SMTPAuthenticated", PlugName))
            CreateAppendElement(XmlElement, "AuthUsername", ReadValue("SMTPAuthUsername", PlugName))
            CreateAppendElement(XmlElement, "AuthPassword", ReadValue("SMTPAuthPassword", PlugName))

            Return XmlElement
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Exports the SMS notification settings; only SMSEnabled is renamed, to Enabled.
    ''' </summary>
    Private Function SMS() As XmlElement
        Dim PlugName As String

        Try
            PlugName = "NotificationSMS"
            Dim XdcExport As New XmlDocument
            Dim XmlElement As XmlElement = XdcExport.CreateElement("NotificationSMS")

            If ValidateCheckForExport(PlugName) = False Then Return XmlElement

            CreateAppendElement(XmlElement, "Enabled", ReadValue("SMSEnabled", PlugName))
            CreateAppendElement(XmlElement, "SMSUserName", ReadValue("SMSUserName", PlugName))
            CreateAppendElement(XmlElement, "SMSPassword", ReadValue("SMSPassword", PlugName))
            CreateAppendElement(XmlElement, "SMSAPIID", ReadValue("SMSAPIID", PlugName))
            CreateAppendElement(XmlElement, "SMSReceiverNumber", ReadValue("SMSReceiverNumber", PlugName))

            Return XmlElement
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Exports the two settings of NotificationNETSEND under the names Enabled and ReceiverAddress.
    ''' </summary>
    Private Function NETSEND() As XmlElement
        Dim PlugName As String

        Try
            PlugName = "NotificationNETSEND"
            Dim XdcExport As New XmlDocument
            Dim XmlElement As XmlElement = XdcExport.CreateElement("NotificationNETSEND")

            If ValidateCheckForExport(PlugName) = False Then Return XmlElement

            CreateAppendElement(XmlElement, "Enabled", ReadValue("NETSENDEnabled", PlugName))
            CreateAppendElement(XmlElement, "ReceiverAddress", ReadValue("NETSENDReceiverAddress", PlugName))

            Return XmlElement
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Exports the script notification settings; only ScriptEnabled is renamed, to Enabled.
    ''' </summary>
    Private Function Script() As XmlElement
        Dim PlugName As String

        Try
            PlugName = "NotificationScript"
            Dim XdcExport As New XmlDocument
            Dim XmlElement As XmlElement = XdcExport.CreateElement("NotificationScript")

            If ValidateCheckForExport(PlugName) = False Then Return XmlElement

            CreateAppendElement(XmlElement, "Enabled", ReadValue("ScriptEnabled", PlugName))
            CreateAppendElement(XmlElement, "ScriptPath", ReadValue("ScriptPath", PlugName))
            CreateAppendElement(XmlElement, "ScriptArguments", ReadValue("ScriptArguments", PlugName))
            CreateAppendElement(XmlElement, "ScriptCRLFSymbol", ReadValue("ScriptCRLFSymbol", PlugName))

            Return XmlElement
        Catch ex As Exception

        End Try
    End Function
#End Region

#Region "Member Checks"
    ''' <summary>
    ''' Writes one check element to oXW for each row of dSet, in row order, by matching the row's
    ''' upper-cased PluginName against the known check names. Names that match nothing are skipped,
    ''' and a name listed twice is written twice. Because the value is not trimmed, a name with
    ''' surrounding spaces matches no case. The checks read m_dSet, not dSet, so LoadExportData must
    ''' have run first.
    ''' </summary>
    Public Sub Checks(ByVal dSet As DataSet, ByRef oXW As Xml.XmlTextWriter)
        Dim LXE As Object = Nothing
        For Each LRow As DataRow In dSet.Tables(0).Rows
            Select Case LRow("PluginName").ToString.ToUpper
                ' "CheckPing".ToUpper is compared with the upper-cased row value, which makes the
                ' match case-insensitive: checkping and CHECKPING both select CheckPing.
                Case "CheckPing".ToUpper
                    ' Each builder returns a detached element, and WriteTo serialises it, with its
                    ' children, into the writer at the current position.
                    CheckPing.WriteTo(oXW)
                Case "CheckHttp".ToUpper
                    CheckHttp.WriteTo(oXW)
                Case "CheckFTP".ToUpper
                    CheckFTP.WriteTo(oXW)
                Case "CheckMSSQL".ToUpper
                    CheckMSSQL.WriteTo(oXW)
                Case "CheckMySQL".ToUpper
                    CheckMySQL.WriteTo(oXW)
                Case "CheckOracle".ToUpper
                    CheckOracle.WriteTo(oXW)
                Case "CheckSMTP".ToUpper
                    CheckSMTP.WriteTo(oXW)
                Case "CheckPOP3".ToUpper
                    CheckPOP3.WriteTo(oXW)
                Case "CheckIMAP4".ToUpper
                    CheckIMAP4.WriteTo(oXW)
                Case "CheckDisk".ToUpper
                    CheckDisk.WriteTo(oXW)
                Case "CheckCPU".ToUpper
                    CheckCPU.WriteTo(oXW)
                Case "CheckPageFaults".ToUpper
                    CheckPageFaults.WriteTo(oXW)
                Case "CheckMemory".ToUpper
                    CheckMemory.WriteTo(oXW)
                Case "CheckNetwork".ToUpper
                    CheckNetwork.WriteTo(oXW)
                Case "CheckNumOfProcesses".ToUpper
                    CheckNumOfProcesses.WriteTo(oXW)
                Case "CheckFolderChanges".ToUpper
                    CheckFolderChanges.WriteTo(oXW)
                Case "CheckSQLSec".ToUpper
                    CheckSQLSec.WriteTo(oXW)
                Case "CheckAdminGroup".ToUpper
                    CheckAdminGroup.WriteTo(oXW)
                Case "CheckMalwareProcess".ToUpper
                    CheckMalwareProcess.WriteTo(oXW)
                Case "CheckEvent".ToUpper
                    CheckEvent.WriteTo(oXW)
                Case "CheckServices".ToUpper
                    CheckServices.WriteTo(oXW)
                Case "CheckInstalledSW".ToUpper
                    CheckInstalledSW.WriteTo(oXW)
                Case "CheckScript".ToUpper
                    CheckScript.WriteTo(oXW)
                Case "CheckSchedTasks".ToUpper
                    CheckSchedTasks.WriteTo(oXW)
                Case "CheckNTBackup".ToUpper
                    CheckNTBackup.WriteTo(oXW)
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Exports the common check header and the ping host list. Every check writes the same six
    ''' header elements first. CheckSeconds defaults to "600", and CheckEnabled, LoggingEnabled,
    ''' NotifyEnabled and SMSNotifyEnable default to "False"; Hostname always comes from the
    ''' HostName property. When CheckPing has no rows at all, only the empty CheckPing element is
    ''' returned.
    ''' </summary>
    Private Function CheckPing() As XmlElement
        Dim PlugName As String

        Try
            PlugName = "CheckPing"
            Dim XdcExport As New XmlDocument
            Dim XmlElement As XmlElement = XdcExport.CreateElement("CheckPing")
            Dim LHosts() As String

            If ValidateCheckForExport(PlugName) = False Then Return XmlElement

            ' The default 10 * 60 reaches the XML as the text "600".
            CreateAppendElement(XmlElement, "CheckSeconds", ReadValue("CheckSeconds", PlugName, 10 * 60))
            CreateAppendElement(XmlElement, "CheckEnabled", ReadValue("CheckEnabled", PlugName, False))
            CreateAppendElement(XmlElement, "LoggingEnabled", ReadValue("LoggingEnabled", PlugName, False))
            CreateAppendElement(XmlElement, "NotifyEnabled", ReadValue("NotifyEnabled", PlugName, False))
            CreateAppendElement(XmlElement, "SMSNotifyEnable", ReadValue("SMSNotifyEnable", PlugName, False))
            CreateAppendElement(XmlElement, "Hostname", ReadValue("Hostname", PlugName))

            ' The hosts are the values of every parameter starting with Host_, in textual order.
            ' With no hosts, neither NumOfHosts nor any Host_ element is written.
            LHosts = ReadArray("Host_", PlugName)
            If Not LHosts Is Nothing Then
                Dim LInt As Integer = LHosts.Length
                ' The count comes before the hosts, which are written from the highest index down:
                ' three hosts give NumOfHosts 3, then Host_2, Host_1 and Host_0.
                CreateAppendElement(XmlElement, "NumOfHosts", LInt)
                While LInt > 0
                    CreateAppendElement(XmlElement, "Host_" & LInt - 1, LHosts(LInt - 1))
                    LInt -= 1
                End While
            End If

            Return XmlElement
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Exports the HTTP check header, the URL and status pairs, and the proxy settings. CountUrl is
    ''' read as text and converted to Integer; a non-numeric value throws, the exception is
    ''' swallowed and the function returns Nothing.
    ''' </summary>
    Private Function CheckHttp() As XmlElement
        Dim PlugName As String

        Try
            Dim lProxySrv As String
            Dim lProxyPort As String
            Dim lProxyAuth As String
            Dim lProxyUser As String
            Dim lProxyPwd As String

            Dim LCount As Integer
            Dim LCountStr As String

            PlugName = "CheckHttp"
            Dim XdcExport As New XmlDocument
            Dim XmlElement As XmlElement = XdcExport.CreateElement("CheckHttp")

            If ValidateCheckForExport(PlugName) = False Then Return XmlElement

            CreateAppendElement(XmlElement, "CheckSeconds", ReadValue("CheckSeconds", PlugName, 10 * 60))
            CreateAppendElement(XmlElement, "CheckEnabled", ReadValue("CheckEnabled", PlugName, False))
            CreateAppendElement(XmlElement, "LoggingEnabled", ReadValue("LoggingEnabled", PlugName, False))
            CreateAppendElement(XmlElement, "NotifyEnabled", ReadValue("NotifyEnabled", PlugName, False))
            CreateAppendElement(XmlElement, "SMSNotifyEnable", ReadValue("SMSNotifyEnable", PlugName, False))
            CreateAppendElement(XmlElement, "Hostname", ReadValue("Hostname", PlugName))

            LCountStr = ReadValue("CountUrl", PlugName)
            If LCountStr = "" Then
                LCount = 0
            Else
                LCount = LCountStr
            End If
            ' Any non-zero count is treated as true. With CountUrl 2 the pairs come out as Url1,
            ' StatusUrl1, Url0, StatusUrl0, followed by CountUrl 2.
            If LCount Then
                Dim LUrls(,) As String = ReadArray("Url", "StatusUrl", LCount, PlugName)
                ' ReadArray returns Nothing when fewer than LCount rows match either prefix; then
                ' no pair is written, but CountUrl still is.
                If Not LUrls Is Nothing Then
                    Dim LInt As Integer = LCount
                    While LInt > 0
                        LInt -= 1
                        CreateAppendElement(XmlElement, "Url" & LInt, LUrls(0, LInt))
                        CreateAppendElement(XmlElement, "StatusUrl" & LInt, LUrls(1, LInt))
                    End While
                End If
                CreateAppendElement(XmlElement, "CountUrl", LCount)
            End If

            lProxySrv = ReadValue("Proxy", PlugName)
            ' Only the three texts None, Browser Settings and Manually produce a Proxy element;
            ' any other or missing value leaves the proxy settings out entirely.
            If lProxySrv = "None" Then
                CreateAppendElement(XmlElement, "Proxy", "None")
            End If
            If lProxySrv = "Browser Settings" Then
                CreateAppendElement(XmlElement, "Proxy", "Browser Settings")
            End If

            If lProxySrv = "Manually" Then
                CreateAppendElement(XmlElement, "Proxy", "Manually")

                ' lProxySrv is reused here for the address. Each manual setting is written only
                ' when it is non-empty.
                lProxySrv = ReadValue("ProxyAddress", PlugName, "")
                If lProxySrv <> "" Then
                    CreateAppendElement(XmlElement, "ProxyAddress", lProxySrv)
                End If

                lProxyPort = ReadValue("ProxyPort", PlugName, "")
                If lProxyPort <> "" Then
                    CreateAppendElement(XmlElement, "ProxyPort", lProxyPort)
                End If

                lProxyAuth = ReadValue("ProxyAuthenticated", PlugName, "")
                ' Any non-empty ProxyAuthenticated text, including False, writes Authenticated and
                ' then the user and password when present.
                If lProxyAuth <> "" Then
                    CreateAppendElement(XmlElement, "Authenticated", lProxyAuth)

                    lProxyUser = ReadValue("ProxyUser", PlugName, "")
                    If lProxyUser <> "" Then
                        CreateAppendElement(XmlElement, "ProxyUser", lProxyUser)
                    End If

                    lProxyPwd = ReadValue("ProxyPassword", PlugName, "")
                    If lProxyPwd <> "" Then
                        CreateAppendElement(XmlElement, "ProxyPassword", lProxyPwd)
                    End If
                End If
            End If

            Return XmlElement
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Exports the FTP check: the common header plus the server, user and password settings, empty
    ''' when absent.
    ''' </summary>
    Private Function CheckFTP() As XmlElement
        Dim PlugName As String

        Try
            PlugName = "CheckFTP"
            Dim XdcExport As New XmlDocument
            Dim XmlElement As XmlElement = XdcExport.CreateElement("CheckFTP")

            If ValidateCheckForExport(PlugName) = False Then Return XmlElement

            CreateAppendElement(XmlElement, "CheckSeconds", ReadValue("CheckSeconds", PlugName, 10 * 60))
            CreateAppendElement(XmlElement, "CheckEnabled", ReadValue("CheckEnabled", PlugName, False))
            CreateAppendElement(XmlElement, "LoggingEnabled", ReadValue("LoggingEnabled", PlugName, False))
            CreateAppendElement(XmlElement, "NotifyEnabled", ReadValue("NotifyEnabled", PlugName, False))
            CreateAppendElement(XmlElement, "SMSNotifyEnable", ReadValue("SMSNotifyEnable", PlugName, False))
            CreateAppendElement(XmlElement, "Hostname", ReadValue("Hostname", PlugName))
            CreateAppendElement(XmlElement, "FTPServerNameStr", ReadValue("FTPServerNameStr", PlugName))
            CreateAppendElement(XmlElement, "FTPUserNameStr", ReadValue("FTPUserNameStr", PlugName))
            CreateAppendElement(XmlElement, "FTPPasswordStr", ReadValue("FTPPasswordStr", PlugName))

            Return XmlElement
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Exports the SQL Server check. UseWindowsAuthentication falls back to the text False, while
    ''' server, timeout, user and password become empty elements when absent.
    ''' </summary>
    Private Function CheckMSSQL() As XmlElement
        Dim PlugName As String

        Try
            PlugName = "CheckMSSQL"

            Dim XdcExport As New XmlDocument
            Dim XmlElement As XmlElement = XdcExport.CreateElement("CheckMSSQL")

            If ValidateCheckForExport(PlugName) = False Then Return XmlElement

            CreateAppendElement(XmlElement, "CheckSeconds", ReadValue("CheckSeconds", PlugName, 10 * 60))
            CreateAppendElement(XmlElement, "CheckEnabled", ReadValue("CheckEnabled", PlugName, False))
            CreateAppendElement(XmlElement, "LoggingEnabled", ReadValue("LoggingEnabled", PlugName, False))
            CreateAppendElement(XmlElement, "NotifyEnabled", ReadValue("NotifyEnabled", PlugName, False))
            CreateAppendElement(XmlElement, "SMSNotifyEnable", ReadValue("SMSNotifyEnable", PlugName, False))
            CreateAppendElement(XmlElement, "Hostname", ReadValue("Hostname", PlugName))
            CreateAppendElement(XmlElement, "DatabaseServer", ReadValue("DatabaseServer", PlugName))
            CreateAppendElement(XmlElement, "UseWindowsAuthentication", ReadValue("UseWindowsAuthentication", PlugName, "False"))
            CreateAppendElement(XmlElement, "ConnectionTimeout", ReadValue("ConnectionTimeout", PlugName))
            CreateAppendElement(XmlElement, "UserName", ReadValue("UserName", PlugName))
            CreateAppendElement(XmlElement, "Password", ReadValue("Password", PlugName))

            Return XmlElement
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Exports the MySQL check with server, user and password after the common header.
    ''' </summary>
    Private Function CheckMySQL() As XmlElement
        Dim PlugName As String

        Try
            PlugName = "CheckMySQL"

            Dim XdcExport As New XmlDocument
            Dim XmlElement As XmlElement = XdcExport.CreateElement("CheckMySQL")

            If ValidateCheckForExport(PlugName) = False Then Return XmlElement

            CreateAppendElement(XmlElement, "CheckSeconds", ReadValue("CheckSeconds", PlugName, 10 * 60))
            CreateAppendElement(XmlElement, "CheckEnabled", ReadValue("CheckEnabled", PlugName, False))
            CreateAppendElement(XmlElement, "LoggingEnabled", ReadValue("LoggingEnabled", PlugName, False))
            CreateAppendElement(XmlElement, "NotifyEnabled", ReadValue("NotifyEnabled", PlugName, False))
            CreateAppendElement(XmlElement, "SMSNotifyEnable", ReadValue("SMSNotifyEnable", PlugName, False))
            CreateAppendElement(XmlElement, "Hostname", ReadValue("Hostname", PlugName))
            CreateAppendElement(XmlElement, "DBServerName", ReadValue("DBServerName", PlugName))
            CreateAppendElement(XmlElement, "UserName", ReadValue("UserName", PlugName))
            CreateAppendElement(XmlElement, "Password", ReadValue("Password", PlugName))

            Return XmlElement
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Same layout as CheckMySQL, read from the CheckOracle plug-in.
    ''' </summary>
    Private Function CheckOracle() As XmlElement
        Dim PlugName As String

        Try
            PlugName = "CheckOracle"
            Dim XdcExport As New XmlDocument
            Dim XmlElement As XmlElement = XdcExport.CreateElement("CheckOracle")

            If ValidateCheckForExport(PlugName) = False Then Return XmlElement

            CreateAppendElement(XmlElement, "CheckSeconds", ReadValue("CheckSeconds", PlugName, 10 * 60))
            CreateAppendElement(XmlElement, "CheckEnabled", ReadValue("CheckEnabled", PlugName, False))
            CreateAppendElement(XmlElement, "LoggingEnabled", ReadValue("LoggingEnabled", PlugName, False))
            CreateAppendElement(XmlElement, "NotifyEnabled", ReadValue("NotifyEnabled", PlugName, False))
            CreateAppendElement(XmlElement, "SMSNotifyEnable", ReadValue("SMSNotifyEnable", PlugName, False))
            CreateAppendElement(XmlElement, "Hostname", ReadValue("Hostname", PlugName))
            CreateAppendElement(XmlElement, "DBServerName", ReadValue("DBServerName", PlugName))
            CreateAppendElement(XmlElement, "UserName", ReadValue("UserName", PlugName))
            CreateAppendElement(XmlElement, "Password", ReadValue("Password", PlugName))

            Return XmlElement
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Exports the SMTP check. SMTPAuthenticated defaults to False and the credentials to empty
    ''' text, so all twelve elements appear whenever the plug-in has rows.
    ''' </summary>
    Private Function CheckSMTP() As XmlElement
        Dim PlugName As String

        Try
            PlugName = "CheckSMTP"
            Dim XdcExport As New XmlDocument
            Dim XmlElement As XmlElement = XdcExport.CreateElement("CheckSMTP")

            If ValidateCheckForExport(PlugName) = False Then Return XmlElement

            CreateAppendElement(XmlElement, "CheckSeconds", ReadValue("CheckSeconds", PlugName, 10 * 60))
            CreateAppendElement(XmlElement, "CheckEnabled", ReadValue("CheckEnabled", PlugName, False))
            CreateAppendElement(XmlElement, "LoggingEnabled", ReadValue("LoggingEnabled", PlugName, False))
            CreateAppendElement(XmlElement, "NotifyEnabled", ReadValue("NotifyEnabled", PlugName, False))
            CreateAppendElement(XmlElement, "SMSNotifyEnable", ReadValue("SMSNotifyEnable", PlugName, False))
            CreateAppendElement(XmlElement, "Hostname", ReadValue("Hostname", PlugName))
            CreateAppendElement(XmlElement, "SmtpServer", ReadValue("SmtpServer", PlugName))
            CreateAppendElement(XmlElement, "EmailFrom", ReadValue("EmailFrom", PlugName))
            CreateAppendElement(XmlElement, "EmailTo", ReadValue("EmailTo", PlugName))
            CreateAppendElement(XmlElement, "SMTPAuthenticated", ReadValue("SMTPAuthenticated", PlugName, False))
            CreateAppendElement(XmlElement, "SMTPAuthUsername", ReadValue("SMTPAuthUsername", PlugName, ""))
            CreateAppendElement(XmlElement, "SMTPAuthPassword", ReadValue("SMTPAuthPassword", PlugName, ""))

            Return XmlElement
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Exports the POP3 check with server, user and password after the common header.
    ''' </summary>
    Private Function CheckPOP3() As XmlElement
        Dim PlugName As String

        Try
            PlugName = "CheckPOP3"

            Dim XdcExport As New XmlDocument
            Dim XmlElement As XmlElement = XdcExport.CreateElement("CheckPOP3")

            If ValidateCheckForExport(PlugName) = False Then Return XmlElement

            CreateAppendElement(XmlElement, "CheckSeconds", ReadValue("CheckSeconds", PlugName, 10 * 60))
            CreateAppendElement(XmlElement, "CheckEnabled", ReadValue("CheckEnabled", PlugName, False))
            CreateAppendElement(XmlElement, "LoggingEnabled", ReadValue("LoggingEnabled", PlugName, False))
            CreateAppendElement(XmlElement, "NotifyEnabled", ReadValue("NotifyEnabled", PlugName, False))
            CreateAppendElement(XmlElement, "SMSNotifyEnable", ReadValue("SMSNotifyEnable", PlugName, False))
            CreateAppendElement(XmlElement, "Hostname", ReadValue("Hostname", PlugName))
            CreateAppendElement(XmlElement, "POP3ServerNameStr", ReadValue("POP3ServerNameStr", PlugName))
            CreateAppendElement(XmlElement, "POP3UserNameStr", ReadValue("POP3UserNameStr", PlugName))
            CreateAppendElement(XmlElement, "POP3PasswordStr", ReadValue("POP3PasswordStr", PlugName))

            Return XmlElement
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Exports the IMAP4 check with server, user and password after the common header.
    ''' </summary>
    Private Function CheckIMAP4() As XmlElement
        Dim PlugName As String
        Try
            PlugName = "CheckIMAP4"

            Dim XdcExport As New XmlDocument
            Dim XmlElement As XmlElement = XdcExport.CreateElement("CheckIMAP4")

            If ValidateCheckForExport(PlugName) = False Then Return XmlElement

            CreateAppendElement(XmlElement, "CheckSeconds", ReadValue("CheckSeconds", PlugName, 10 * 60))
            CreateAppendElement(XmlElement, "CheckEnabled", ReadValue("CheckEnabled", PlugName, False))
            CreateAppendElement(XmlElement, "LoggingEnabled", ReadValue("LoggingEnabled", PlugName, False))
            CreateAppendElement(XmlElement, "NotifyEnabled", ReadValue("NotifyEnabled", PlugName, False))
            CreateAppendElement(XmlElement, "SMSNotifyEnable", ReadValue("SMSNotifyEnable", PlugName, False))
            CreateAppendElement(XmlElement, "Hostname", ReadValue("Hostname", PlugName))
            CreateAppendElement(XmlElement, "Imap4ServerNameStr", ReadValue("Imap4ServerNameStr", PlugName))
            CreateAppendElement(XmlElement, "Imap4UserNameStr", ReadValue("Imap4UserNameStr", PlugName))
            CreateAppendElement(XmlElement, "Imap4PasswordStr", ReadValue("Imap4PasswordStr", PlugName))

            Return XmlElement
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Exports the disk check's type and threshold after the common header.
    ''' </summary>
    Private Function CheckDisk() As XmlElement
        Dim PlugName As String

        Try
            PlugName = "CheckDisk"

            Dim XdcExport As New XmlDocument
            Dim XmlElement As XmlElement = XdcExport.CreateElement("CheckDisk")

            If ValidateCheckForExport(PlugName) = False Then Return XmlElement

            CreateAppendElement(XmlElement, "CheckSeconds", ReadValue("CheckSeconds", PlugName, 10 * 60))
            CreateAppendElement(XmlElement, "CheckEnabled", ReadValue("CheckEnabled", PlugName, False))
            CreateAppendElement(XmlElement, "LoggingEnabled", ReadValue("LoggingEnabled", PlugName, False))
            CreateAppendElement(XmlElement, "NotifyEnabled", ReadValue("NotifyEnabled", PlugName, False))
            CreateAppendElement(XmlElement, "SMSNotifyEnable", ReadValue("SMSNotifyEnable", PlugName, False))
            CreateAppendElement(XmlElement, "Hostname", ReadValue("Hostname", PlugName))
            CreateAppendElement(XmlElement, "CheckType", ReadValue("CheckType", PlugName))
            CreateAppendElement(XmlElement, "CheckThreshold", ReadValue("CheckThreshold", PlugName))

            Return XmlElement
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' CPU check, with the same type and threshold pair as CheckDisk.
    ''' </summary>
    Private Function CheckCPU() As XmlElement
        Dim PlugName As String

        Try
            PlugName = "CheckCPU"

            Dim XdcExport As New XmlDocument
            Dim XmlElement As XmlElement = XdcExport.CreateElement("CheckCPU")

            If ValidateCheckForExport(PlugName) = False Then Return XmlElement

            CreateAppendElement(XmlElement, "CheckSeconds", ReadValue("CheckSeconds", PlugName, 10 * 60))
            CreateAppendElement(XmlElement, "CheckEnabled", ReadValue("CheckEnabled", PlugName, False))
            CreateAppendElement(XmlElement, "LoggingEnabled", ReadValue("LoggingEnabled", PlugName, False))
            CreateAppendElement(XmlElement, "NotifyEnabled", ReadValue("NotifyEnabled", PlugName, False))
            CreateAppendElement(XmlElement, "SMSNotifyEnable", ReadValue("SMSNotifyEnable", PlugName, False))
            CreateAppendElement(XmlElement, "Hostname", ReadValue("Hostname", PlugName))
            CreateAppendElement(XmlElement, "CheckType", ReadValue("CheckType", PlugName))
            CreateAppendElement(XmlElement, "CheckThreshold", ReadValue("CheckThreshold", PlugName))

            Return XmlElement
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Page-fault check with separate warning and error thresholds.
    ''' </summary>
    Private Function CheckPageFaults() As XmlElement
        Dim PlugName As String

        Try
            PlugName = "CheckPageFaults"

            Dim XdcExport As New XmlDocument
            Dim XmlElement As XmlElement = XdcExport.CreateElement("CheckPageFaults")

            If ValidateCheckForExport(PlugName) = False Then Return XmlElement

            CreateAppendElement(XmlElement, "CheckSeconds", ReadValue("CheckSeconds", PlugName, 10 * 60))
            CreateAppendElement(XmlElement, "CheckEnabled", ReadValue("CheckEnabled", PlugName, False))
            CreateAppendElement(XmlElement, "LoggingEnabled", ReadValue("LoggingEnabled", PlugName, False))
            CreateAppendElement(XmlElement, "NotifyEnabled", ReadValue("NotifyEnabled", PlugName, False))
            CreateAppendElement(XmlElement, "SMSNotifyEnable", ReadValue("SMSNotifyEnable", PlugName, False))
            CreateAppendElement(XmlElement, "Hostname", ReadValue("Hostname", PlugName))
            CreateAppendElement(XmlElement, "CheckWarningThreshold", ReadValue("CheckWarningThreshold", PlugName))
            CreateAppendElement(XmlElement, "CheckErrorThreshold", ReadValue("CheckErrorThreshold", PlugName))

            Return XmlElement
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Memory check; the threshold is written before the type, the reverse of CheckDisk's order.
    ''' </summary>
    Private Function CheckMemory() As XmlElement
        Dim PlugName As String

        Try
            PlugName = "CheckMemory"

            Dim XdcExport As New XmlDocument
            Dim XmlElement As XmlElement = XdcExport.CreateElement("CheckMemory")

            If ValidateCheckForExport(PlugName) = False Then Return XmlElement

            CreateAppendElement(XmlElement, "CheckSeconds", ReadValue("CheckSeconds", PlugName, 10 * 60))
            CreateAppendElement(XmlElement, "CheckEnabled", ReadValue("CheckEnabled", PlugName, False))
            CreateAppendElement(XmlElement, "LoggingEnabled", ReadValue("LoggingEnabled", PlugName, False))
            CreateAppendElement(XmlElement, "NotifyEnabled", ReadValue("NotifyEnabled", PlugName, False))
            CreateAppendElement(XmlElement, "SMSNotifyEnable", ReadValue("SMSNotifyEnable", PlugName, False))
            CreateAppendElement(XmlElement, "Hostname", ReadValue("Hostname", PlugName))
            CreateAppendElement(XmlElement, "MemoryThreshold", ReadValue("MemoryThreshold", PlugName))
            CreateAppendElement(XmlElement, "MemoryCheckType", ReadValue("MemoryCheckType", PlugName))

            Return XmlElement
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Network check with type and threshold after the header.
    ''' </summary>
    Private Function CheckNetwork() As XmlElement
        Dim PlugName As String

        Try
            PlugName = "CheckNetwork"

            Dim XdcExport As New XmlDocument
            Dim XmlElement As XmlElement = XdcExport.CreateElement("CheckNetwork")

            If ValidateCheckForExport(PlugName) = False Then Return XmlElement

            CreateAppendElement(XmlElement, "CheckSeconds", ReadValue("CheckSeconds", PlugName, 10 * 60))
            CreateAppendElement(XmlElement, "CheckEnabled", ReadValue("CheckEnabled", PlugName, False))
            CreateAppendElement(XmlElement, "LoggingEnabled", ReadValue("LoggingEnabled", PlugName, False))
            CreateAppendElement(XmlElement, "NotifyEnabled", ReadValue("NotifyEnabled", PlugName, False))
            CreateAppendElement(XmlElement, "SMSNotifyEnable", ReadValue("SMSNotifyEnable", PlugName, False))
            CreateAppendElement(XmlElement, "Hostname", ReadValue("Hostname", PlugName))
            CreateAppendElement(XmlElement, "CheckType", ReadValue("CheckType", PlugName))
            CreateAppendElement(XmlElement, "CheckThreshold", ReadValue("CheckThreshold", PlugName))

            Return XmlElement
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Process-count check; the error threshold comes before the warning threshold.
    ''' </summary>
    Private Function CheckNumOfProcesses() As XmlElement
        Dim PlugName As String

        Try
            PlugName = "CheckNumOfProcesses"

            Dim XdcExport As New XmlDocument
            Dim XmlElement As XmlElement = XdcExport.CreateElement("CheckNumOfProcesses")

            If ValidateCheckForExport(PlugName) = False Then Return XmlElement

            CreateAppendElement(XmlElement, "CheckSeconds", ReadValue("CheckSeconds", PlugName, 10 * 60))
            CreateAppendElement(XmlElement, "CheckEnabled", ReadValue("CheckEnabled", PlugName, False))
            CreateAppendElement(XmlElement, "LoggingEnabled", ReadValue("LoggingEnabled", PlugName, False))
            CreateAppendElement(XmlElement, "NotifyEnabled", ReadValue("NotifyEnabled", PlugName, False))
            CreateAppendElement(XmlElement, "SMSNotifyEnable", ReadValue("SMSNotifyEnable", PlugName, False))
            CreateAppendElement(XmlElement, "Hostname", ReadValue("Hostname", PlugName))
            CreateAppendElement(XmlElement, "ErrorThreshold", ReadValue("ErrorThreshold", PlugName))
            CreateAppendElement(XmlElement, "WarningThreshold", ReadValue("WarningThreshold", PlugName))

            Return XmlElement
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Exports the folder-change check: nine FileCheck flags, then one FoldersArray element per
    ''' folder and one FilePatternsArray element per pattern. These repeat under the same name, with
    ''' no count element, in the textual order of their parameters. When none are stored, no such
    ''' element appears.
    ''' </summary>
    Private Function CheckFolderChanges() As XmlElement
        Dim PlugName As String

        Try
            PlugName = "CheckFolderChanges"

            Dim XdcExport As New XmlDocument
            Dim XmlElement As XmlElement = XdcExport.CreateElement("CheckFolderChanges")

            If ValidateCheckForExport(PlugName) = False Then Return XmlElement

            CreateAppendElement(XmlElement, "CheckSeconds", ReadValue("CheckSeconds", PlugName, 10 * 60))
            CreateAppendElement(XmlElement, "CheckEnabled", ReadValue("CheckEnabled", PlugName, False))
            CreateAppendElement(XmlElement, "LoggingEnabled", ReadValue("LoggingEnabled", PlugName, False))
            CreateAppendElement(XmlElement, "NotifyEnabled", ReadValue("NotifyEnabled", PlugName, False))
            CreateAppendElement(XmlElement, "SMSNotifyEnable", ReadValue("SMSNotifyEnable", PlugName, False))
            CreateAppendElement(XmlElement, "Hostname", ReadValue("Hostname", PlugName))
            CreateAppendElement(XmlElement, "FileCheckAttributes", ReadValue("FileCheckAttributes", PlugName))
            CreateAppendElement(XmlElement, "FileCheckCreationTime", ReadValue("FileCheckCreationTime", PlugName))
            CreateAppendElement(XmlElement, "FileCheckDirectoryName", ReadValue("FileCheckDirectoryName", PlugName))
            CreateAppendElement(XmlElement, "FileCheckFileName", ReadValue("FileCheckFileName", PlugName))
            CreateAppendElement(XmlElement, "FileCheckLastAccess", ReadValue("FileCheckLastAccess", PlugName))
            CreateAppendElement(XmlElement, "FileCheckLastWrite", ReadValue("FileCheckLastWrite", PlugName))
            CreateAppendElement(XmlElement, "FileCheckSecurity", ReadValue("FileCheckSecurity", PlugName))
            CreateAppendElement(XmlElement, "FileCheckSize", ReadValue("FileCheckSize", PlugName))
            CreateAppendElement(XmlElement, "FileCheckIncludeSubdirectories", ReadValue("FileCheckIncludeSubdirectories", PlugName))

            Dim Folders() As String = ReadArray("FoldersArray", PlugName)
            If Not Folders Is Nothing Then
                Dim Folder As String
                For Each Folder In Folders
                    CreateAppendElement(XmlElement, "FoldersArray", Folder)
                Next
            End If

            Dim FilePatterns() As String
            FilePatterns = ReadArray("FilePatternsArray", PlugName)
            If Not FilePatterns Is Nothing Then
                Dim FilePtrn As String
                For Each FilePtrn In FilePatterns
                    CreateAppendElement(XmlElement, "FilePatternsArray", FilePtrn)
                Next
            End If

            Return XmlElement
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' SQL security check, with a single threshold after the header.
    ''' </summary>
    Private Function CheckSQLSec() As XmlElement
        Dim PlugName As String

        Try
            PlugName = "CheckSQLSec"

            Dim XdcExport As New XmlDocument
            Dim XmlElement As XmlElement = XdcExport.CreateElement("CheckSQLSec")

            If ValidateCheckForExport(PlugName) = False Then Return XmlElement

            CreateAppendElement(XmlElement, "CheckSeconds", ReadValue("CheckSeconds", PlugName, 10 * 60))
            CreateAppendElement(XmlElement, "CheckEnabled", ReadValue("CheckEnabled", PlugName, False))
            CreateAppendElement(XmlElement, "LoggingEnabled", ReadValue("LoggingEnabled", PlugName, False))
            CreateAppendElement(XmlElement, "NotifyEnabled", ReadValue("NotifyEnabled", PlugName, False))
            CreateAppendElement(XmlElement, "SMSNotifyEnable", ReadValue("SMSNotifyEnable", PlugName, False))
            CreateAppendElement(XmlElement, "Hostname", ReadValue("Hostname", PlugName))
            CreateAppendElement(XmlElement, "CheckThreshold", ReadValue("CheckThreshold", PlugName))

            Return XmlElement
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Exports the admin-group check. Members are written in ascending order as MemberArray_0,
    ''' MemberArray_1 and so on, then NumOfMembers with the count (0 when there are none), and
    ''' finally AutoFix.
    ''' </summary>
    Private Function CheckAdminGroup() As XmlElement
        Dim PlugName As String

        Try
            PlugName = "CheckAdminGroup"

            Dim XdcExport As New XmlDocument
            Dim XmlElement As XmlElement = XdcExport.CreateElement("CheckAdminGroup")
            If ValidateCheckForExport(PlugName) = False Then Return XmlElement

            CreateAppendElement(XmlElement, "CheckSeconds", ReadValue("CheckSeconds", PlugName, 10 * 60))
            CreateAppendElement(XmlElement, "CheckEnabled", ReadValue("CheckEnabled", PlugName, False))
            CreateAppendElement(XmlElement, "LoggingEnabled", ReadValue("LoggingEnabled", PlugName, False))
            CreateAppendElement(XmlElement, "NotifyEnabled", ReadValue("NotifyEnabled", PlugName, False))
            CreateAppendElement(XmlElement, "SMSNotifyEnable", ReadValue("SMSNotifyEnable", PlugName, False))
            CreateAppendElement(XmlElement, "Hostname", ReadValue("Hostname", PlugName))
            Dim LStrings() As String = ReadArray("MemberArray_", PlugName)
            If Not (LStrings Is Nothing) Then
                Dim LInt As Integer
                For LInt = 0 To LStrings.Length - 1
                    CreateAppendElement(XmlElement, "MemberArray_" & LInt, LStrings(LInt))
                Next
                CreateAppendElement(XmlElement, "NumOfMembers", LStrings.Length)
            Else
                CreateAppendElement(XmlElement, "NumOfMembers", 0)
            End If
            CreateAppendElement(XmlElement, "AutoFix", ReadValue("AutoFix", PlugName))

            Return XmlElement
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Exports the malware-process check. NumOfMalwareProcess comes first (0 when nothing is
    ''' stored), then the Malware_ entries from the highest index down.
    ''' </summary>
    Private Function CheckMalwareProcess() As XmlElement
        Dim PlugName As String

        Try
            PlugName = "CheckMalwareProcess"
            Dim XdcExport As New XmlDocument
            Dim XmlElement As XmlElement = XdcExport.CreateElement("CheckMalwareProcess")

            If ValidateCheckForExport(PlugName) = False Then Return XmlElement

            CreateAppendElement(XmlElement, "CheckSeconds", ReadValue("CheckSeconds", PlugName, 10 * 60))
            CreateAppendElement(XmlElement, "CheckEnabled", ReadValue("CheckEnabled", PlugName, False))
            CreateAppendElement(XmlElement, "LoggingEnabled", ReadValue("LoggingEnabled", PlugName, False))
            CreateAppendElement(XmlElement, "NotifyEnabled", ReadValue("NotifyEnabled", PlugName, False))
            CreateAppendElement(XmlElement, "SMSNotifyEnable", ReadValue("SMSNotifyEnable", PlugName, False))
            CreateAppendElement(XmlElement, "Hostname", ReadValue("Hostname", PlugName))
            Dim LStrings() As String = ReadArray("Malware_", PlugName)
            If Not (LStrings Is Nothing) Then
                Dim LInt As Integer = LStrings.Length
                CreateAppendElement(XmlElement, "NumOfMalwareProcess", LInt)
                While LInt > 0
                    CreateAppendElement(XmlElement, "Malware_" & LInt - 1, LStrings(LInt - 1))
                    LInt -= 1
                End While
            Else
                CreateAppendElement(XmlElement, "NumOfMalwareProcess", 0)
            End If

            Return XmlElement
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Exports the event-log check. EventFiltersNumber is written as stored, then converted to
    ''' Integer to decide how many filter pairs to read; a non-numeric count throws and the function
    ''' returns Nothing.
    ''' </summary>
    Private Function CheckEvent() As XmlElement
        Dim PlugName As String

        Try
            Dim LCount As Integer
            PlugName = "CheckEvent"
            Dim LCountStr As String

            Dim XdcExport As New XmlDocument
            Dim XmlElement As XmlElement = XdcExport.CreateElement("CheckEvent")

            If ValidateCheckForExport(PlugName) = False Then Return XmlElement

            CreateAppendElement(XmlElement, "CheckSeconds", ReadValue("CheckSeconds", PlugName, 10 * 60))
            CreateAppendElement(XmlElement, "CheckEnabled", ReadValue("CheckEnabled", PlugName, False))
            CreateAppendElement(XmlElement, "LoggingEnabled", ReadValue("LoggingEnabled", PlugName, False))
            CreateAppendElement(XmlElement, "NotifyEnabled", ReadValue("NotifyEnabled", PlugName, False))
            CreateAppendElement(XmlElement, "SMSNotifyEnable", ReadValue("SMSNotifyEnable", PlugName, False))
            CreateAppendElement(XmlElement, "Hostname", ReadValue("Hostname", PlugName))
            CreateAppendElement(XmlElement, "ManualRecovery", ReadValue("ManualRecovery", PlugName))
            CreateAppendElement(XmlElement, "EventFilterLogic", ReadValue("EventFilterLogic", PlugName))
            CreateAppendElement(XmlElement, "EventFiltersNumber", ReadValue("EventFiltersNumber", PlugName))

            LCount = 0
            ' Read again from the table rather than taken from the element written above; an empty
            ' value means no filters.
            LCountStr = ReadValue("EventFiltersNumber", PlugName)
            If LCountStr = "" Then
                LCount = 0
            Else
                LCount = LCountStr
            End If

            If LCount <> 0 Then
                ' Pairs EventFilters_0_i with EventFilters_1_i by position after sorting. With a
                ' count of 2 the output order is EventFilters_0_1, EventFilters_1_1,
                ' EventFilters_0_0, EventFilters_1_0.
                Dim LString(,) As String = ReadArray("EventFilters_0_", "EventFilters_1_", LCount, PlugName)
                If Not (LString Is Nothing) Then
                    Dim LInt As Integer = LCount
                    While LInt > 0
                        LInt -= 1

                        CreateAppendElement(XmlElement, "EventFilters_0_" & LInt, LString(0, LInt))
                        CreateAppendElement(XmlElement, "EventFilters_1_" & LInt, LString(1, LInt))
                    End While
                End If
            End If

            Return XmlElement
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Exports the services check with its service pairs. NumOfService defaults to "0", which
    ''' converts to 0 and skips the pairs.
    ''' </summary>
    Private Function CheckServices() As XmlElement
        Dim PlugName As String

        Try
            Dim LCount As Integer
            PlugName = "CheckServices"

            Dim XdcExport As New XmlDocument
            Dim XmlElement As XmlElement = XdcExport.CreateElement("CheckServices")

            If ValidateCheckForExport(PlugName) = False Then Return XmlElement

            CreateAppendElement(XmlElement, "CheckSeconds", ReadValue("CheckSeconds", PlugName, 10 * 60))
            CreateAppendElement(XmlElement, "CheckEnabled", ReadValue("CheckEnabled", PlugName, False))
            CreateAppendElement(XmlElement, "LoggingEnabled", ReadValue("LoggingEnabled", PlugName, False))
            CreateAppendElement(XmlElement, "NotifyEnabled", ReadValue("NotifyEnabled", PlugName, False))
            CreateAppendElement(XmlElement, "SMSNotifyEnable", ReadValue("SMSNotifyEnable", PlugName, False))
            CreateAppendElement(XmlElement, "Hostname", ReadValue("Hostname", PlugName, ""))
            CreateAppendElement(XmlElement, "AutoServiceStopNotify", ReadValue("AutoServiceStopNotify", PlugName, False))

            ' The String result of ReadValue is converted to Integer on assignment.
            LCount = ReadValue("NumOfService", PlugName, 0)
            If LCount <> 0 Then
                Dim LString(,) As String = ReadArray("ServiceArray_0_", "ServiceArray_1_", LCount, PlugName)
                If Not (LString Is Nothing) Then
                    Dim LInt As Integer = LCount
                    While LInt > 0
                        LInt -= 1
                        CreateAppendElement(XmlElement, "ServiceArray_0_" & LInt, LString(0, LInt))
                        CreateAppendElement(XmlElement, "ServiceArray_1_" & LInt, LString(1, LInt))
                    End While
                End If
            End If
            ' Written as the last index rather than the count: three services give NumOfService 2,
            ' and none gives -1.
            CreateAppendElement(XmlElement, "NumOfService", LCount - 1)

            Return XmlElement
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Exports the installed-software entries in ascending order. NumOfSW holds the last index, so
    ''' two entries give 1 and none gives -1. It is written before the entries, which are followed
    ''' by FilterMSPatch and AutoFix.
    ''' </summary>
    Private Function CheckInstalledSW() As XmlElement
        Dim PlugName As String

        Try
            PlugName = "CheckInstalledSW"

            Dim XdcExport As New XmlDocument
            Dim XmlElement As XmlElement = XdcExport.CreateElement("CheckInstalledSW")

            If ValidateCheckForExport(PlugName) = False Then Return XmlElement

            CreateAppendElement(XmlElement, "CheckSeconds", ReadValue("CheckSeconds", PlugName, 10 * 60))
            CreateAppendElement(XmlElement, "CheckEnabled", ReadValue("CheckEnabled", PlugName, False))
            CreateAppendElement(XmlElement, "LoggingEnabled", ReadValue("LoggingEnabled", PlugName, False))
            CreateAppendElement(XmlElement, "NotifyEnabled", ReadValue("NotifyEnabled", PlugName, False))
            CreateAppendElement(XmlElement, "SMSNotifyEnable", ReadValue("SMSNotifyEnable", PlugName, False))
            CreateAppendElement(XmlElement, "Hostname", ReadValue("Hostname", PlugName, ""))
            Dim LSW() As String = ReadArray("SWArray_", PlugName)
            If Not LSW Is Nothing Then
                CreateAppendElement(XmlElement, "NumOfSW", LSW.Length - 1)
                Dim LInt As Integer
                For LInt = 0 To LSW.Length - 1
                    CreateAppendElement(XmlElement, "SWArray_" & LInt, LSW(LInt))
                Next
            Else
                CreateAppendElement(XmlElement, "NumOfSW", -1)
            End If
            CreateAppendElement(XmlElement, "FilterMSPatch", ReadValue("FilterMSPatch", PlugName, ""))
            CreateAppendElement(XmlElement, "AutoFix", ReadValue("AutoFix", PlugName))

            Return XmlElement
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Exports the script check's file name and alias after the header.
    ''' </summary>
    Private Function CheckScript() As XmlElement
        Dim PlugName As String

        Try
            PlugName = "CheckScript"

            Dim XdcExport As New XmlDocument
            Dim XmlElement As XmlElement = XdcExport.CreateElement("CheckScript")

            If ValidateCheckForExport(PlugName) = False Then Return XmlElement

            CreateAppendElement(XmlElement, "CheckSeconds", ReadValue("CheckSeconds", PlugName, 10 * 60))
            CreateAppendElement(XmlElement, "CheckEnabled", ReadValue("CheckEnabled", PlugName, False))
            CreateAppendElement(XmlElement, "LoggingEnabled", ReadValue("LoggingEnabled", PlugName, False))
            CreateAppendElement(XmlElement, "NotifyEnabled", ReadValue("NotifyEnabled", PlugName, False))
            CreateAppendElement(XmlElement, "SMSNotifyEnable", ReadValue("SMSNotifyEnable", PlugName, False))
            CreateAppendElement(XmlElement, "Hostname", ReadValue("Hostname", PlugName, ""))
            CreateAppendElement(XmlElement, "Check1FileName", ReadValue("Check1FileName", PlugName))
            CreateAppendElement(XmlElement, "Check1Alias", ReadValue("Check1Alias", PlugName))

            Return XmlElement
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Exports the scheduled-task check: NumOfExcludedTask with the count (0 when there are none),
    ''' then the Task_ entries from the highest index down.
    ''' </summary>
    Private Function CheckSchedTasks() As XmlElement
        Dim PlugName As String

        Try
            Dim LStrings() As String
            PlugName = "CheckSchedTasks"

            Dim XdcExport As New XmlDocument
            Dim XmlElement As XmlElement = XdcExport.CreateElement("CheckSchedTasks")
            If ValidateCheckForExport(PlugName) = False Then Return XmlElement

            CreateAppendElement(XmlElement, "CheckSeconds", ReadValue("CheckSeconds", PlugName, 10 * 60))
            CreateAppendElement(XmlElement, "CheckEnabled", ReadValue("CheckEnabled", PlugName, False))
            CreateAppendElement(XmlElement, "LoggingEnabled", ReadValue("LoggingEnabled", PlugName, False))
            CreateAppendElement(XmlElement, "NotifyEnabled", ReadValue("NotifyEnabled", PlugName, False))
            CreateAppendElement(XmlElement, "SMSNotifyEnable", ReadValue("SMSNotifyEnable", PlugName, False))
            CreateAppendElement(XmlElement, "Hostname", ReadValue("Hostname", PlugName))
            LStrings = ReadArray("Task_", PlugName)
            If Not LStrings Is Nothing Then
                Dim LInt As Integer = LStrings.Length
                CreateAppendElement(XmlElement, "NumOfExcludedTask", LInt)
                While LInt > 0
                    CreateAppendElement(XmlElement, "Task_" & LInt - 1, LStrings(LInt - 1))
                    LInt -= 1
                End While
            Else
                CreateAppendElement(XmlElement, "NumOfExcludedTask", 0)
            End If

            Return XmlElement
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Exports the backup check. CheckHour and CheckMinutes default to 2 and 0, written as text,
    ''' and the keywords follow KeywordCount from the highest index down.
    ''' </summary>
    Private Function CheckNTBackup() As XmlElement
        Dim PlugName As String

        Try
            PlugName = "CheckNTBackup"
            Dim LStrings() As String
            Dim XdcExport As New XmlDocument
            Dim XmlElement As XmlElement = XdcExport.CreateElement("CheckNTBackup")

            If ValidateCheckForExport(PlugName) = False Then Return XmlElement

            CreateAppendElement(XmlElement, "CheckSeconds", ReadValue("CheckSeconds", PlugName, 10 * 60))
            CreateAppendElement(XmlElement, "CheckEnabled", ReadValue("CheckEnabled", PlugName, False))
            CreateAppendElement(XmlElement, "LoggingEnabled", ReadValue("LoggingEnabled", PlugName, False))
            CreateAppendElement(XmlElement, "NotifyEnabled", ReadValue("NotifyEnabled", PlugName, False))
            CreateAppendElement(XmlElement, "SMSNotifyEnable", ReadValue("SMSNotifyEnable", PlugName, False))
            CreateAppendElement(XmlElement, "Hostname", ReadValue("Hostname", PlugName))

            CreateAppendElement(XmlElement, "Path", ReadValue("Path", PlugName, ""))
            CreateAppendElement(XmlElement, "CheckHour", ReadValue("CheckHour", PlugName, 2))
            CreateAppendElement(XmlElement, "CheckMinutes", ReadValue("CheckMinutes", PlugName, 0))
            LStrings = ReadArray("Keyword_", PlugName)
            If Not LStrings Is Nothing Then
                Dim LInt As Integer = LStrings.Length
                CreateAppendElement(XmlElement, "KeywordCount", LInt)
                While LInt > 0
                    CreateAppendElement(XmlElement, "Keyword_" & LInt - 1, LStrings(LInt - 1))
                    LInt -= 1
                End While
            Else
                CreateAppendElement(XmlElement, "KeywordCount", 0)
            End If

            Return XmlElement
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Tells a builder whether its plug-in has any row. A new DataView is used, so ReadArray's
    ''' filter on DefaultView is neither applied here nor disturbed. With m_dSet Nothing the answer
    ''' is False; with no matching rows, execution reaches End Function and the Boolean default,
    ''' False, is returned.
    ''' </summary>
    Private Function ValidateCheckForExport(ByVal PlugName As String) As Boolean
        If Not m_dSet Is Nothing Then
            Dim DView As New DataView(m_dSet.Tables(0))
            ' Only the argument is trimmed; the stored PlugName is compared as it is.
            DView.RowFilter = " PlugName ='" & PlugName.Trim.ToString & "'"
            If DView.Count > 0 Then Return True
        Else
            Return False
        End If
    End Function
#End Region

#Region "Member AddOn"
    ''' <summary>
    ''' Routes an add-on name to its builder; any other name returns Nothing.
    ''' </summary>
    Public Function AddOn(ByVal AddOnName As String) As XmlElement
        If AddOnName = "AssetMgmt" Then
            Return AssetMgmt()
        ElseIf AddOnName = "VNC" Then
            Return VNC()
        ElseIf AddOnName = "ImportConfiguration" Then
            Return ImportConfiguration()
        End If
    End Function

    ''' <summary>
    ''' Exports the VNC add-on's password and startup flag; the plug-in name doubles as the element
    ''' name.
    ''' </summary>
    Private Function VNC() As XmlElement
        Dim PlugName As String

        Try
            PlugName = "VNC"
            Dim XdcExport As New XmlDocument
            Dim XmlElement As XmlElement = XdcExport.CreateElement(PlugName)

            If ValidateCheckForExport(PlugName) = False Then Return XmlElement

            CreateAppendElement(XmlElement, "Password", ReadValue("Password", PlugName))
            CreateAppendElement(XmlElement, "RunOnStartup", ReadValue("RunOnStartup", PlugName))

            Return XmlElement
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Exports the asset-management add-on: five check flags, each followed by its interval, with
    ''' no defaults.
    ''' </summary>
    Private Function AssetMgmt() As XmlElement
        Dim PlugName As String

        Try
            PlugName = "AssetMgmt"
            Dim XdcExport As New XmlDocument
            Dim XmlElement As XmlElement = XdcExport.CreateElement(PlugName)

            If ValidateCheckForExport(PlugName) = False Then Return XmlElement

            CreateAppendElement(XmlElement, "Hostname", ReadValue("Hostname", PlugName))
            CreateAppendElement(XmlElement, "HardwareCheck", ReadValue("HardwareCheck", PlugName))
            CreateAppendElement(XmlElement, "HardwareCheckSeconds", ReadValue("HardwareCheckSeconds", PlugName))
            CreateAppendElement(XmlElement, "SoftwareCheck", ReadValue("SoftwareCheck", PlugName))
            CreateAppendElement(XmlElement, "SoftwareCheckSeconds", ReadValue("SoftwareCheckSeconds", PlugName))
            CreateAppendElement(XmlElement, "ProcessesCheck", ReadValue("ProcessesCheck", PlugName))
            CreateAppendElement(XmlElement, "ProcessesCheckSeconds", ReadValue("ProcessesCheckSeconds", PlugName))
            CreateAppendElement(XmlElement, "ServicesCheck", ReadValue("ServicesCheck", PlugName))
            CreateAppendElement(XmlElement, "ServicesCheckSeconds", ReadValue("ServicesCheckSeconds", PlugName))
            CreateAppendElement(XmlElement, "MediumValueCheck", ReadValue("MediumValueCheck", PlugName))
            CreateAppendElement(XmlElement, "MediumValueCheckSeconds", ReadValue("MediumValueCheckSeconds", PlugName))

            Return XmlElement
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Exports the configuration-import add-on. Unlike the checks, CheckSeconds and CheckEnabled
    ''' have no defaults, so missing values give empty elements.
    ''' </summary>
    Private Function ImportConfiguration() As XmlElement
        Dim PlugName As String

        Try
            PlugName = "ImportConfiguration"
            Dim XdcExport As New XmlDocument
            Dim XmlElement As XmlElement = XdcExport.CreateElement(PlugName)

            If ValidateCheckForExport(PlugName) = False Then Return XmlElement

            CreateAppendElement(XmlElement, "CheckSeconds", ReadValue("CheckSeconds", PlugName))
            CreateAppendElement(XmlElement, "CheckEnabled", ReadValue("CheckEnabled", PlugName))
            CreateAppendElement(XmlElement, "Hostname", ReadValue("Hostname", PlugName))
            CreateAppendElement(XmlElement, "ConfigServer", ReadValue("ConfigServer", PlugName))
            CreateAppendElement(XmlElement, "ForceAtStartup", ReadValue("ForceAtStartup", PlugName))
            CreateAppendElement(XmlElement, "DefaultConfiguration", ReadValue("DefaultConfiguration", PlugName))

            Return XmlElement
        Catch ex As Exception

        End Try
    End Function

#End Region

#Region "Member Actions"
    ''' <summary>
    ''' Public entry point that accepts only the text Action; other values return Nothing. The call
    ''' inside resolves to the parameterless overload below.
    ''' </summary>
    Public Function Actions(ByVal Action As String) As XmlElement
        Select Case Action
            Case "Action"
                Return Actions()

        End Select
    End Function

    ''' <summary>
    ''' Lists the pending actions for the HostName property's client as Action_0, Action_1 and so
    ''' on, each with ID, HostName, Type, Command and CommandArgs. After the list comes NoOfAction,
    ''' which holds the last index, so three actions give 2. No rows, or a Nothing DataSet, yield an
    ''' empty Actions element and no update.
    ''' </summary>
    Private Function Actions() As XmlElement
        Try
            Dim PlugName As String = "Actions"
            Dim XdcExport As New XmlDocument
            Dim XmlRootElement As XmlElement = XdcExport.CreateElement("Actions")
            Dim clsMF As New ActionManager
            Dim dSet As DataSet = clsMF.GetActions(m_HostName)
            Dim I As Short

            If Not dSet Is Nothing AndAlso dSet.Tables(0).Rows.Count > 0 Then
                I = 0
                ' Each row gets its own child element, built in the same document and appended to
                ' the root in row order.
                For Each LRow As DataRow In dSet.Tables(0).Rows
                    Dim XEDetails As XmlElement = XdcExport.CreateElement("Action_" & I)
                    CreateAppendElement(XEDetails, "ID", LRow("ID"))
                    CreateAppendElement(XEDetails, "HostName", LRow("HostName"))
                    CreateAppendElement(XEDetails, "Type", LRow("Type"))
                    CreateAppendElement(XEDetails, "Command", LRow("Command"))
                    CreateAppendElement(XEDetails, "CommandArgs", LRow("CommandArgs"))
                    XmlRootElement.AppendChild(XEDetails)
                    I += 1
                Next
                CreateAppendElement(XmlRootElement, "NoOfAction", I - 1)
                ' Runs only after every row has been exported; an exception while building skips
                ' this update and the function returns Nothing.
                ActionManager.UpdateIsSentToClient(m_HostName)
            End If

            Return XmlRootElement
        Catch ex As Exception

        End Try
    End Function
#End Region

End Class
