''' <summary>
''' Settings of the page fault check: interval, switches and the warning and critical thresholds
''' in page faults per second. Save writes them to the registry through WriteValues.
''' </summary>
Public Class FrmConfigure
    Inherits System.Windows.Forms.Form

    Friend WithEvents CheckTime As New TextBox With {.Location = New Point(200, 12), .Width = 80}
    Friend WithEvents txtWarningThreshold As New TextBox With {.Location = New Point(200, 40), .Width = 80}
    Friend WithEvents txtCriticalThreshold As New TextBox With {.Location = New Point(200, 68), .Width = 80}
    Friend WithEvents CheckBox1 As New CheckBox With {.Text = "Check enabled", .Location = New Point(12, 100), .Width = 200}
    Friend WithEvents CheckBox2 As New CheckBox With {.Text = "Logging enabled", .Location = New Point(12, 124), .Width = 200}
    Friend WithEvents CheckBox3 As New CheckBox With {.Text = "Notify enabled", .Location = New Point(12, 148), .Width = 200}
    Friend WithEvents chkSMSNotify As New CheckBox With {.Text = "SMS notify enabled", .Location = New Point(12, 172), .Width = 200}
    Friend WithEvents btnSave As New Button With {.Text = "Save", .Location = New Point(205, 200)}

    Public Sub New()
        MyBase.New()
        Text = "Check Page Faults Configuration"
        ClientSize = New Size(300, 235)
        Controls.Add(New Label With {.Text = "Check every (seconds):", .Location = New Point(12, 15), .Width = 180})
        Controls.Add(New Label With {.Text = "Warning (page faults/sec):", .Location = New Point(12, 43), .Width = 180})
        Controls.Add(New Label With {.Text = "Critical (page faults/sec):", .Location = New Point(12, 71), .Width = 180})
        Controls.AddRange(New Control() {CheckTime, txtWarningThreshold, txtCriticalThreshold, CheckBox1, CheckBox2, CheckBox3, chkSMSNotify, btnSave})
    End Sub

    Private Sub FrmConfigure_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ReadValues()
            CheckTime.Text = CheckSeconds
            txtWarningThreshold.Text = CheckWarningThreshold
            txtCriticalThreshold.Text = CheckErrorThreshold
            CheckBox1.Checked = CheckEnabled
            CheckBox2.Checked = LoggingEnabled
            CheckBox3.Checked = NotifyEnabled
            chkSMSNotify.Checked = SMSNotifyEnable
        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Sub

    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        If Not IsNumeric(CheckTime.Text) OrElse CDbl(CheckTime.Text) < 60 Then
            MsgBox("The value is incorrect, minimum time is 60 seconds", MsgBoxStyle.Exclamation, "Pelvenia Interface")
        ElseIf Not IsNumeric(txtWarningThreshold.Text) Or Not IsNumeric(txtCriticalThreshold.Text) Then
            MsgBox("The value is incorrect", MsgBoxStyle.Exclamation, "Pelvenia Interface")
        Else
            CheckSeconds = CInt(CheckTime.Text)
            CheckWarningThreshold = CDbl(txtWarningThreshold.Text)
            CheckErrorThreshold = CDbl(txtCriticalThreshold.Text)
            CheckEnabled = CheckBox1.Checked
            LoggingEnabled = CheckBox2.Checked
            NotifyEnabled = CheckBox3.Checked
            SMSNotifyEnable = chkSMSNotify.Checked
            WriteValues()
            Close()
        End If
    End Sub
End Class
