' Lets the user view and edit the check interval in seconds, the enable flags, AutoFix and a
' members list, all held in shared values the form reads and writes. On load, ReadValues fills
' those values and SetValues copies them into the controls. On close or on Button1, RetrieveValues
' copies the controls back and WriteValues stores them. Preset radio buttons and the CheckTime box
' are kept in step: each preset writes its seconds into the box, and a valid typed value selects
' the custom radio.
Imports System.ComponentModel
Public Class FrmConfigure

    ' Configuration form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Each preset handler acts only on the radio being checked, so unchecking the previous one
    ''' does not overwrite CheckTime; for example, 1 hour writes 3600.
    ''' </summary>
    Private Sub Radio10minutes_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Radio10minutes.CheckedChanged
        If Radio10minutes.Checked Then
            CheckTime.Text = 600
        End If
    End Sub
    Private Sub Radio30minutes_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Radio30minutes.CheckedChanged
        If Radio30minutes.Checked Then
            CheckTime.Text = 1800
        End If
    End Sub
    Private Sub Radio1hour_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Radio1hour.CheckedChanged
        If Radio1hour.Checked Then
            CheckTime.Text = 3600
        End If
    End Sub
    Private Sub Radio2hours_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Radio2hours.CheckedChanged
        If Radio2hours.Checked Then
            CheckTime.Text = 7200
        End If
    End Sub
    Private Sub Radio6hours_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Radio6hours.CheckedChanged
        If Radio6hours.Checked Then
            CheckTime.Text = 21600
        End If
    End Sub
    Private Sub Radio1day_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Radio1day.CheckedChanged
        If Radio1day.Checked Then
            CheckTime.Text = 86400
        End If
    End Sub

    ''' <summary>
    ''' Setting Text from a preset radio does not raise LostFocus, so presets never switch the
    ''' selection to custom.
    ''' </summary>
    Private Sub CheckTime_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckTime.LostFocus

        'Verify that this is a number
        If Not IsNumeric(CheckTime.Text) Then
            MsgBox("The value is incorrect", MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "Pelvenia Interface")
            CheckTime.Focus()

            'Verify the time is larger than 60 seconds
        ElseIf CDbl(CheckTime.Text) < 60 Then
            MsgBox("The value is incorrect, minimum time is 60 seconds", MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "Pelvenia Interface")
            CheckTime.Focus()
            'Make sure the Time is not more than 60 days
        ElseIf Convert.ToDouble(CheckTime.Text.Trim) > 86400 * 60 Then
            MsgBox("The value is incorrect, maximum time is 5184000 seconds(1 Day)", MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "Pelvenia Interface")
            CheckTime.Focus()
            'Everything is OK then select Custom radio
        Else
            ' Any accepted value selects custom, even one matching a preset: typing 600 checks
            ' RadioCustomSeconds, not Radio10minutes.
            RadioCustomSeconds.Checked = True
        End If

    End Sub

    Private Sub FrmConfigure_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' ReadValues must run first, because SetValues only displays the shared values; any
            ' exception is logged and the form opens with what it has.
            ReadValues()
            SetValues()
        Catch ex As Exception
            Log(ex.ToString)
        End Try

    End Sub

    Private Sub FrmConfigure_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles MyBase.Closing
        ' Yes saves and closes, Cancel keeps the form open, and No closes without saving.
        Select Case MsgBox("Do you want to save parameters ?", MsgBoxStyle.YesNoCancel, _
        "Pelvenia")
            Case MsgBoxResult.Yes
                ' If the controls cannot be read back, nothing is written but the form still
                ' closes.
                If Not RetrieveValues() Then Exit Sub
                WriteValues()
            Case MsgBoxResult.Cancel
                e.Cancel = True
                Exit Sub
        End Select

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        RetrieveValues()
        WriteValues()
        ' Close raises the Closing event, so the save prompt is shown after these values have
        ' already been written.
        Me.Close()
    End Sub

    ''' <summary>
    ''' The tree is rebuilt from MemberArray after GetMembersList is called; if MemberArray is
    ''' Nothing, the tree stays empty.
    ''' </summary>
    Private Sub Reload_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles Reload.LinkClicked
        'When reload link is clicked
        ' delete current members list
        TreeView1.Nodes.Clear()
        ' Retrieve members from Active Directory
        GetMembersList()
        ' if Groups list is not empty
        If Not IsNothing(MemberArray) Then
            Dim i As Integer
            For i = 0 To MemberArray.Length - 1
                TreeView1.Nodes.Add(New TreeNode(MemberArray(i)))
            Next
        End If

    End Sub

    Private Function RetrieveValues() As Boolean

        Try

            ' CInt throws on non-numeric text before any shared value is changed, so a bad
            ' interval leaves all values untouched and returns False.
            CheckSeconds = CInt(CheckTime.Text)
            CheckEnabled = CheckBox1.Checked
            LoggingEnabled = CheckBox2.Checked
            NotifyEnabled = CheckBox4.Checked
            SMSNotifyEnable = chkSMSNotify.Checked
            Dim i As Integer = TreeView1.GetNodeCount(False)
            ' With no nodes this is ReDim MemberArray(-1), an empty array rather than Nothing.
            ReDim MemberArray(i - 1)
            ' The array is filled from the last node down to the first, so it keeps the tree's
            ' order.
            While i > 0
                MemberArray(i - 1) = TreeView1.Nodes(i - 1).Text.Trim
                i = i - 1
            End While
            AutoFix = CheckBox3.Checked
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    Private Sub SetValues()
        ' Show the configuration in the form
        Try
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
            CheckTime.Text = CStr(CheckSeconds)
            CheckBox1.Checked = CheckEnabled
            CheckBox2.Checked = LoggingEnabled
            ' The host alias is only displayed; RetrieveValues does not read TextBox1 back.
            TextBox1.Text = GetHostnameAlias()
            CheckBox4.Checked = NotifyEnabled
            chkSMSNotify.Checked = SMSNotifyEnable
            ' The tree is cleared first so that reloading the form does not append duplicate
            ' members.
            TreeView1.Nodes.Clear()
            ' Fill the members list
            ' if Groups list is not empty
            If Not IsNothing(MemberArray) Then
                Dim i As Integer
                For i = 0 To MemberArray.Length - 1
                    TreeView1.Nodes.Add(New TreeNode(MemberArray(i)))
                Next
            End If
            CheckBox3.Checked = AutoFix
        Catch ex As Exception
            Log(ex.ToString)
        End Try

    End Sub

End Class
