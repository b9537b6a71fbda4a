''' <summary>
''' Provides the notification entry point as a shared module procedure; it reports a check by
''' showing its name and result, separated by a space, in one message box.
''' </summary>
Module ProcessNotification

#Region "Notification"

    Public Sub ProcessNotificationEngine(ByVal Result As String, _
                                         ByVal CheckName As String, _
                                         ByVal PreviousStatus As Boolean, _
                                         ByRef LastNotification As Date, _
                                         Optional ByVal DontEvaluatePreviousResult As Boolean = False)

        MsgBox(CheckName & " " & Result)
    End Sub

#End Region

End Module
