' Shows an About dialog with the assembly version in a label and opens a web site when the link
' label is clicked.
Imports System.Reflection
Public Class frmAbout

    Private Sub frmAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Label10.Text = Assembly.GetCallingAssembly.GetName.Version.ToString()
    End Sub


    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        System.Diagnostics.Process.Start("www.plugin-site.example")
    End Sub
End Class
