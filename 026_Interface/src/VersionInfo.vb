''' <summary>
''' Shows a newer release found by the update check: its details and the download link.
''' </summary>
Public Class VersionInfo
    Inherits System.Windows.Forms.Form

    Friend WithEvents Version As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.Version = New System.Windows.Forms.Label
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel
        Me.SuspendLayout()
        Me.Version.Location = New System.Drawing.Point(12, 12)
        Me.Version.Size = New System.Drawing.Size(360, 20)
        Me.Version.Text = "A new version is available: "
        Me.TextBox1.Location = New System.Drawing.Point(12, 36)
        Me.TextBox1.Multiline = True
        Me.TextBox1.ReadOnly = True
        Me.TextBox1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox1.Size = New System.Drawing.Size(360, 160)
        Me.LinkLabel1.Location = New System.Drawing.Point(12, 204)
        Me.LinkLabel1.Size = New System.Drawing.Size(360, 20)
        Me.ClientSize = New System.Drawing.Size(384, 236)
        Me.Controls.Add(Me.Version)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.LinkLabel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Text = "PelveNia - Check for update"
        Me.ResumeLayout(False)
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Main.OpenBrowser(LinkLabel1.Text)
    End Sub

End Class
