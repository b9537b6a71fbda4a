''' <summary>
''' A proxy settings form: the checkbox decides whether the username and password boxes can be
''' edited, and the button asks for confirmation, writes the address, port, credentials and checkbox
''' state as strings under one registry key, then closes the form.
''' </summary>
Public Class ProxyCfg
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#End Region

    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        ' The credential boxes are editable only while the box is checked.
        If CheckBox1.Checked Then
            Username.Enabled = True
            Password.Enabled = True
        Else
            Username.Enabled = False
            Password.Enabled = False
        End If

    End Sub


    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If MsgBox("Do you want to save parameters ?", MsgBoxStyle.YesNo, "PelveNia Interface") = MsgBoxResult.Yes Then
            RegFunctions.WriteStringValue("HKLM\SOFTWARE\PelveNia\CheckForUpdate\ProxyAddress", Address.Text)
            RegFunctions.WriteStringValue("HKLM\SOFTWARE\PelveNia\CheckForUpdate\ProxyPort", Port.Text)
            RegFunctions.WriteStringValue("HKLM\SOFTWARE\PelveNia\CheckForUpdate\ProxyUser", Username.Text)
            RegFunctions.WriteStringValue("HKLM\SOFTWARE\PelveNia\CheckForUpdate\ProxyPassword", Password.Text)
            ' CStr of a Boolean gives the text "True" or "False", so code reading this value gets
            ' that text back.
            RegFunctions.WriteStringValue("HKLM\SOFTWARE\PelveNia\CheckForUpdate\ProxyAuthenticated", CStr(CheckBox1.Checked))
        End If
        ' The form closes even when the user answers No, so unsaved edits are lost.
        Close()
    End Sub


    Private Sub Port_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            ' Blank or whitespace-only text is skipped. Otherwise CInt serves only as a numeric
            ' check: "80a" throws and shows the warning, and the parsed number is discarded.
            If Trim(Port.Text) <> "" Then
                Dim SNMPPort As Integer = CInt(Port.Text)
            End If
        Catch ex As Exception
            MsgBox("Invalid character", MsgBoxStyle.Exclamation, "PelveNia")
        End Try
    End Sub


End Class
