' Lets the user pick how often a check runs, in seconds, from preset radio buttons or a custom
' value kept in the CheckTime box. Each preset is wired twice with the same number: a client
' onClick calls SetFrequency in the browser, and a server CheckedChanged handler writes it into
' the box on postback. CheckSeconds reads the box as an integer and, when set, selects the
' matching preset or the custom option.
Partial Class UserControls_ucFrequency
    Inherits System.Web.UI.UserControl

    Protected Sub Radio10minutes_CheckedChanged(sender As Object, e As EventArgs) Handles Radio10minutes.CheckedChanged

        ' Only a change to checked writes the value; unchecking leaves the box as it is.
        If Radio10minutes.Checked = True Then
            CheckTime.Text = "600"
        End If
    End Sub

    Protected Sub Radio30minutes_CheckedChanged(sender As Object, e As EventArgs) Handles Radio30minutes.CheckedChanged

        If Radio30minutes.Checked = True Then
            CheckTime.Text = "1800"
        End If
    End Sub

    Protected Sub Radio1hour_CheckedChanged(sender As Object, e As EventArgs) Handles Radio1hour.CheckedChanged

        If Radio1hour.Checked = True Then
            CheckTime.Text = "3600"
        End If
    End Sub

    Protected Sub Radio2hours_CheckedChanged(sender As Object, e As EventArgs) Handles Radio2hours.CheckedChanged

        If Radio2hours.Checked = True Then
            CheckTime.Text = "7200"
        End If
    End Sub

    Protected Sub Radio6hours_CheckedChanged(sender As Object, e As EventArgs) Handles Radio6hours.CheckedChanged

        If Radio6hours.Checked = True Then
            CheckTime.Text = "21600"
        End If
    End Sub

    Protected Sub Radio1day_CheckedChanged(sender As Object, e As EventArgs) Handles Radio1day.CheckedChanged

        If Radio1day.Checked = True Then
            CheckTime.Text = "86400"
        End If
    End Sub

    Property CheckSeconds As Integer

        Get
            ' Throws if the box is empty or does not hold a whole number.
            Return CInt(CheckTime.Text)

        End Get


        Set(value As Integer)
            SetValue(value)
            CheckTime.Text = CStr(value)
        End Set
    End Property

    Private Sub SetValue(iCheckSeconds As Integer)

        ' Any value without a preset, such as 5400, selects the custom option and is still written
        ' to the box by the setter.
        Select Case iCheckSeconds
            Case 600
                Radio10minutes.Checked = True
                Exit Select

            Case 1800
                Radio30minutes.Checked = True
                Exit Select

            Case 3600
                Radio1hour.Checked = True
                Exit Select

            Case 7200
                Radio2hours.Checked = True
                Exit Select

            Case 21600
                Radio6hours.Checked = True
                Exit Select

            Case 86400
                Radio1day.Checked = True
                Exit Select

            Case Else
                RadioCustomSeconds.Checked = True

        End Select

    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' These numbers must match the handlers and SetValue, or the browser and the server
        ' disagree on what a preset means.
        Radio10minutes.Attributes.Add("onClick", "SetFrequency('600')")
        Radio30minutes.Attributes.Add("onClick", "SetFrequency('1800')")
        Radio1hour.Attributes.Add("onClick", "SetFrequency('3600')")
        Radio2hours.Attributes.Add("onClick", "SetFrequency('7200')")
        Radio6hours.Attributes.Add("onClick", "SetFrequency('21600')")
        Radio1day.Attributes.Add("onClick", "SetFrequency('86400')")

    End Sub

End Class
