Partial Class FrmConfigure
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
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
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents txtHostName As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents btnRemove As System.Windows.Forms.Button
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
        Me.btnSave = New System.Windows.Forms.Button
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.txtHostName = New System.Windows.Forms.TextBox
        Me.GroupBox6 = New System.Windows.Forms.GroupBox
        Me.btnRemove = New System.Windows.Forms.Button
        Me.ListBox1 = New System.Windows.Forms.ListBox
        Me.btnAdd = New System.Windows.Forms.Button
        Me.ComboBox1 = New System.Windows.Forms.ComboBox
        Me.CheckBox3 = New System.Windows.Forms.CheckBox
        Me.chkSMSNotify = New System.Windows.Forms.CheckBox
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.SuspendLayout()
        '
        'CheckBox1
        '
        Me.CheckBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox1.Location = New System.Drawing.Point(45, 272)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.TabIndex = 3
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
        Me.GroupBox3.Size = New System.Drawing.Size(184, 248)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Frequency"
        '
        'Label35
        '
        Me.Label35.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label35.Location = New System.Drawing.Point(124, 210)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(48, 16)
        Me.Label35.TabIndex = 17
        Me.Label35.Text = "Seconds"
        '
        'CheckTime
        '
        Me.CheckTime.Location = New System.Drawing.Point(12, 210)
        Me.CheckTime.Name = "CheckTime"
        Me.CheckTime.Size = New System.Drawing.Size(104, 20)
        Me.CheckTime.TabIndex = 16
        Me.CheckTime.Text = "TextBox2"
        '
        'RadioCustomSeconds
        '
        Me.RadioCustomSeconds.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.RadioCustomSeconds.Location = New System.Drawing.Point(12, 174)
        Me.RadioCustomSeconds.Name = "RadioCustomSeconds"
        Me.RadioCustomSeconds.Size = New System.Drawing.Size(88, 16)
        Me.RadioCustomSeconds.TabIndex = 15
        Me.RadioCustomSeconds.Text = "Custom"
        '
        'Radio2hours
        '
        Me.Radio2hours.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Radio2hours.Location = New System.Drawing.Point(12, 100)
        Me.Radio2hours.Name = "Radio2hours"
        Me.Radio2hours.Size = New System.Drawing.Size(104, 16)
        Me.Radio2hours.TabIndex = 14
        Me.Radio2hours.Text = "2 Hours"
        '
        'Radio6hours
        '
        Me.Radio6hours.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Radio6hours.Location = New System.Drawing.Point(12, 125)
        Me.Radio6hours.Name = "Radio6hours"
        Me.Radio6hours.Size = New System.Drawing.Size(104, 16)
        Me.Radio6hours.TabIndex = 13
        Me.Radio6hours.Text = "6 Hours"
        '
        'Radio1day
        '
        Me.Radio1day.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Radio1day.Location = New System.Drawing.Point(12, 150)
        Me.Radio1day.Name = "Radio1day"
        Me.Radio1day.Size = New System.Drawing.Size(104, 16)
        Me.Radio1day.TabIndex = 12
        Me.Radio1day.Text = "1 Day"
        '
        'Radio1hour
        '
        Me.Radio1hour.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Radio1hour.Location = New System.Drawing.Point(12, 76)
        Me.Radio1hour.Name = "Radio1hour"
        Me.Radio1hour.Size = New System.Drawing.Size(104, 16)
        Me.Radio1hour.TabIndex = 11
        Me.Radio1hour.Text = "1 Hour"
        '
        'Radio30minutes
        '
        Me.Radio30minutes.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Radio30minutes.Location = New System.Drawing.Point(12, 52)
        Me.Radio30minutes.Name = "Radio30minutes"
        Me.Radio30minutes.Size = New System.Drawing.Size(104, 16)
        Me.Radio30minutes.TabIndex = 10
        Me.Radio30minutes.Text = "30 Minutes"
        '
        'Radio10minutes
        '
        Me.Radio10minutes.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Radio10minutes.Location = New System.Drawing.Point(12, 29)
        Me.Radio10minutes.Name = "Radio10minutes"
        Me.Radio10minutes.Size = New System.Drawing.Size(104, 16)
        Me.Radio10minutes.TabIndex = 9
        Me.Radio10minutes.Text = "10 Minutes"
        '
        'CheckBox2
        '
        Me.CheckBox2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox2.Location = New System.Drawing.Point(45, 296)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.TabIndex = 4
        Me.CheckBox2.Text = "Logging Enabled"
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(224, 288)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.TabIndex = 5
        Me.btnSave.Text = "Save"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.txtHostName)
        Me.GroupBox4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox4.Location = New System.Drawing.Point(24, 16)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(136, 40)
        Me.GroupBox4.TabIndex = 0
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Host Name"
        '
        'txtHostName
        '
        Me.txtHostName.BackColor = System.Drawing.Color.White
        Me.txtHostName.Location = New System.Drawing.Point(8, 16)
        Me.txtHostName.Name = "txtHostName"
        Me.txtHostName.ReadOnly = True
        Me.txtHostName.Size = New System.Drawing.Size(120, 20)
        Me.txtHostName.TabIndex = 0
        Me.txtHostName.Text = ""
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.btnRemove)
        Me.GroupBox6.Controls.Add(Me.ListBox1)
        Me.GroupBox6.Controls.Add(Me.btnAdd)
        Me.GroupBox6.Controls.Add(Me.ComboBox1)
        Me.GroupBox6.Location = New System.Drawing.Point(8, 64)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(176, 200)
        Me.GroupBox6.TabIndex = 1
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Parameters"
        '
        'btnRemove
        '
        Me.btnRemove.Location = New System.Drawing.Point(112, 174)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(56, 23)
        Me.btnRemove.TabIndex = 3
        Me.btnRemove.Text = "Remove"
        '
        'ListBox1
        '
        Me.ListBox1.Location = New System.Drawing.Point(8, 48)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(160, 121)
        Me.ListBox1.TabIndex = 2
        '
        'btnAdd
        '
        Me.btnAdd.Location = New System.Drawing.Point(128, 16)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(40, 23)
        Me.btnAdd.TabIndex = 1
        Me.btnAdd.Text = "Add"
        '
        'ComboBox1
        '
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.Location = New System.Drawing.Point(8, 16)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(112, 21)
        Me.ComboBox1.TabIndex = 0
        '
        'CheckBox3
        '
        Me.CheckBox3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox3.Location = New System.Drawing.Point(45, 320)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.TabIndex = 7
        Me.CheckBox3.Text = "Notify Enabled"
        '
        'chkSMSNotify
        '
        Me.chkSMSNotify.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkSMSNotify.Location = New System.Drawing.Point(45, 344)
        Me.chkSMSNotify.Name = "chkSMSNotify"
        Me.chkSMSNotify.Size = New System.Drawing.Size(128, 24)
        Me.chkSMSNotify.TabIndex = 9
        Me.chkSMSNotify.Text = "SMS Notify Enabled"
        '
        'FrmConfigure
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(400, 369)
        Me.Controls.Add(Me.chkSMSNotify)
        Me.Controls.Add(Me.CheckBox3)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.CheckBox2)
        Me.Controls.Add(Me.CheckBox1)
        Me.Controls.Add(Me.GroupBox3)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FrmConfigure"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Check Scheduled  Task  Configuration"
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
