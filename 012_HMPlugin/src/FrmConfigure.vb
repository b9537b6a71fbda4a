' The form edits a set of monitoring settings held in variables such as CheckSeconds,
' CheckThreshold and CheckType. On load it calls ReadValues and then SetValues to copy those
' variables into the controls. On save it runs ValidateInput, RetrieveValues and WriteValues to
' copy them back. The check interval comes either from preset radio buttons that write seconds
' into CheckTime, or from typed text that selects the custom option once it passes range checks.
' Option Strict Off lets text be compared with and assigned to numbers without explicit
' conversion.
Option Strict Off
Option Explicit On 
Imports System.ComponentModel
Public Class FrmConfigure

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#Region "Form Code"
    ''' <summary>
    ''' Each preset acts only when its button becomes checked, because CheckedChanged also fires on
    ''' the button being unchecked. The seconds written here, such as 600 for ten minutes, are what
    ''' RetrieveValues later stores in CheckSeconds.
    ''' </summary>
    Private Sub Radio10minutes_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Radio10minutes.CheckedChanged
        If Radio10minutes.Checked = True Then
            CheckTime.Text = "600"
        End If
    End Sub
    Private Sub Radio30minutes_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Radio30minutes.CheckedChanged
        If Radio30minutes.Checked = True Then
            CheckTime.Text = "1800"
        End If
    End Sub
    Private Sub Radio1hour_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Radio1hour.CheckedChanged
        If Radio1hour.Checked = True Then
            CheckTime.Text = "3600"
        End If
    End Sub
    Private Sub Radio2hours_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Radio2hours.CheckedChanged
        If Radio2hours.Checked = True Then
            CheckTime.Text = "7200"
        End If
    End Sub
    Private Sub Radio6hours_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Radio6hours.CheckedChanged
        If Radio6hours.Checked = True Then
            CheckTime.Text = "21600"
        End If
    End Sub
    Private Sub Radio1day_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Radio1day.CheckedChanged
        If Radio1day.Checked = True Then
            CheckTime.Text = "86400"
        End If
    End Sub
    ''' <summary>
    ''' Runs when the interval box loses focus: non-numeric text or a value under 60 shows a message
    ''' and returns focus to the box. A value in range marks the custom option, so typing 90 checks
    ''' RadioCustomSeconds, while 45 is rejected.
    ''' </summary>
    Private Sub CheckTime_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckTime.LostFocus
        If Not IsNumeric(CheckTime.Text) = True Then
            MsgBox("The value is incorrect", MsgBoxStyle.Exclamation, "Pelvenia Interface")
            CheckTime.Focus()
        ElseIf CheckTime.Text < 60 Then
            MsgBox("The value is incorrect, minimum time is 60 seconds", MsgBoxStyle.Exclamation, "Pelvenia Interface")
            CheckTime.Focus()
        ElseIf Convert.ToDouble(CheckTime.Text.Trim) > 5184000 Then
            MsgBox("The value is incorrect, maximum time is 5184000 seconds(1 Day)", MsgBoxStyle.Exclamation, "Pelvenia Interface")
            CheckTime.Focus()
        Else
            RadioCustomSeconds.Checked = True
        End If
    End Sub
    Private Sub FrmConfigure_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ReadValues()
            SetValues()
        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Yes writes only if validation passes and RetrieveValues succeeds, and a failed validation
    ''' cancels the close so the threshold can be corrected. Cancel keeps the form open, and No
    ''' closes without saving.
    ''' </summary>
    Private Sub FrmConfigure_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Select Case MsgBox("Do you want to save parameters ?", MsgBoxStyle.YesNoCancel, "Pelvenia")
            Case MsgBoxResult.Yes
                If ValidateInput() = True Then
                    If RetrieveValues() = True Then
                        WriteValues()
                    End If
                Else
                    e.Cancel = True
                End If
            Case MsgBoxResult.Cancel
                e.Cancel = True
        End Select
    End Sub
    ''' <summary>
    ''' Me.Close raises Closing, so the save question is still asked after this button has already
    ''' written the values.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If ValidateInput() = True Then
            RetrieveValues()
            WriteValues()
            Me.Close()
        End If
    End Sub
    Private Sub CheckNetworkValue_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckNetworkValue.LostFocus
        ValidateInput()
    End Sub
    ''' <summary>
    ''' Returns True only for a numeric threshold of zero or more: "-1" and "abc" show a message and
    ''' move focus back, while "0" passes.
    ''' </summary>
    Private Function ValidateInput() As Boolean
        ValidateInput = False
        If IsNumeric(CheckNetworkValue.Text) Then
            If CheckNetworkValue.Text < 0 Then
                MsgBox("The value is incorrect", MsgBoxStyle.Exclamation, "Pelvenia Interface")
                CheckNetworkValue.Focus()
            Else
                ValidateInput = True
            End If
        Else
            MsgBox("The value is incorrect", MsgBoxStyle.Exclamation, "Pelvenia Interface")
            CheckNetworkValue.Focus()
        End If
    End Function
    ''' <summary>
    ''' Copies control states into the settings variables. Any conversion failure, such as
    ''' non-numeric CheckTime text going into CheckSeconds, is caught and returns False so the
    ''' closing handler skips WriteValues.
    ''' </summary>
    Private Function RetrieveValues() As Boolean
        Try
            CheckSeconds = CheckTime.Text
            CheckEnabled = CheckBox1.Checked
            LoggingEnabled = CheckBox2.Checked
            NotifyEnabled = CheckBox3.Checked
            SMSNotifyEnable = chkSMSNotify.Checked

            ' CheckType falls back to "Accurate" whenever neither of the first two radio buttons
            ' is checked.
            If RadioButton31.Checked Then
                CheckType = "Simple"
            ElseIf RadioButton32.Checked Then
                CheckType = "Medium"
            Else
                CheckType = "Accurate"
            End If
            ' A blank threshold box is stored as 5.
            CheckThreshold = IIf(CheckNetworkValue.Text.Trim <> "", CheckNetworkValue.Text.Trim, 5)

            RetrieveValues = True
        Catch ex As Exception
            RetrieveValues = False
        End Try
    End Function
    Private Sub SetValues()
        Try
            ' An exact match selects a preset, while any other value, such as 900, selects the
            ' custom button. Checking a preset fires its handler, which writes the same seconds
            ' that the line below also writes.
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
            CheckTime.Text = CheckSeconds
            CheckBox1.Checked = CheckEnabled
            CheckBox2.Checked = LoggingEnabled
            CheckBox3.Checked = NotifyEnabled
            chkSMSNotify.Checked = SMSNotifyEnable
            TextBox1.Text = GetHostnameAlias()
            ' A zero threshold is shown as 5, matching the default that RetrieveValues uses for
            ' blank input.
            If CheckThreshold = 0 Then
                CheckThreshold = 5
            End If
            CheckNetworkValue.Text = CheckThreshold

            ' An unrecognised CheckType leaves all three type buttons as they were.
            Select Case CheckType
                Case "Simple"
                    RadioButton31.Checked = True
                Case "Medium"
                    RadioButton32.Checked = True
                Case "Accurate"
                    RadioButton33.Checked = True
            End Select
        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Sub
#End Region
End Class
