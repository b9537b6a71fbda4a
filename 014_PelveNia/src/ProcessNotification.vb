' Decides from a check's current and previous status whether an alert should go out, then passes
' the subject and message to the enabled notification channels. The decision depends on the shared
' NotifProcEngObj's Rule and TimeOut settings. The five module-level objects must have their
' parameters read or defaulted before any call, which the worker does at startup.
' ProcessNotificationEngine sends through the log file, e-mail, NET SEND and script channels,
' while ProcessNotificationEngineSMS makes the same decision and sends only by SMS. Errors go to
' the event log rather than being thrown.
Option Strict Off
Module ProcessNotification

    ''' <summary>
    ''' Shared by both engines: Rule selects when failures notify, TimeOut sets the repeat interval
    ''' for rule 3, and LoggingFile enables the log channel.
    ''' </summary>
    Public NotifProcEngObj As New Notifications.NotifClasses.ProcessEngine
    Public EmailNotifObj As New Notifications.NotifClasses.EMail
    Public SMSNotifObj As New Notifications.NotifClasses.SMS
    Public NETSENDNotifObj As New Notifications.NotifClasses.NETSEND
    Public ScriptNotifObj As New Notifications.NotifClasses.Script

    Public Sub ProcessNotificationEngine(ByVal Hostname As String, ByVal CheckName As String, ByVal Result As Integer, ByVal PreviousStatus As Integer, ByVal LastNotification As Date, ByVal MessageString As String, Optional ByVal DontEvaluatePreviousResult As Boolean = False)

        ' Subject is "host - check" plus a status suffix, e.g. "web01 - Ping: CRITICAL" for result
        ' 2.
        Dim Subject As String = Hostname & " - " & CheckName
        'Evaluate the message type: recovery, warning, critical, server down (in case of command line applications)
        'AND IF THE PreviousResult LIKE HostMonitor.PreviousResult THEN SEND THE NOTIFICATION
        'ELSE EVALUATE LOW PERIODICITY AND SEND NOTIFICATION IF PASSED CONDITIONS ARE VERIFIED

        Try
            Dim MustNotify As Boolean = False
            ' A success notifies only as a recovery from a non-zero previous status, and never
            ' under rule 1.
            If Result = 0 Then
                If PreviousStatus <> 0 Then
                    If NotifProcEngObj.Rule <> 1 Then 'If NOT "Notify when status changes" 
                        MustNotify = True
                        Subject = Subject & ": RECOVERY"
                    End If
                End If
            Else
                ' Results other than 1 or 2 get no suffix but still go through the rule.
                If Result = 1 Then Subject = Subject & ": WARNING"
                If Result = 2 Then Subject = Subject & ": CRITICAL"
                ' Rule is compared as text here and as a number above; a rule outside 1 to 3 never
                ' notifies for a failure.
                Select Case NotifProcEngObj.Rule
                    Case "1" 'Notify when status changes
                        MustNotify = True
                    Case "2" 'Notify when status changes from successfull to failed
                        If PreviousStatus = 0 Then MustNotify = True
                    Case "3"
                        If PreviousStatus = 0 Then
                            LastNotification = Now
                            MustNotify = True
                        Else
                            ' TimeOut is text ending in " hour"; dropping the last five characters
                            ' leaves the count, e.g. "4 hour" gives 4. A value shorter than five
                            ' characters makes Left throw, which is logged as event 201 and
                            ' nothing is sent.
                            Dim timeout As Integer = CInt(Left(NotifProcEngObj.TimeOut, Len((NotifProcEngObj.TimeOut)) - Len((" hour"))))
                            ' Example: with timeout 4 and the last notification 5 hours ago, the
                            ' difference of 5 is at least 4 and the alert repeats; at 3 hours it
                            ' is suppressed.
                            If DateDiff(DateInterval.Hour, LastNotification, Now) >= timeout Then
                                MustNotify = True
                                LastNotification = Now
                            End If
                        End If
                End Select
            End If

            ' Forces sending regardless of the rule, after the subject suffix has already been
            ' chosen.
            If DontEvaluatePreviousResult = True Then
                MustNotify = True
            End If

            If MustNotify = True Then
                SendNotification(Subject, MessageString)
            End If

        Catch ex As Exception
            EventLogging(ex.ToString, "Medium", 201)
        End Try


    End Sub

    ''' <summary>
    ''' Each channel is tried in turn inside one Try, so an exception from one channel skips those
    ''' after it and is logged as event 202; SMS is not sent from here.
    ''' </summary>
    Function SendNotification(ByVal Subject, ByVal MessageString)

        Try

            If NotifProcEngObj.LoggingFile <> "" Then
                NotifProcEngObj.Log(Subject & vbCrLf & MessageString)
            End If

            If EmailNotifObj.Enabled Then
                EmailNotifObj.Notify(Subject, MessageString)
            End If

            If NETSENDNotifObj.Enabled Then
                NETSENDNotifObj.Notify(Subject, MessageString)
            End If

            If ScriptNotifObj.Enabled Then
                ScriptNotifObj.Notify(Subject, MessageString)
            End If
        Catch ex As Exception
            EventLogging(ex.ToString, "Medium", 202)
        End Try

    End Function

    Public Sub ProcessNotificationEngineSMS(ByVal Hostname As String, ByVal CheckName As String, ByVal Result As Integer, ByVal PreviousStatus As Integer, ByVal LastNotification As Date, ByVal MessageString As String, Optional ByVal DontEvaluatePreviousResult As Boolean = False)

        Dim Subject As String = Hostname & " - " & CheckName
        'Evaluate the message type: recovery, warning, critical, server down (in case of command line applications)
        'AND IF THE PreviousResult LIKE HostMonitor.PreviousResult THEN SEND THE NOTIFICATION
        'ELSE EVALUATE LOW PERIODICITY AND SEND NOTIFICATION IF PASSED CONDITIONS ARE VERIFIED

        Try
            ' This local shadows the SendNotification function inside this Sub, so only the SMS
            ' path below can be reached.
            Dim SendNotification As Boolean = False
            If Result = 0 Then
                If PreviousStatus <> 0 Then
                    If NotifProcEngObj.Rule <> 1 Then 'If NOT "Notify when status changes" 
                        SendNotification = True
                        Subject = Subject & ": RECOVERY"
                    End If
                End If
            Else
                If Result = 1 Then Subject = Subject & ": WARNING"
                If Result = 2 Then Subject = Subject & ": CRITICAL"
                Select Case NotifProcEngObj.Rule
                    Case "1" 'Notify when status changes
                        SendNotification = True
                    Case "2" 'Notify when status changes from successfull to failed
                        If PreviousStatus = 0 Then SendNotification = True
                    Case "3"
                        If PreviousStatus = 0 Then
                            LastNotification = Now
                            SendNotification = True
                        Else
                            Dim timeout As Integer = CInt(Left(NotifProcEngObj.TimeOut, Len((NotifProcEngObj.TimeOut)) - Len((" hour"))))
                            If DateDiff(DateInterval.Hour, LastNotification, Now) >= timeout Then
                                SendNotification = True
                                LastNotification = Now
                            End If
                        End If
                End Select
            End If

            If DontEvaluatePreviousResult = True Then
                SendNotification = True
            End If

            If SendNotification = True Then
                SendSMSNotification(Subject, MessageString)
            End If

        Catch ex As Exception
            EventLogging(ex.ToString, "Medium", 201)
        End Try
    End Sub

    Private Function SendSMSNotification(ByVal Subject As String, ByVal MessageString As String)
        Try
            If SMSNotifObj.Enabled Then
                SMSNotifObj.Notify(Subject, MessageString)
            End If
        Catch ex As Exception
            ' Failures here are recorded in both the text log and the event log.
            TextFileLogging(ex.ToString)
            EventLogging(ex.ToString, "Medium", 202)
        End Try
    End Function

End Module
