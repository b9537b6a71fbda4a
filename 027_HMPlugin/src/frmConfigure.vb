' A settings dialog for how often checks run, which features are switched on, and the free disk
' space threshold. On load, ReadValues fills the shared setting values and SetValues copies them
' into the controls. The preset radio buttons write a number of seconds into CheckTime, and the
' LostFocus handlers validate typed values as the user leaves each box. The OK button, or
' answering Yes when the form closes, calls RetrieveValues to copy the controls back into the
' shared values. WriteValues runs only when RetrieveValues returns True.
Partial Public Class FrmConfigure
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    Private Sub Radio10minutes_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Radio10minutes.CheckedChanged
        ' CheckedChanged also fires when a button is cleared, so each preset acts only when it
        ' becomes checked. It writes its interval in seconds into CheckTime, which RetrieveValues
        ' later converts with CInt.
        If Radio10minutes.Checked Then
            CheckTime.Text = "600"           '10 minutes in seconds
        End If
    End Sub

    Private Sub Radio30minutes_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Radio30minutes.CheckedChanged
        If Radio30minutes.Checked Then
            CheckTime.Text = "1800"           '30 minutes in seconds
        End If
    End Sub

    Private Sub Radio1hour_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Radio1hour.CheckedChanged
        If Radio1hour.Checked Then
            CheckTime.Text = "3600"           '1 hour in seconds
        End If
    End Sub

    Private Sub Radio2hours_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Radio2hours.CheckedChanged
        If Radio2hours.Checked Then
            CheckTime.Text = "7200"           '2 hours in seconds
        End If
    End Sub

    Private Sub Radio6hours_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Radio6hours.CheckedChanged
        If Radio6hours.Checked Then
            CheckTime.Text = "21600"           '6 hours in seconds
        End If
    End Sub

    Private Sub Radio1day_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Radio1day.CheckedChanged
        If Radio1day.Checked Then
            CheckTime.Text = "86400"           '1 day in seconds
        End If
    End Sub

    'Check if the value entered in the CheckTime textbox is correct
    Private Sub CheckTime_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckTime.LostFocus
        ' IsNumeric is tested first so that CDbl in the later branches cannot throw on text such
        ' as "abc". For example, "45" passes this test but fails the 60-second minimum, and focus
        ' returns to the box.
        If IsNumeric(CheckTime.Text) = False Then
            MsgBox("The value is incorrect", 48, "Pelvenia Interface")
            CheckTime.Focus()
        ElseIf CDbl(CheckTime.Text) < 60 Then
            MsgBox("The value is incorrect, minimum time is 60 seconds", 48, "Pelvenia Interface")
            CheckTime.Focus()
        ElseIf Convert.ToDouble(CheckTime.Text.Trim()) > 5184000 Then
            MsgBox("The value is incorrect, maximum time is 5184000 seconds(1 Day)", 48, "Pelvenia Interface")
            CheckTime.Focus()
        Else
            ' Any accepted typed value selects the custom option, even one equal to a preset such
            ' as 600. Clearing the preset does not change the text, because the preset handlers
            ' act only on becoming checked.
            RadioCustomSeconds.Checked = True
        End If
    End Sub

    Private Sub FrmConfigure_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Loads the values from registry and sets the members
        ReadValues()

        'Sets the values to form
        SetValues()
    End Sub

    ''' <summary>
    ''' Cancel keeps the form open. Yes saves only if RetrieveValues succeeds, and if it fails the
    ''' form still closes without saving. No closes without saving.
    ''' </summary>
    Private Sub FrmConfigure_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        'Ask user if to save modifications
        Dim Reply As Integer = MsgBox("Do you want to save parameters ?", MsgBoxStyle.YesNoCancel, "Pelvenia")

        Select Case Reply
            Case MsgBoxResult.Cancel
                e.Cancel = True     'Cancel the closing of form

            Case MsgBoxResult.Yes
                If RetrieveValues() Then    'Save the values
                    WriteValues()
                End If

            Case MsgBoxResult.Abort, MsgBoxResult.Ignore

        End Select
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If RetrieveValues() Then
            WriteValues()
            ' Me.Close raises Closing, so the save prompt is still shown after this save.
            Me.Close()
        End If
    End Sub

    Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged
        If RadioButton1.Checked Then
            ' Label4 shows the unit of CheckDiskValue, and SetValues sets it the same way when
            ' loading.
            Label4.Text = "%"       'Percentage
        End If
    End Sub

    Private Sub RadioButton2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton2.CheckedChanged
        If RadioButton2.Checked Then
            Label4.Text = "Mb"      'Value
        End If
    End Sub

    'Checks the value entered
    Private Sub CheckDiskValue_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckDiskValue.LostFocus
        ' In percentage mode the value must be from 0 up to, but not including, 100. Exit Sub
        ' stops the value-mode checks below from running after an error.
        If RadioButton1.Checked Then    'Percentage
            If IsNumeric(CheckDiskValue.Text) = False Then
                MsgBox("The value is incorrect", 48, "Pelvenia Interface")
                CheckDiskValue.Focus()
                Exit Sub

            ElseIf CDbl(CheckDiskValue.Text) >= 100 Or CDbl(CheckDiskValue.Text) < 0 Then
                MsgBox("The value is incorrect", 48, "Pelvenia Interface")
                CheckDiskValue.Focus()
                Exit Sub
            End If
        End If

        ' In value mode only a non-negative number is required, with no upper bound.
        If RadioButton2.Checked Then        'Value
            If IsNumeric(CheckDiskValue.Text) = False Then
                MsgBox("The value is incorrect", 48, "Pelvenia Interface")
                CheckDiskValue.Focus()

            ElseIf CDbl(CheckDiskValue.Text) < 0 Then
                MsgBox("The value is incorrect", 48, "Pelvenia Interface")
                CheckDiskValue.Focus()

            Else                    'Size in Mbytes
            End If

        Else

        End If
    End Sub

    'Check and copies values to module values
    Private Function RetrieveValues() As Boolean
        'Retrieves values
        Try
            'Retrieve time
            CheckSeconds = CInt(CheckTime.Text)

            'Retrieve checkbox values
            CheckEnabled = CheckBox1.Checked
            LoggingEnabled = CheckBox2.Checked
            NotifyEnabled = CheckBox3.Checked
            ' These fields are assigned before the disk check, so a False result can still leave
            ' them updated. A non-numeric disk text makes CInt throw, and the Catch turns that
            ' into False. CInt rounds, so "100.4" becomes 100 and passes the greater-than-100
            ' test.
            SMSNotifyEnable = chkSMSNotify.Checked

            'Check the values entered

            If CInt(CheckDiskValue.Text) > 100 AndAlso RadioButton1.Checked = True AndAlso CheckBox1.Checked = True Then
                MsgBox("The Check Disk value is incorrect !", 48, "PelveNia Interface")
                CheckDiskValue.Focus()
                Return False
            End If

            'Retrieve disk radio buttons
            If RadioButton1.Checked = True Then                 'Percentage
                ' SetValues compares CheckType against the exact string "Percentage"; any other
                ' value loads as value mode.
                CheckType = "Percentage"
            Else                                                'Value
                CheckType = "Value"
            End If
            'Retrieve the check threshold
            CheckThreshold = CDbl(CheckDiskValue.Text)
            ' Callers write the settings only on True, so any conversion error inside the Try
            ' blocks saving.
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Sub SetValues()
        ' Checking a preset radio runs its handler, which writes the same seconds into CheckTime.
        ' Any interval that is not a preset, such as 900, selects the custom option, and CheckTime
        ' is then set from CheckSeconds in either case.
        Try
            'Sets the number of seconds between checks to form
            Select Case CheckSeconds
                Case 600            '10 minutes
                    Radio10minutes.Checked = True

                Case 1800           '30 minutes
                    Radio30minutes.Checked = True

                Case 3600           '1 hour
                    Radio1hour.Checked = True

                Case 7200           '2 hours
                    Radio2hours.Checked = True

                Case 21600          '6 hours
                    Radio6hours.Checked = True

                Case 86400           '1 day
                    Radio1day.Checked = True

                Case Else           'Custom value
                    RadioCustomSeconds.Checked = True
            End Select

            'Sets the values for checkbox  to form
            CheckTime.Text = CheckSeconds
            CheckBox1.Checked = CheckEnabled
            CheckBox2.Checked = LoggingEnabled
            CheckBox3.Checked = NotifyEnabled
            chkSMSNotify.Checked = SMSNotifyEnable
            ' The alias is shown for display only; RetrieveValues does not read TextBox1 back.
            TextBox1.Text = GetHostnameAlias()

            'Sets the disk min values for disk free space to form
            If CheckType = "Percentage" Then
                ' The unit label is set directly as well, because the radio handler does not fire
                ' when the button is already checked.
                RadioButton1.Checked = True
                Label4.Text = "%"
            Else
                RadioButton2.Checked = True
                Label4.Text = "Mb"
            End If
            CheckDiskValue.Text = CheckThreshold
        Catch ex As Exception
            ' Errors are logged rather than raised, so the form still opens, though some controls
            ' may keep their designer defaults.
            Log(ex.ToString)
        End Try
    End Sub

End Class
