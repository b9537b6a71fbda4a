Imports System.IO

''' <summary>
''' The rules of ProcessNotificationEngine, seen through its log-file channel: 1 every failure,
''' 2 a change from success and the recovery, 3 a change from success and again after the time-out.
''' </summary>
Public Class NotificationRuleTests

    Private Shared Function Notifies(ByVal Rule As Integer, ByVal Result As Integer, ByVal PreviousStatus As Integer, Optional ByVal HoursSinceLast As Integer = 0) As Boolean
        ServiceHost.Start()
        Dim Engine As Notifications.NotifClasses.ProcessEngine = PelveNia.ProcessNotification.NotifProcEngObj
        Engine.LoadDefaultParameters()
        Engine.Rule = Rule
        Engine.LoggingFile = Path.GetTempFileName()
        File.Delete(Engine.LoggingFile)
        Try
            PelveNia.ProcessNotification.ProcessNotificationEngine("host", "CheckDisk", Result, PreviousStatus, Now.AddHours(-HoursSinceLast), "disk / is full")
            Return File.Exists(Engine.LoggingFile)
        Finally
            Engine.LoadDefaultParameters()
        End Try
    End Function

    <Fact>
    Public Sub Rule1NotifiesEveryFailureButNoRecovery()
        Assert.True(Notifies(1, 2, 2))
        Assert.False(Notifies(1, 0, 2))
    End Sub

    <Fact>
    Public Sub Rule2NotifiesAChangeFromSuccessAndTheRecoveryOnly()
        Assert.True(Notifies(2, 1, 0))
        Assert.False(Notifies(2, 2, 1))
        Assert.True(Notifies(2, 0, 2))
    End Sub

    <Fact>
    Public Sub Rule3RepeatsAFailureOnlyOnceTheDefaultTimeOutOfThreeHoursHasPassed()
        Assert.False(Notifies(3, 2, 2, 2))
        Assert.True(Notifies(3, 2, 2, 3))
    End Sub

End Class
