' Provides a settings form for a monitoring interval, several on/off options and a checklist of
' services. On load, ReadValues fills the shared settings and SetValues copies them into the
' controls, including one tree node per entry of ServiceArray. The preset radio buttons and the
' seconds box stay in step through their event handlers. On save, RetrieveValues copies the
' controls back into the shared settings, and WriteValues is then called. ServiceArray row 0 holds
' a "1"/"0" checked flag and row 1 holds the service name, for indexes 0 through NumOfService.
Imports System.ComponentModel


Partial Public Class FrmConfigure
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Each preset radio only writes its seconds into CheckTime when it becomes checked. The
    ''' unchecking event of the previous radio is ignored, so the text box always shows the latest
    ''' preset.
    ''' </summary>
    Private Sub Radio10minutes_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Radio10minutes.CheckedChanged
        If Radio10minutes.Checked Then
            CheckTime.Text = "600"
        End If
    End Sub

    Private Sub Radio30minutes_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Radio30minutes.CheckedChanged
        If Radio30minutes.Checked Then
            CheckTime.Text = "1800"
        End If
    End Sub

    Private Sub Radio1hour_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Radio1hour.CheckedChanged
        If Radio1hour.Checked Then
            CheckTime.Text = "3600"
        End If
    End Sub

    Private Sub Radio2hours_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Radio2hours.CheckedChanged
        If Radio2hours.Checked Then
            CheckTime.Text = "7200"
        End If
    End Sub

    Private Sub Radio6hours_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Radio6hours.CheckedChanged
        If Radio6hours.Checked Then
            CheckTime.Text = "21600"
        End If
    End Sub

    Private Sub Radio1day_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Radio1day.CheckedChanged
        If Radio1day.Checked Then
            CheckTime.Text = "86400"
        End If
    End Sub

    ''' <summary>
    ''' Validation runs when the box loses focus and moves focus back on any error, so the user
    ''' cannot leave an invalid value. The range check is 60 to 5184000 seconds; for example, "45"
    ''' is rejected.
    ''' </summary>
    Private Sub CheckTime_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckTime.LostFocus
        Dim retval As Integer
        If Not IsNumeric(CheckTime.Text) Then
            retval = MsgBox("The value is incorrect", vbExclamation, "Pelvenia Interface")
            CheckTime.Focus()
            Exit Sub
        End If
        If CDbl(CheckTime.Text) < 60 Then
            retval = MsgBox("The value is incorrect, minimum time is 60 seconds", vbExclamation, "Pelvenia Interface")
            CheckTime.Focus()
            Exit Sub
        End If
        If Convert.ToDouble(CheckTime.Text.Trim()) > 5184000 Then
            retval = MsgBox("The value is incorrect, maximum time is 5184000 seconds(1 Day)", vbExclamation, "Pelvenia Interface")
            CheckTime.Focus()
            Exit Sub
        End If
        ' Any accepted typed value selects the custom radio, even one that matches a preset such
        ' as "600".
        RadioCustomSeconds.Checked = True
    End Sub

    Private Sub FrmConfigure_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' ReadValues must run before SetValues, because SetValues only copies what is already
            ' in the shared fields.
            ReadValues()
            SetValues()
        Catch ex As Exception
            Log(ex.ToString())
        End Try

    End Sub

    Private Sub FrmConfigure_Closing(ByVal sender As System.Object, ByVal e As CancelEventArgs) Handles MyBase.Closing
        Dim retval As Integer
        ' Yes saves only if every control value converts. If it doesn't, the form still closes
        ' without saving. Cancel keeps the form open, and No closes without saving.
        retval = CInt(MsgBox("Do you want to save parameters ?", MsgBoxStyle.YesNoCancel, "Pelvenia"))
        Select Case retval
            Case MsgBoxResult.Yes
                If RetrieveValues() = True Then
                    WriteValues()
                Else
                    Exit Sub
                End If
            Case MsgBoxResult.Cancel
                e.Cancel = True
                Exit Sub
        End Select
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' The Boolean result is ignored here, so WriteValues runs even after a failed conversion.
        ' Close then raises Closing, which asks the save question again.
        RetrieveValues()
        WriteValues()
        Close()
    End Sub

    Private Sub EnableAll_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles EnableAll.LinkClicked
        Try
            Dim myNode As TreeNode
            ' Only top-level nodes are visited, which is all SetValues and Reload create.
            For Each myNode In TreeView1.Nodes
                myNode.Checked = True
            Next myNode
        Catch ex As Exception
            MsgBox(ex.ToString())
        End Try
    End Sub

    Private Sub DisableAll_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles DisableAll.LinkClicked
        Try
            Dim myNode As TreeNode
            For Each myNode In TreeView1.Nodes
                myNode.Checked = False
            Next myNode
        Catch ex As Exception
            MsgBox(ex.ToString())
        End Try
    End Sub

    Private Sub Reload_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles Reload.LinkClicked
        ' The tree is rebuilt after GetServiceList, and nodes are checked where the row 0 flag is
        ' "1".
        TreeView1.Nodes.Clear()
        GetServiceList()
        Dim count As Integer
        For count = 0 To NumOfService
            Dim node As New TreeNode(ServiceArray(1, count))
            If ServiceArray(0, count) = "1" Then
                node.Checked = True
            End If
            TreeView1.Nodes.Add(node)
        Next
    End Sub


    Private Function RetrieveValues() As Boolean
        Try
            ' A non-numeric CheckTime throws before any field is assigned, which yields False with
            ' nothing changed.
            CheckSeconds = CInt(CheckTime.Text)
            CheckEnabled = CheckBox1.Checked
            LoggingEnabled = CheckBox2.Checked
            NotifyEnabled = CheckBox3.Checked
            SMSNotifyEnable = chkSMSNotify.Checked
            AutoServiceStopNotify = CheckBox4.Checked
            Dim myNode As TreeNode
            Dim count As Integer = 0
            ' Nodes are written back by position, so tree order must match ServiceArray order.
            ' Entries past the last node keep their old values.
            For Each myNode In TreeView1.Nodes
                ServiceArray(1, count) = myNode.Text
                If myNode.Checked Then
                    ServiceArray(0, count) = "1"
                Else
                    ServiceArray(0, count) = "0"
                End If
                count = count + 1
            Next myNode
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Sub SetValues()
        Try
            ' Checking a radio fires its handler. For example, 3600 checks Radio1hour, whose
            ' handler sets CheckTime to "3600". Any other value, such as 900, selects the custom
            ' radio.
            Select Case CheckSeconds
                Case 600
                    Radio10minutes.Checked = True
                Case 1800
                    Radio30minutes.Checked = True
                Case 3600
                    Radio1hour.Checked = True
                Case 7200
                    Radio2hours.Checked = True
                Case 21600
                    Radio6hours.Checked = True
                Case 86400
                    Radio1day.Checked = True
                Case Else
                    RadioCustomSeconds.Checked = True
            End Select
            ' This is assigned after the radio, so the exact stored seconds are shown even in the
            ' custom case.
            CheckTime.Text = CheckSeconds
            CheckBox1.Checked = CheckEnabled
            CheckBox2.Checked = LoggingEnabled
            CheckBox3.Checked = NotifyEnabled
            chkSMSNotify.Checked = SMSNotifyEnable
            TextBox1.Text = GetHostnameAlias()
            CheckBox4.Checked = AutoServiceStopNotify
            Dim wmi As Object
            Dim svcObj As Object

            TreeView1.Nodes.Clear()
            wmi = GetObject("winmgmts:\\.")
            svcObj = wmi.InstancesOf("Win32_Service")
            Dim count As Integer
            ' This rebuilds the same node list as Reload, but from the values already loaded
            ' rather than a fresh GetServiceList.
            For count = 0 To NumOfService
                Dim node As New TreeNode(ServiceArray(1, count))
                If ServiceArray(0, count) = "1" Then
                    node.Checked = True
                End If
                TreeView1.Nodes.Add(node)
            Next
        Catch ex As Exception
            ' Failures are logged rather than shown, so controls set before the error keep their
            ' values and the rest keep their defaults.
            Log(ex.ToString())
        End Try
    End Sub

End Class
