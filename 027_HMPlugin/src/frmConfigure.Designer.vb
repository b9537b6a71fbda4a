Partial Public Class FrmConfigure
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

    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents CheckTime As System.Windows.Forms.TextBox
    Friend WithEvents RadioCustomSeconds As System.Windows.Forms.RadioButton
    Friend WithEvents Radio2hours As System.Windows.Forms.RadioButton
    Friend WithEvents Radio6hours As System.Windows.Forms.RadioButton
    Friend WithEvents Radio1day As System.Windows.Forms.RadioButton
    Friend WithEvents Radio1hour As System.Windows.Forms.RadioButton
    Friend WithEvents Radio30minutes As System.Windows.Forms.RadioButton
    Friend WithEvents Radio10minutes As System.Windows.Forms.RadioButton
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents CheckDiskValue As System.Windows.Forms.TextBox
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents chkSMSNotify As System.Windows.Forms.CheckBox

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FrmConfigure))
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
        Me.CheckBox2 = New System.Windows.Forms.CheckBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.CheckDiskValue = New System.Windows.Forms.TextBox
        Me.RadioButton2 = New System.Windows.Forms.RadioButton
        Me.RadioButton1 = New System.Windows.Forms.RadioButton
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.CheckBox3 = New System.Windows.Forms.CheckBox
        Me.chkSMSNotify = New System.Windows.Forms.CheckBox
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'CheckBox1
        '
        Me.CheckBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox1.Location = New System.Drawing.Point(24, 224)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.TabIndex = 5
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
        Me.GroupBox3.Location = New System.Drawing.Point(192, 16)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(184, 256)
        Me.GroupBox3.TabIndex = 4
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Frequency"
        '
        'Label35
        '
        Me.Label35.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label35.Location = New System.Drawing.Point(124, 217)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(48, 19)
        Me.Label35.TabIndex = 17
        Me.Label35.Text = "Seconds"
        '
        'CheckTime
        '
        Me.CheckTime.Location = New System.Drawing.Point(24, 214)
        Me.CheckTime.Name = "CheckTime"
        Me.CheckTime.Size = New System.Drawing.Size(96, 20)
        Me.CheckTime.TabIndex = 16
        Me.CheckTime.Text = "TextBox2"
        '
        'RadioCustomSeconds
        '
        Me.RadioCustomSeconds.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadioCustomSeconds.Location = New System.Drawing.Point(24, 184)
        Me.RadioCustomSeconds.Name = "RadioCustomSeconds"
        Me.RadioCustomSeconds.Size = New System.Drawing.Size(88, 16)
        Me.RadioCustomSeconds.TabIndex = 15
        Me.RadioCustomSeconds.Text = "Custom"
        '
        'Radio2hours
        '
        Me.Radio2hours.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Radio2hours.Location = New System.Drawing.Point(24, 96)
        Me.Radio2hours.Name = "Radio2hours"
        Me.Radio2hours.Size = New System.Drawing.Size(104, 16)
        Me.Radio2hours.TabIndex = 14
        Me.Radio2hours.Text = "2 Hours"
        '
        'Radio6hours
        '
        Me.Radio6hours.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Radio6hours.Location = New System.Drawing.Point(24, 120)
        Me.Radio6hours.Name = "Radio6hours"
        Me.Radio6hours.Size = New System.Drawing.Size(104, 16)
        Me.Radio6hours.TabIndex = 13
        Me.Radio6hours.Text = "6 Hours"
        '
        'Radio1day
        '
        Me.Radio1day.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Radio1day.Location = New System.Drawing.Point(24, 144)
        Me.Radio1day.Name = "Radio1day"
        Me.Radio1day.Size = New System.Drawing.Size(104, 16)
        Me.Radio1day.TabIndex = 12
        Me.Radio1day.Text = "1 Day"
        '
        'Radio1hour
        '
        Me.Radio1hour.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Radio1hour.Location = New System.Drawing.Point(24, 72)
        Me.Radio1hour.Name = "Radio1hour"
        Me.Radio1hour.Size = New System.Drawing.Size(104, 16)
        Me.Radio1hour.TabIndex = 11
        Me.Radio1hour.Text = "1 Hour"
        '
        'Radio30minutes
        '
        Me.Radio30minutes.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Radio30minutes.Location = New System.Drawing.Point(24, 48)
        Me.Radio30minutes.Name = "Radio30minutes"
        Me.Radio30minutes.Size = New System.Drawing.Size(104, 16)
        Me.Radio30minutes.TabIndex = 10
        Me.Radio30minutes.Text = "30 Minutes"
        '
        'Radio10minutes
        '
        Me.Radio10minutes.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Radio10minutes.Location = New System.Drawing.Point(24, 24)
        Me.Radio10minutes.Name = "Radio10minutes"
        Me.Radio10minutes.Size = New System.Drawing.Size(104, 16)
        Me.Radio10minutes.TabIndex = 9
        Me.Radio10minutes.Text = "10 Minutes"
        '
        'CheckBox2
        '
        Me.CheckBox2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox2.Location = New System.Drawing.Point(24, 248)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.TabIndex = 6
        Me.CheckBox2.Text = "Logging Enabled"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(272, 288)
        Me.Button1.Name = "Button1"
        Me.Button1.TabIndex = 7
        Me.Button1.Text = "Save"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.CheckDiskValue)
        Me.GroupBox2.Controls.Add(Me.RadioButton2)
        Me.GroupBox2.Controls.Add(Me.RadioButton1)
        Me.GroupBox2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox2.Location = New System.Drawing.Point(24, 80)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(152, 128)
        Me.GroupBox2.TabIndex = 8
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Disk Free Space"
        '
        'Label4
        '
        Me.Label4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label4.Location = New System.Drawing.Point(104, 96)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(32, 24)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Label4"
        '
        'CheckDiskValue
        '
        Me.CheckDiskValue.Location = New System.Drawing.Point(16, 88)
        Me.CheckDiskValue.Name = "CheckDiskValue"
        Me.CheckDiskValue.Size = New System.Drawing.Size(88, 20)
        Me.CheckDiskValue.TabIndex = 2
        Me.CheckDiskValue.Text = "TextBox1"
        '
        'RadioButton2
        '
        Me.RadioButton2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadioButton2.Location = New System.Drawing.Point(16, 48)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(56, 24)
        Me.RadioButton2.TabIndex = 1
        Me.RadioButton2.Text = "Value"
        '
        'RadioButton1
        '
        Me.RadioButton1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadioButton1.Location = New System.Drawing.Point(16, 24)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(80, 24)
        Me.RadioButton1.TabIndex = 0
        Me.RadioButton1.Text = "Percentage"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TextBox1)
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox1.Location = New System.Drawing.Point(24, 16)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(152, 56)
        Me.GroupBox1.TabIndex = 9
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Hostname"
        '
        'TextBox1
        '
        Me.TextBox1.BackColor = System.Drawing.Color.White
        Me.TextBox1.Location = New System.Drawing.Point(8, 24)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ReadOnly = True
        Me.TextBox1.Size = New System.Drawing.Size(136, 20)
        Me.TextBox1.TabIndex = 10
        Me.TextBox1.Text = ""
        '
        'CheckBox3
        '
        Me.CheckBox3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox3.Location = New System.Drawing.Point(24, 272)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.TabIndex = 11
        Me.CheckBox3.Text = "Notify Enabled"
        '
        'chkSMSNotify
        '
        Me.chkSMSNotify.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkSMSNotify.Location = New System.Drawing.Point(24, 296)
        Me.chkSMSNotify.Name = "chkSMSNotify"
        Me.chkSMSNotify.Size = New System.Drawing.Size(128, 24)
        Me.chkSMSNotify.TabIndex = 12
        Me.chkSMSNotify.Text = "SMS Notify Enabled"
        '
        'FrmConfigure
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(408, 326)
        Me.Controls.Add(Me.chkSMSNotify)
        Me.Controls.Add(Me.CheckBox3)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.CheckBox2)
        Me.Controls.Add(Me.CheckBox1)
        Me.Controls.Add(Me.GroupBox3)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FrmConfigure"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Check Disk Configuration"
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
