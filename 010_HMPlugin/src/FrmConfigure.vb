''' <summary>
''' Edits the plugin's check settings: the check interval in seconds, three on/off options, SMS
''' notification and a list of scheduled task names to exclude. On load, ReadValues fills the shared
''' setting values and SetValues copies them into the controls. On save, RetrieveValues copies the
''' controls back into those shared values and WriteValues stores them. Preset radio buttons write
''' their number of seconds into the CheckTime box, and a valid hand-typed value selects the custom
''' option. Task names move between the combo (available) and the list box (excluded), so a name
''' sits in only one of them.
''' </summary>
Public Class FrmConfigure
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub Radio10minutes_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Radio10minutes.CheckedChanged
        If Radio10minutes.Checked = True Then
            CheckTime.Text = "600"
        End If
    End Sub

    Private Sub Radio30minutes_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Radio30minutes.CheckedChanged
        If Radio30minutes.Checked = True Then
            CheckTime.Text = "1800"
        End If
    End Sub

    Private Sub Radio1hour_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Radio1hour.CheckedChanged
        If Radio1hour.Checked = True Then
            CheckTime.Text = "3600"
        End If
    End Sub

    Private Sub Radio2hours_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Radio2hours.CheckedChanged
        If Radio2hours.Checked = True Then
            CheckTime.Text = "7200"
        End If
    End Sub

    Private Sub Radio6hours_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Radio6hours.CheckedChanged
        If Radio6hours.Checked = True Then
            CheckTime.Text = "21600"
        End If
    End Sub

    Private Sub Radio1day_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Radio1day.CheckedChanged
        If Radio1day.Checked = True Then
            CheckTime.Text = "86400"
        End If
    End Sub

    Private Sub CheckTime_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckTime.LostFocus
        If IsNumeric(CheckTime.Text) = False Then
            MsgBox("The value is incorrect", MsgBoxStyle.Exclamation + _
            MsgBoxStyle.OKOnly, "Pelvenia Interface")
            '----redirect the focus to field
            CheckTime.Focus()
        Else
            ' Accepted range is 60 to 5184000 seconds inclusive. Out-of-range or non-numeric text
            ' keeps focus in the box until it is corrected.
            If CDbl(CheckTime.Text) < 60 Then
                MsgBox("The value is incorrect, minimum time is 60 seconds", _
                MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "Pelvenia Interface")
                '----redirect the focus to field
                CheckTime.Focus()
            ElseIf Convert.ToDouble(CheckTime.Text.Trim) > 5184000 Then
                MsgBox("The value is incorrect, maximum time is 5184000 seconds(1 Day)", _
                MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, "Pelvenia Interface")
                '----redirect the focus to field
                CheckTime.Focus()
            Else
                ' Any valid typed value marks the custom option, even one that equals a preset
                ' such as 600.
                RadioCustomSeconds.Checked = True
            End If
        End If
    End Sub


    Private Sub FrmConfigure_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Read must come before Set so the controls show stored values. Failures are only
            ' logged, so the form still opens with whatever was filled.
            ReadValues()
            SetValues()
        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Sub


    Private Sub FrmConfigure_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim result As Integer

        result = MsgBox("Do you want to save parameters ?", MsgBoxStyle.YesNoCancel, "Pelvenia")

        Select Case result
            Case MsgBoxResult.Yes
                ' Nothing is written if the controls cannot be converted, for example non-numeric
                ' seconds.
                If RetrieveValues() Then WriteValues()
            Case MsgBoxResult.No
            Case MsgBoxResult.Cancel
                ' Cancelling the prompt keeps the form open.
                e.Cancel = True
            Case MsgBoxResult.Ok
            Case MsgBoxResult.Abort
            Case MsgBoxResult.Ignore
            Case MsgBoxResult.Retry
        End Select

    End Sub

    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        ' The Boolean result is ignored here, so WriteValues runs even if conversion failed.
        ' Me.Close raises the Closing handler, so the save prompt still follows.
        RetrieveValues()
        WriteValues()
        Me.Close()
    End Sub


    Private Sub AddItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        '----unselected combo
        If ComboBox1.Text.Trim = "" Then Exit Sub
        ListBox1.Items.Add(ComboBox1.Text.Trim)
        ' Removing the entry from the combo stops the same task from being excluded twice.
        ComboBox1.Items.Remove(ComboBox1.SelectedItem)
    End Sub

    Private Sub RemoveItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        '----unselected list item
        If IsNothing(ListBox1.SelectedItem) = True Then Exit Sub
        ' The task goes back to the combo so it can be excluded again later.
        ComboBox1.Items.Add(ListBox1.SelectedItem)
        ListBox1.Items.Remove(ListBox1.SelectedItem)
    End Sub

    Private Function RetrieveValues() As Boolean

        Try
            ' CInt throws on non-numeric or oversized text, which makes the function return False.
            CheckSeconds = CInt(CheckTime.Text)
            CheckEnabled = CheckBox1.Checked
            LoggingEnabled = CheckBox2.Checked
            NotifyEnabled = CheckBox3.Checked
            SMSNotifyEnable = chkSMSNotify.Checked

            Dim i As Integer
            i = ListBox1.Items.Count
            ' With an empty list box this is ReDim (-1), which gives a zero-length array rather
            ' than Nothing. Entries are then filled from the last index down to 0.
            ReDim ExcludedTaskArray(i - 1)
            While i > 0
                ExcludedTaskArray(i - 1) = CType(ListBox1.Items(i - 1), String)
                i -= 1
            End While
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    Private Sub SetValues()

        Try
            ' For example, 1800 selects Radio30minutes, while 900 or 0 falls to the custom option.
            Select Case CheckSeconds

                Case 600 '10 Minutes

                    Radio10minutes.Checked = True


                Case 1800 '30 Minutes

                    Radio30minutes.Checked = True


                Case 3600 '1 Hour

                    Radio1hour.Checked = True


                Case 7200 '2 Hours

                    Radio2hours.Checked = True

                Case 21600 '6 Hours

                    Radio6hours.Checked = True

                Case 86400 '1 Day

                    Radio1day.Checked = True

                Case Else
                    RadioCustomSeconds.Checked = True
            End Select


            ' A stored 0 is shown as 60, the minimum the box accepts.
            CheckTime.Text = IIf(CheckSeconds = 0, 60, CheckSeconds)
            CheckBox1.Checked = CheckEnabled
            CheckBox2.Checked = LoggingEnabled
            CheckBox3.Checked = NotifyEnabled
            chkSMSNotify.Checked = SMSNotifyEnable
            txtHostName.Text = GetHostnameAlias()
            '----fill listbox
            Dim i As Integer
            ' Nothing means no exclusions were loaded, so the list stays empty.
            If Not (IsNothing(ExcludedTaskArray)) Then
                For i = 0 To ExcludedTaskArray.Length - 1
                    ListBox1.Items.Add(ExcludedTaskArray(i))
                Next
            End If

            ' Runs after the exclusion list is loaded, because the combo offers only tasks that
            ' are not excluded.
            FillTaskCombo()
        Catch ex As Exception
            Log(ex.ToString)
        End Try


    End Sub
    Private Sub FillTaskCombo()

        Dim Exc As Boolean = False
        Dim TaskCollection As New HM_Plugin.CheckSchedTasks.CScheduledTask
        Dim TaskList() As String
        Dim i, j As Integer

        TaskCollection.GetSchedTasks(TaskList)

        '----load list task combo
        For j = 0 To TaskList.Length - 1


            If Not (IsNothing(ExcludedTaskArray)) Then
                For i = 0 To ExcludedTaskArray.Length - 1
                    ' Both sides are trimmed, so names that differ only in surrounding spaces
                    ' count as the same task.
                    If ExcludedTaskArray(i).Trim = TaskList(j).Trim Then
                        Exc = True
                    End If
                Next
            Else
                Exc = False
            End If
            ' The trimmed name is added, matching the trimmed form that AddItem_Click moves into
            ' the list box.
            If Exc = False Then ComboBox1.Items.Add(TaskList(j).Trim)

            '----reset exception
            Exc = False
        Next
        ' Preselects the first task so Add works without the user picking one first.
        If ComboBox1.Items.Count > 0 Then ComboBox1.SelectedIndex = 0
    End Sub

End Class
