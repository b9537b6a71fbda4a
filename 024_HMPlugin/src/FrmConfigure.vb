''' <summary>
''' Settings of the ping check: interval, switches and the list of hosts (HostsArray). Save writes
''' them to the registry through WriteValues.
''' </summary>
Public Class FrmConfigure
    Inherits System.Windows.Forms.Form

    Friend WithEvents CheckTime As New TextBox With {.Location = New Point(170, 12), .Width = 80}
    Friend WithEvents CheckBox1 As New CheckBox With {.Text = "Check enabled", .Location = New Point(12, 40), .Width = 200}
    Friend WithEvents CheckBox2 As New CheckBox With {.Text = "Logging enabled", .Location = New Point(12, 64), .Width = 200}
    Friend WithEvents CheckBox3 As New CheckBox With {.Text = "Notify enabled", .Location = New Point(12, 88), .Width = 200}
    Friend WithEvents chkSMSNotify As New CheckBox With {.Text = "SMS notify enabled", .Location = New Point(12, 112), .Width = 200}
    Friend WithEvents TextBox1 As New TextBox With {.Location = New Point(12, 144), .Width = 170}
    Friend WithEvents btnAdd As New Button With {.Text = "Add", .Location = New Point(190, 142)}
    Friend WithEvents ListBox1 As New ListBox With {.Location = New Point(12, 172), .Size = New Size(170, 95)}
    Friend WithEvents btnRemove As New Button With {.Text = "Remove", .Location = New Point(190, 172)}
    Friend WithEvents btnSave As New Button With {.Text = "Save", .Location = New Point(190, 275)}

    Public Sub New()
        MyBase.New()
        Text = "Check Ping Configuration"
        ClientSize = New Size(290, 310)
        Controls.Add(New Label With {.Text = "Check every (seconds):", .Location = New Point(12, 15), .Width = 150})
        Controls.AddRange(New Control() {CheckTime, CheckBox1, CheckBox2, CheckBox3, chkSMSNotify, TextBox1, btnAdd, ListBox1, btnRemove, btnSave})
    End Sub

    Private Sub FrmConfigure_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ReadValues()
            CheckTime.Text = CheckSeconds
            CheckBox1.Checked = CheckEnabled
            CheckBox2.Checked = LoggingEnabled
            CheckBox3.Checked = NotifyEnabled
            chkSMSNotify.Checked = SMSNotifyEnable
            If Not HostsArray Is Nothing Then ListBox1.Items.AddRange(HostsArray)
        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Sub

    Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        If TextBox1.Text.Trim <> "" Then ListBox1.Items.Add(TextBox1.Text.Trim)
        TextBox1.Text = ""
    End Sub

    Private Sub btnRemove_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        If ListBox1.SelectedIndex = -1 Then Exit Sub
        TextBox1.Text = ListBox1.SelectedItem
        ListBox1.Items.RemoveAt(ListBox1.SelectedIndex)
    End Sub

    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        If Not IsNumeric(CheckTime.Text) OrElse CDbl(CheckTime.Text) < 60 Then
            MsgBox("The value is incorrect, minimum time is 60 seconds", MsgBoxStyle.Exclamation, "Pelvenia Interface")
            Exit Sub
        End If
        CheckSeconds = CInt(CheckTime.Text)
        ' As on the site, an empty host list turns the check off.
        CheckEnabled = CheckBox1.Checked And ListBox1.Items.Count > 0
        LoggingEnabled = CheckBox2.Checked
        NotifyEnabled = CheckBox3.Checked
        SMSNotifyEnable = chkSMSNotify.Checked
        ReDim HostsArray(ListBox1.Items.Count - 1)
        ListBox1.Items.CopyTo(HostsArray, 0)
        WriteValues()
        Close()
    End Sub
End Class
