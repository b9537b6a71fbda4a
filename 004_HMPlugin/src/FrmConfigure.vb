' Edits the plugin's monitoring and database settings in a form. On load, ReadValues fills the
' settings values and SetValues copies them into the controls. On Save, or on closing with Yes,
' ValidateInputs checks the required fields, RetrieveValues copies the controls back into the
' settings, and WriteValues stores them. The radio-button handlers keep CheckTime and the
' credential boxes in step with the selected option. The LostFocus handlers reject bad numbers by
' putting focus back in the box, and with Option Strict Off, text is compared with numbers through
' implicit conversion.
Option Strict Off
Option Explicit On
Imports PluginMGMT.PerfCollect
Imports PluginMGMT


Partial Public Class FrmConfigure

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Each preset radio writes its interval in seconds into CheckTime only when it becomes
    ''' checked, so the event raised as the previous choice unchecks leaves the text alone.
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
    ''' Checks run in order: non-numeric text, then below 60, then above the ceiling. Each failure
    ''' shows a message and puts focus back, so the user cannot leave the box until the value
    ''' passes.
    ''' </summary>
    Private Sub CheckTime_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckTime.LostFocus
        If Not IsNumeric(CheckTime.Text) Then
            MsgBox("The value is incorrect", MsgBoxStyle.Exclamation, "Pelvenia Interface")
            CheckTime.Focus()
            Exit Sub
        End If

        ' The text is converted to a number implicitly for this comparison; for example, 45 fails
        ' here while 60 passes.
        If CheckTime.Text < 60 Then
            MsgBox("The value is incorrect, minimum time is 60 seconds", MsgBoxStyle.Exclamation, "Pelvenia Interface")
            CheckTime.Focus()
            Exit Sub
        End If

        ' The ceiling is 24*60*60*60 = 5184000 seconds, and the text is trimmed before conversion.
        If Convert.ToDouble(CheckTime.Text.Trim) > (24 * 60 * 60) * 60 Then
            MsgBox("The value is incorrect, maximum time is 5184000 seconds(1 Day)", MsgBoxStyle.Exclamation, "Pelvenia Interface")
            CheckTime.Focus()
            Exit Sub
        End If

        ' Any accepted value, even one that matches a preset such as 3600, marks the custom
        ' option.
        RadioCustomSeconds.Checked = True
    End Sub

    ''' <summary>
    ''' ReadValues must run before SetValues so the controls show the loaded settings. Any exception
    ''' is logged, and the form opens with whatever the controls hold.
    ''' </summary>
    Private Sub FrmConfigure_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ReadValues()
            SetValues()
        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Sub

    Private Sub FrmConfigure_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim response As Integer
        ' MsgBox returns a MsgBoxResult, which is stored here as its integer value for the Select
        ' Case.
        response = MsgBox("Do you want to save parameters ?", MsgBoxStyle.YesNoCancel, "Pelvenia")

        Select Case response
            Case MsgBoxResult.Yes
                ' Failed validation keeps the form open so the user can fix the fields. If
                ' RetrieveValues returns False, nothing is written, but the form still closes.
                If ValidateInputs() Then
                    If RetrieveValues() Then
                        WriteValues()
                    End If
                Else
                    e.Cancel = True
                    Exit Sub
                End If
            Case MsgBoxResult.No
                Exit Sub
            ' Cancel keeps the form open without saving.
            Case MsgBoxResult.Cancel
                e.Cancel = True
        End Select
    End Sub


    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        If ValidateInputs() Then
            RetrieveValues()
            WriteValues()
            ' Me.Close raises FrmConfigure_Closing, which shows its save prompt.
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Choosing SQL authentication enables the credential boxes. Windows authentication disables
    ''' them, and RetrieveValues then stores blank credentials.
    ''' </summary>
    Private Sub RadioSQLAuthentication_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioSQLAuthentication.CheckedChanged
        If RadioSQLAuthentication.Checked Then
            UseWindowsAuthentication = False
            txtUserName.Enabled = True
            txtPassword.Enabled = True
        End If
    End Sub

    Private Sub RadioWindowAuthentication_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioWindowAuthentication.CheckedChanged
        If RadioWindowAuthentication.Checked Then
            UseWindowsAuthentication = True
            txtUserName.Enabled = False
            txtPassword.Enabled = False
        End If
    End Sub

    Private Sub txtConnectionTimeout_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtConnectionTimeout.LostFocus
        If Not IsNumeric(txtConnectionTimeout.Text.Trim) Then
            MsgBox("Value is incorrect", MsgBoxStyle.Exclamation, "PelveNia Interface")
            txtConnectionTimeout.Focus()
            Exit Sub
        Else
            ' Negative numbers are rejected, while zero is accepted.
            If txtConnectionTimeout.Text < 0 Then
                MsgBox("Value is incorrect", MsgBoxStyle.Exclamation, "PelveNia Interface")
                txtConnectionTimeout.Focus()
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' Collects every problem into one message rather than stopping at the first. The username is
    ''' required only under SQL authentication, and the password is never required.
    ''' </summary>
    Private Function ValidateInputs() As Boolean
        Dim sError As String
        sError = ""

        If txtDBServername.Text.Trim = "" Then
            sError = "SQL Server name can not be blank" & vbCrLf
        End If
        If RadioSQLAuthentication.Checked Then
            If txtUserName.Text.Trim = "" Then
                sError = sError & "SQL Server username field can not be blank" & vbCrLf
            End If
        End If

        If sError = "" Then
            ValidateInputs = True
        Else
            MsgBox("Please correct the following problem" & vbCrLf & sError, MsgBoxStyle.Exclamation, "PelveNia Interface")
            ValidateInputs = False
            Exit Function
        End If
    End Function

    Private Function RetrieveValues() As Boolean
        Try
            ' Assignments from the controls rely on Option Strict Off conversions, and any
            ' exception in this block makes the function return False.
            CheckSeconds = CheckTime.Text
            CheckEnabled = CheckBox1.Checked
            LoggingEnabled = CheckBox2.Checked
            NotifyEnabled = CheckBox3.Checked
            SMSNotifyEnable = chkSMSNotify.Checked

            DatabaseServer = txtDBServername.Text
            ' A non-numeric timeout is stored as 0 rather than raising an error.
            ConnectionTimeout = If(IsNumeric(txtConnectionTimeout.Text), CInt(txtConnectionTimeout.Text), 0)

            If RadioWindowAuthentication.Checked Then
                UseWindowsAuthentication = True
                UserName = "" 'no credentials are saved
                Password = "" 'no credentials are saved
            Else
                UseWindowsAuthentication = False
                UserName = Me.txtUserName.Text
                Password = Me.txtPassword.Text
            End If

            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    Private Sub SetValues()
        Try
            'Check frequency
            Select Case CheckSeconds
                Case 600
                    Me.Radio10minutes.Checked = True
                Case 1800
                    Me.Radio30minutes.Checked = True
                Case 3600
                    Me.Radio1hour.Checked = True
                Case 7200
                    Me.Radio2hours.Checked = True
                Case 21600
                    Me.Radio6hours.Checked = True
                Case 86400
                    Me.Radio1day.Checked = True
                Case Else
                    Me.RadioCustomSeconds.Checked = True
            End Select
            ' CheckTime is set from CheckSeconds in every case, so the box shows the stored value
            ' even when no preset matched.
            CheckTime.Text = CheckSeconds

            CheckBox1.Checked = CheckEnabled
            CheckBox2.Checked = LoggingEnabled
            CheckBox3.Checked = NotifyEnabled
            chkSMSNotify.Checked = SMSNotifyEnable

            ' The host name box is filled from GetHostnameAlias and is not read back by
            ' RetrieveValues.
            txtHostName.Text = GetHostnameAlias()
            txtDBServername.Text = DatabaseServer
            txtConnectionTimeout.Text = ConnectionTimeout

            txtUserName.Text = UserName
            txtPassword.Text = Password

            ' Setting the authentication radio fires its handler, which enables or disables the
            ' credential boxes to match.
            If UseWindowsAuthentication Then
                Me.RadioWindowAuthentication.Checked = True
            Else
                Me.RadioSQLAuthentication.Checked = True
            End If

        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Sub

End Class
