''' <summary>
''' Settings dialog for a periodic process check: a check interval in seconds, three feature
''' checkboxes, an SMS option and a list of process names. On load, ReadValues runs first and
''' SetValues then copies CheckSeconds, the flags and MalwareProcesses into the controls. Saving
''' goes the other way: RetrieveValues copies the controls back into those variables, and
''' WriteValues follows. The interval radio buttons and the CheckTime text box stay in step through
''' their event handlers.
''' </summary>
Public Class FrmConfigure

    Private Sub Radio10minutes_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Radio10minutes.CheckedChanged
        ' Each preset radio writes its interval in seconds into CheckTime. For example, 600 is 10
        ' × 60.
        If Radio10minutes.Checked Then CheckTime.Text = "600"
    End Sub

    Private Sub Radio30minutes_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Radio30minutes.CheckedChanged
        If Radio30minutes.Checked Then CheckTime.Text = "1800"
    End Sub

    Private Sub Radio1hour_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Radio1hour.CheckedChanged
        If Radio1hour.Checked Then CheckTime.Text = "3600"
    End Sub

    Private Sub Radio2hours_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Radio2hours.CheckedChanged
        If Radio2hours.Checked Then CheckTime.Text = "7200"
    End Sub

    Private Sub Radio6hours_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Radio6hours.CheckedChanged
        If Radio6hours.Checked Then CheckTime.Text = "21600"
    End Sub

    Private Sub Radio1day_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Radio1day.CheckedChanged
        If Radio1day.Checked Then CheckTime.Text = "86400"
    End Sub

    ''' <summary>
    ''' The interval is validated only when the box loses focus, and focus is forced back until the
    ''' value is accepted.
    ''' </summary>
    Private Sub CheckTime_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckTime.LostFocus
        If Not IsNumeric(CheckTime.Text) Then
            MsgBox("The value is incorrect", MsgBoxStyle.Exclamation, "Pelvenia Interface")
            CheckTime.Focus()
        Else
            ' The text is compared numerically here, which is safe because IsNumeric has already
            ' passed.
            If CheckTime.Text < 60 Then
                MsgBox("The value is incorrect, minimum time is 60 seconds", MsgBoxStyle.Exclamation, "Pelvenia Interface")
                CheckTime.Focus()
            Else
                If Convert.ToDouble(CheckTime.Text.Trim) > 5184000 Then
                    MsgBox("The value is incorrect, maximum time is 5184000 seconds(1 Day)", MsgBoxStyle.Exclamation, "Pelvenia Interface")
                    CheckTime.Focus()
                Else
                    ' Any accepted typed value selects the custom radio, even one that matches a
                    ' preset such as 600.
                    RadioCustomSeconds.Checked = True
                End If
            End If
        End If
    End Sub

    Private Sub FrmConfigure_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ReadValues()
            SetValues()
        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Yes saves, but only if RetrieveValues succeeded. No closes without saving. Cancel keeps the
    ''' form open.
    ''' </summary>
    Private Sub FrmConfigure_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim Answer As Integer
        Answer = MsgBox("Do you want to save parameters ?", MsgBoxStyle.YesNoCancel, "Pelvenia")
        If Answer = MsgBoxResult.Yes Then
            If RetrieveValues() = True Then
                WriteValues()
            End If
        Else
            If Answer = MsgBoxResult.Cancel Then
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        RetrieveValues()
        WriteValues()
        ' Me.Close raises Closing, so the save prompt still appears after this save.
        Me.Close()
    End Sub

    Private Sub AddItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        ' Blank entries are ignored, but duplicates are accepted.
        If txtMaleware.Text <> "" Then
            ListBox1.Items.Add(txtMaleware.Text)
            txtMaleware.Text = ""
        End If
    End Sub

    Private Sub RemoveItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        If ListBox1.SelectedItem Is Nothing Then Exit Sub
        ' The removed name is put back in the text box so it can be edited and re-added.
        txtMaleware.Text = ListBox1.SelectedItem()
        ListBox1.Items.Remove(ListBox1.SelectedItem)
    End Sub

    Private Function RetrieveValues() As Boolean
        Try
            ' The implicit string conversion throws on non-numeric text, so the function returns
            ' False and nothing is changed past this point.
            CheckSeconds = CheckTime.Text
            CheckEnabled = CheckBox1.Checked
            LoggingEnabled = CheckBox2.Checked
            NotifyEnabled = CheckBox3.Checked
            SMSNotifyEnable = chkSMSNotify.Checked
            Dim Count As Integer
            Count = ListBox1.Items.Count
            ' With an empty list this is ReDim (-1), which gives a zero-length array rather than
            ' Nothing.
            ReDim MalwareProcesses(Count - 1)
            ' Fills the array from the last index down to 0, keeping the list order.
            While Count > 0
                MalwareProcesses(Count - 1) = CStr(ListBox1.Items.Item(Count - 1))
                Count = Count - 1
            End While
            Return (True)
        Catch ex As Exception
            Return (False)
        End Try
    End Function

    Private Sub SetValues()
        Dim Count As Integer
        Try
            ' Checking a preset radio fires its handler, which also writes CheckTime. For example,
            ' 1800 checks Radio30minutes, and the handler writes "1800".
            Select Case CheckSeconds
                Case 60 * 10
                    Radio10minutes.Checked = True
                Case (60 * 30)
                    Radio30minutes.Checked = True
                Case (60 * 60)
                    Radio1hour.Checked = True
                Case (60 * 120)
                    Radio2hours.Checked = True
                Case (60 * 360)
                    Radio6hours.Checked = True
                Case (60 * 60 * 24)
                    Radio1day.Checked = True
                Case Else
                    RadioCustomSeconds.Checked = True
            End Select

            ' The text box is then overwritten with the stored value. A stored 0 selects the
            ' custom radio above and shows 60, the minimum.
            CheckTime.Text = IIf(CheckSeconds = 0, 60, CheckSeconds)
            CheckBox1.Checked = CheckEnabled
            CheckBox2.Checked = LoggingEnabled
            CheckBox3.Checked = NotifyEnabled
            chkSMSNotify.Checked = SMSNotifyEnable
            txtHostName.Text = GetHostnameAlias()
            ' MalwareProcesses can be Nothing before any settings have been stored, so it is
            ' skipped then.
            If Not IsNothing(MalwareProcesses) Then
                For Count = 0 To MalwareProcesses.Length - 1
                    ListBox1.Items.Add(MalwareProcesses(Count))
                Next
            End If
        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Sub

End Class
