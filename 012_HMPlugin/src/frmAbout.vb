' About dialog: on load it puts the version from Assembly.GetCallingAssembly into Label10, and
' clicking LinkLabel1 passes a web address to Process.Start.
Partial Public Class frmAbout

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub frmAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Label10.Text = System.Reflection.Assembly.GetCallingAssembly.GetName.Version.ToString

    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        System.Diagnostics.Process.Start("www.plugin-vendor.example")
    End Sub
End Class
