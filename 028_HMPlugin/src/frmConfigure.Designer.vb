Partial Class FrmConfigure
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents CheckTime As System.Windows.Forms.TextBox
    Friend WithEvents RadioCustomSeconds As System.Windows.Forms.RadioButton
    Friend WithEvents Radio2hours As System.Windows.Forms.RadioButton
    Friend WithEvents Radio6hours As System.Windows.Forms.RadioButton
    Friend WithEvents Radio1day As System.Windows.Forms.RadioButton
    Friend WithEvents Radio1hour As System.Windows.Forms.RadioButton
    Friend WithEvents Radio30minutes As System.Windows.Forms.RadioButton
    Friend WithEvents Radio10minutes As System.Windows.Forms.RadioButton
    Friend WithEvents Reload As System.Windows.Forms.LinkLabel
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox4 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox5 As System.Windows.Forms.CheckBox
    Friend WithEvents chkSMSNotify As System.Windows.Forms.CheckBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FrmConfigure))
        Me.Button1 = New System.Windows.Forms.Button
        Me.CheckBox2 = New System.Windows.Forms.CheckBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Reload = New System.Windows.Forms.LinkLabel
        Me.TreeView1 = New System.Windows.Forms.TreeView
        Me.CheckBox1 = New System.Windows.Forms.CheckBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Label35 = New System.Windows.Forms.Label
        Me.CheckTime = New System.Windows.Forms.TextBox
        Me.RadioCustomSeconds = New System.Windows.Forms.RadioButton
        Me.Radio2hours = New System.Windows.Forms.RadioButton
        Me.Radio6hours = New System.Windows.Forms.RadioButton
        Me.Radio1day = New System.Windows.Forms.RadioButton
        Me.Radio1hour = New System.Windows.Forms.RadioButton
        Me.Radio30minutes = New System.Windows.Forms.RadioButton
        Me.Radio10minutes = New System.Windows.Forms.RadioButton
        Me.CheckBox3 = New System.Windows.Forms.CheckBox
        Me.CheckBox4 = New System.Windows.Forms.CheckBox
        Me.CheckBox5 = New System.Windows.Forms.CheckBox
        Me.chkSMSNotify = New System.Windows.Forms.CheckBox
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(248, 312)
        Me.Button1.Name = "Button1"
        Me.Button1.TabIndex = 13
        Me.Button1.Text = "Save"
        '
        'CheckBox2
        '
        Me.CheckBox2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox2.Location = New System.Drawing.Point(208, 37)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.TabIndex = 12
        Me.CheckBox2.Text = "Logging Enabled"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TextBox1)
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox1.Location = New System.Drawing.Point(16, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(168, 56)
        Me.GroupBox1.TabIndex = 14
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Hostname"
        '
        'TextBox1
        '
        Me.TextBox1.BackColor = System.Drawing.Color.White
        Me.TextBox1.Location = New System.Drawing.Point(8, 24)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ReadOnly = True
        Me.TextBox1.Size = New System.Drawing.Size(152, 20)
        Me.TextBox1.TabIndex = 10
        Me.TextBox1.Text = ""
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Reload)
        Me.GroupBox2.Controls.Add(Me.TreeView1)
        Me.GroupBox2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox2.Location = New System.Drawing.Point(16, 104)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(312, 196)
        Me.GroupBox2.TabIndex = 9
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Installed SW"
        '
        'Reload
        '
        Me.Reload.Location = New System.Drawing.Point(96, 176)
        Me.Reload.Name = "Reload"
        Me.Reload.Size = New System.Drawing.Size(104, 16)
        Me.Reload.TabIndex = 13
        Me.Reload.TabStop = True
        Me.Reload.Text = "Reload SW list"
        '
        'TreeView1
        '
        Me.TreeView1.ImageIndex = -1
        Me.TreeView1.Location = New System.Drawing.Point(8, 16)
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.SelectedImageIndex = -1
        Me.TreeView1.Size = New System.Drawing.Size(296, 152)
        Me.TreeView1.Sorted = True
        Me.TreeView1.TabIndex = 10
        '
        'CheckBox1
        '
        Me.CheckBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox1.Location = New System.Drawing.Point(208, 16)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.TabIndex = 11
        Me.CheckBox1.Text = "Check Enabled"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label35)
        Me.GroupBox3.Controls.Add(Me.CheckTime)
        Me.GroupBox3.Controls.Add(Me.RadioCustomSeconds)
        Me.GroupBox3.Controls.Add(Me.Radio2hours)
        Me.GroupBox3.Controls.Add(Me.Radio6hours)
        Me.GroupBox3.Controls.Add(Me.Radio1day)
        Me.GroupBox3.Controls.Add(Me.Radio1hour)
        Me.GroupBox3.Controls.Add(Me.Radio30minutes)
        Me.GroupBox3.Controls.Add(Me.Radio10minutes)
        Me.GroupBox3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox3.Location = New System.Drawing.Point(344, 16)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(184, 256)
        Me.GroupBox3.TabIndex = 10
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Frequency"
        '
        'Label35
        '
        Me.Label35.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label35.Location = New System.Drawing.Point(124, 214)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(48, 16)
        Me.Label35.TabIndex = 17
        Me.Label35.Text = "Seconds"
        '
        'CheckTime
        '
        Me.CheckTime.Location = New System.Drawing.Point(12, 214)
        Me.CheckTime.Name = "CheckTime"
        Me.CheckTime.Size = New System.Drawing.Size(104, 20)
        Me.CheckTime.TabIndex = 16
        Me.CheckTime.Text = "TextBox2"
        '
        'RadioCustomSeconds
        '
        Me.RadioCustomSeconds.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadioCustomSeconds.Location = New System.Drawing.Point(12, 182)
        Me.RadioCustomSeconds.Name = "RadioCustomSeconds"
        Me.RadioCustomSeconds.Size = New System.Drawing.Size(88, 16)
        Me.RadioCustomSeconds.TabIndex = 15
        Me.RadioCustomSeconds.Text = "Custom"
        '
        'Radio2hours
        '
        Me.Radio2hours.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Radio2hours.Location = New System.Drawing.Point(12, 94)
        Me.Radio2hours.Name = "Radio2hours"
        Me.Radio2hours.Size = New System.Drawing.Size(104, 16)
        Me.Radio2hours.TabIndex = 14
        Me.Radio2hours.Text = "2 Hours"
        '
        'Radio6hours
        '
        Me.Radio6hours.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Radio6hours.Location = New System.Drawing.Point(12, 118)
        Me.Radio6hours.Name = "Radio6hours"
        Me.Radio6hours.Size = New System.Drawing.Size(104, 16)
        Me.Radio6hours.TabIndex = 13
        Me.Radio6hours.Text = "6 Hours"
        '
        'Radio1day
        '
        Me.Radio1day.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Radio1day.Location = New System.Drawing.Point(12, 142)
        Me.Radio1day.Name = "Radio1day"
        Me.Radio1day.Size = New System.Drawing.Size(104, 16)
        Me.Radio1day.TabIndex = 12
        Me.Radio1day.Text = "1 Day"
        '
        'Radio1hour
        '
        Me.Radio1hour.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Radio1hour.Location = New System.Drawing.Point(12, 70)
        Me.Radio1hour.Name = "Radio1hour"
        Me.Radio1hour.Size = New System.Drawing.Size(104, 16)
        Me.Radio1hour.TabIndex = 11
        Me.Radio1hour.Text = "1 Hour"
        '
        'Radio30minutes
        '
        Me.Radio30minutes.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Radio30minutes.Location = New System.Drawing.Point(12, 46)
        Me.Radio30minutes.Name = "Radio30minutes"
        Me.Radio30minutes.Size = New System.Drawing.Size(104, 16)
        Me.Radio30minutes.TabIndex = 10
        Me.Radio30minutes.Text = "30 Minutes"
        '
        'Radio10minutes
        '
        Me.Radio10minutes.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Radio10minutes.Location = New System.Drawing.Point(12, 22)
        Me.Radio10minutes.Name = "Radio10minutes"
        Me.Radio10minutes.Size = New System.Drawing.Size(104, 16)
        Me.Radio10minutes.TabIndex = 9
        Me.Radio10minutes.Text = "10 Minutes"
        '
        'CheckBox3
        '
        Me.CheckBox3.Location = New System.Drawing.Point(16, 312)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.Size = New System.Drawing.Size(144, 16)
        Me.CheckBox3.TabIndex = 15
        Me.CheckBox3.Text = "Filter Microsoft Patch"
        '
        'CheckBox4
        '
        Me.CheckBox4.Location = New System.Drawing.Point(16, 336)
        Me.CheckBox4.Name = "CheckBox4"
        Me.CheckBox4.Size = New System.Drawing.Size(104, 16)
        Me.CheckBox4.TabIndex = 16
        Me.CheckBox4.Text = "Auto Fix"
        '
        'CheckBox5
        '
        Me.CheckBox5.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox5.Location = New System.Drawing.Point(208, 64)
        Me.CheckBox5.Name = "CheckBox5"
        Me.CheckBox5.Size = New System.Drawing.Size(104, 16)
        Me.CheckBox5.TabIndex = 18
        Me.CheckBox5.Text = "Notify Enabled"
        '
        'chkSMSNotify
        '
        Me.chkSMSNotify.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkSMSNotify.Location = New System.Drawing.Point(208, 80)
        Me.chkSMSNotify.Name = "chkSMSNotify"
        Me.chkSMSNotify.Size = New System.Drawing.Size(128, 24)
        Me.chkSMSNotify.TabIndex = 19
        Me.chkSMSNotify.Text = "SMS Notify Enabled"
        '
        'FrmConfigure
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(544, 357)
        Me.Controls.Add(Me.chkSMSNotify)
        Me.Controls.Add(Me.CheckBox5)
        Me.Controls.Add(Me.CheckBox4)
        Me.Controls.Add(Me.CheckBox3)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.CheckBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.CheckBox1)
        Me.Controls.Add(Me.GroupBox3)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FrmConfigure"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Check Installed SW Configuration"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
