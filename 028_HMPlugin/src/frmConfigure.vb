''' <summary>
''' Holds the options dialog, which shows and edits a set of shared settings not declared in this
''' class: the check interval in seconds, several on/off flags and a list of names shown in
''' TreeView1. On load, ReadValues runs first and SetValues then copies the shared values onto the
''' controls. Preset radio buttons fill the seconds box, and a typed value is range-checked when the
''' box loses focus. On the way out, RetrieveValues copies the controls back into the shared values
''' before WriteValues runs. The list can also be refilled at any time through GetSWList.
''' </summary>
Public Class FrmConfigure

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' CheckedChanged also fires on the button being unchecked, so the text is written only for the
    ''' newly selected preset, here 10 minutes as "600" seconds; the other preset handlers follow
    ''' the same pattern.
    ''' </summary>
    Private Sub Radio10minutes_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Radio10minutes.CheckedChanged
        If Radio10minutes.Checked Then
            CheckTime.Text = "600"
        End If
    End Sub

    Private Sub Radio30minutes_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Radio30minutes.CheckedChanged
        If Radio30minutes.Checked Then
            CheckTime.Text = "1800"
        End If
    End Sub

    Private Sub Radio1hour_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Radio1hour.CheckedChanged
        If Radio1hour.Checked Then
            CheckTime.Text = "3600"
        End If
    End Sub

    Private Sub Radio2hours_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Radio2hours.CheckedChanged
        If Radio2hours.Checked Then
            CheckTime.Text = "7200"
        End If
    End Sub

    Private Sub Radio6hours_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Radio6hours.CheckedChanged
        If Radio6hours.Checked Then
            CheckTime.Text = "21600"
        End If
    End Sub

    Private Sub Radio1day_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Radio1day.CheckedChanged
        If Radio1day.Checked Then
            CheckTime.Text = "86400"
        End If
    End Sub

    ''' <summary>
    ''' The numeric test comes first so that CDbl cannot throw on text such as "abc". A failure
    ''' shows a message and puts focus back in the box. A value such as "30" fails the minimum,
    ''' while "900" passes and selects the custom radio button.
    ''' </summary>
    Private Sub CheckTime_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckTime.LostFocus
        If Not IsNumeric(CheckTime.Text) Then
            MsgBox("The value is incorrect", MsgBoxStyle.Exclamation, "Pelvenia Interface")
            CheckTime.Focus()
            Exit Sub
        End If
        If CDbl(CheckTime.Text) < 60 Then
            MsgBox("The value is incorrect, minimum time is 60 seconds", MsgBoxStyle.Exclamation, "Pelvenia Interface")
            CheckTime.Focus()
            Exit Sub
        End If
        If Convert.ToDouble(CheckTime.Text.Trim) > 5184000 Then
            MsgBox("The value is incorrect, maximum time is 5184000 seconds(1 Day)", MsgBoxStyle.Exclamation, "Pelvenia Interface")
            CheckTime.Focus()
            Exit Sub
        End If
        RadioCustomSeconds.Checked = True

    End Sub
    ''' <summary>
    ''' If either step throws, the error is logged and the form opens with whatever controls were
    ''' already set.
    ''' </summary>
    Private Sub FrmConfigure_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ReadValues()
            SetValues()
        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Yes saves only when RetrieveValues succeeded, No closes without saving, and Cancel keeps the
    ''' form open. Button1's Close call also raises this event, so the prompt appears after that
    ''' button as well.
    ''' </summary>
    Private Sub FrmConfigure_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Select Case MsgBox("Do you want to save parameters ?", MsgBoxStyle.YesNoCancel, "Pelvenia")
            Case MsgBoxResult.Yes
                If RetrieveValues() Then
                    WriteValues()
                End If
            Case MsgBoxResult.No
            Case MsgBoxResult.Cancel
                e.Cancel = True
        End Select
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        RetrieveValues()
        WriteValues()
        Close()
    End Sub

    ''' <summary>
    ''' The nodes are cleared first so that the refilled list does not append to the old one. A
    ''' Nothing array leaves the tree empty.
    ''' </summary>
    Private Sub Reload_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles Reload.LinkClicked
        TreeView1.Nodes.Clear()
        GetSWList()
        If SWArray Is Nothing = False Then
            For Each switem As String In SWArray
                TreeView1.Nodes.Add(switem)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns False if any assignment throws; the values assigned before the failure stay changed.
    ''' </summary>
    Private Function RetrieveValues() As Boolean
        Try
            CheckSeconds = CheckTime.Text
            CheckEnabled = CheckBox1.Checked
            LoggingEnabled = CheckBox2.Checked
            NotifyEnabled = CheckBox5.Checked
            SMSNotifyEnable = chkSMSNotify.Checked
            ' The array grows by one for each node. The first node gives ReDim(0), which is length
            ' 1. The third gives ReDim Preserve(2), which is length 3, and is stored at index 2.
            ' An empty tree leaves SWArray as Nothing.
            SWArray = Nothing
            For Each swnode As TreeNode In TreeView1.Nodes
                If SWArray Is Nothing Then
                    ReDim SWArray(0)
                Else
                    ReDim Preserve SWArray(SWArray.Length)
                End If
                SWArray(SWArray.Length - 1) = swnode.Text

            Next
            FilterMSPatch = CheckBox3.Checked
            AutoFix = CheckBox4.Checked
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Sub SetValues()
        Try
            ' Only an exact preset value selects its radio button. For example, 900 falls to the
            ' custom option.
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

            ' This is set after the radio button, so the stored value is what ends up in the box,
            ' even though a preset handler has already written its own text.
            CheckTime.Text = CheckSeconds
            CheckBox1.Checked = CheckEnabled
            CheckBox2.Checked = LoggingEnabled
            CheckBox5.Checked = NotifyEnabled
            chkSMSNotify.Checked = SMSNotifyEnable
            TextBox1.Text = GetHostnameAlias()
            TreeView1.Nodes.Clear()
            If SWArray Is Nothing = False Then
                For Each switem As String In SWArray
                    TreeView1.Nodes.Add(switem)
                Next
            End If
            CheckBox3.Checked = FilterMSPatch
            CheckBox4.Checked = AutoFix
        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Sub

End Class
