Option Explicit On 

Imports Microsoft.Win32
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Net.Sockets
Imports AssetGrid
Imports ImportConfiguration.importTables
Imports ReportsMGMT

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form
#Region " Windows Forms Designer generated code "
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponentPart2()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(MainForm))
        Me.UiGroupBox3.Controls.Add(Me.SMSNotificationAPIID)
        Me.UiGroupBox3.Controls.Add(Me.SMSNotificationPassword)
        Me.UiGroupBox3.Controls.Add(Me.Label30)
        Me.UiGroupBox3.Controls.Add(Me.Label28)
        Me.UiGroupBox3.Controls.Add(Me.SMSNotificationEnabled)
        Me.UiGroupBox3.Controls.Add(Me.PictureBox3)
        Me.UiGroupBox3.Controls.Add(Me.Button3)
        Me.UiGroupBox3.Controls.Add(Me.Label10)
        Me.UiGroupBox3.Controls.Add(Me.SMSNotificationReceiver)
        Me.UiGroupBox3.Controls.Add(Me.Label12)
        Me.UiGroupBox3.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UiGroupBox3.ImageList = Me.smallimageList
        Me.UiGroupBox3.Location = New System.Drawing.Point(20, 24)
        Me.UiGroupBox3.Name = "UiGroupBox3"
        Me.UiGroupBox3.Size = New System.Drawing.Size(432, 296)
        Me.UiGroupBox3.TabIndex = 0
        Me.UiGroupBox3.Text = "SMS Configuration"
        Me.UiGroupBox3.VisualStyle = Janus.Windows.UI.Dock.PanelVisualStyle.Office2003
        '
        'Label39
        '
        Me.Label39.BackColor = System.Drawing.Color.Transparent
        Me.Label39.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label39.Location = New System.Drawing.Point(116, 248)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(304, 28)
        Me.Label39.TabIndex = 110
        Me.Label39.Text = "Yo can get this User name, Password and API ID from registering with Clickatell"
        '
        'btnRegisterToClickatell
        '
        Me.btnRegisterToClickatell.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRegisterToClickatell.Location = New System.Drawing.Point(224, 212)
        Me.btnRegisterToClickatell.Name = "btnRegisterToClickatell"
        Me.btnRegisterToClickatell.Size = New System.Drawing.Size(144, 24)
        Me.btnRegisterToClickatell.TabIndex = 109
        Me.btnRegisterToClickatell.Text = "Register To Clickatell"
        Me.btnRegisterToClickatell.VisualStyle = Janus.Windows.UI.VisualStyle.Office2003
        '
        'Label20
        '
        Me.Label20.BackColor = System.Drawing.Color.Transparent
        Me.Label20.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.Location = New System.Drawing.Point(152, 76)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(192, 32)
        Me.Label20.TabIndex = 108
        Me.Label20.Text = "(e.g Countary Code + Mobile No 15555550100 )"
        '
        'SMSNotificationUserName
        '
        Me.SMSNotificationUserName.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SMSNotificationUserName.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.SMSNotificationUserName.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.SMSNotificationUserName.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SMSNotificationUserName.Location = New System.Drawing.Point(152, 112)
        Me.SMSNotificationUserName.Name = "SMSNotificationUserName"
        Me.SMSNotificationUserName.Size = New System.Drawing.Size(188, 21)
        Me.SMSNotificationUserName.TabIndex = 107
        Me.SMSNotificationUserName.TextAlignment = Janus.Windows.GridEX.TextAlignment.Near
        Me.SMSNotificationUserName.VisualStyle = Janus.Windows.GridEX.VisualStyle.Office2003
        '
        'SMSNotificationAPIID
        '
        Me.SMSNotificationAPIID.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SMSNotificationAPIID.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.SMSNotificationAPIID.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.SMSNotificationAPIID.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SMSNotificationAPIID.Location = New System.Drawing.Point(152, 168)
        Me.SMSNotificationAPIID.Name = "SMSNotificationAPIID"
        Me.SMSNotificationAPIID.Size = New System.Drawing.Size(188, 21)
        Me.SMSNotificationAPIID.TabIndex = 106
        Me.SMSNotificationAPIID.TextAlignment = Janus.Windows.GridEX.TextAlignment.Near
        Me.SMSNotificationAPIID.VisualStyle = Janus.Windows.GridEX.VisualStyle.Office2003
        '
        'SMSNotificationPassword
        '
        Me.SMSNotificationPassword.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SMSNotificationPassword.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.SMSNotificationPassword.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.SMSNotificationPassword.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SMSNotificationPassword.Location = New System.Drawing.Point(152, 140)
        Me.SMSNotificationPassword.Name = "SMSNotificationPassword"
        Me.SMSNotificationPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.SMSNotificationPassword.Size = New System.Drawing.Size(188, 21)
        Me.SMSNotificationPassword.TabIndex = 105
        Me.SMSNotificationPassword.TextAlignment = Janus.Windows.GridEX.TextAlignment.Near
        Me.SMSNotificationPassword.VisualStyle = Janus.Windows.GridEX.VisualStyle.Office2003
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.BackColor = System.Drawing.Color.Transparent
        Me.Label30.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label30.Location = New System.Drawing.Point(24, 172)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(46, 17)
        Me.Label30.TabIndex = 104
        Me.Label30.Text = "API ID:"
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.BackColor = System.Drawing.Color.Transparent
        Me.Label28.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label28.Location = New System.Drawing.Point(24, 144)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(63, 17)
        Me.Label28.TabIndex = 103
        Me.Label28.Text = "Password:"
        '
        'SMSNotificationEnabled
        '
        Me.SMSNotificationEnabled.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SMSNotificationEnabled.BackColor = System.Drawing.Color.Transparent
        Me.SMSNotificationEnabled.Checked = True
        Me.SMSNotificationEnabled.CheckState = System.Windows.Forms.CheckState.Checked
        Me.SMSNotificationEnabled.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SMSNotificationEnabled.Location = New System.Drawing.Point(24, 252)
        Me.SMSNotificationEnabled.Name = "SMSNotificationEnabled"
        Me.SMSNotificationEnabled.Size = New System.Drawing.Size(70, 24)
        Me.SMSNotificationEnabled.TabIndex = 3
        Me.SMSNotificationEnabled.Text = "Enabled"
        Me.SMSNotificationEnabled.VisualStyle = Janus.Windows.UI.VisualStyle.Office2003
        '
        'PictureBox3
        '
        Me.PictureBox3.Image = CType(resources.GetObject("PictureBox3.Image"), System.Drawing.Image)
        Me.PictureBox3.Location = New System.Drawing.Point(360, 16)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(64, 112)
        Me.PictureBox3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox3.TabIndex = 102
        Me.PictureBox3.TabStop = False
        '
        'Button3
        '
        Me.Button3.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button3.Location = New System.Drawing.Point(64, 212)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(144, 24)
        Me.Button3.TabIndex = 4
        Me.Button3.Text = "Test SMS Notification"
        Me.Button3.VisualStyle = Janus.Windows.UI.VisualStyle.Office2003
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.BackColor = System.Drawing.Color.Transparent
        Me.Label10.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(24, 116)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(72, 17)
        Me.Label10.TabIndex = 90
        Me.Label10.Text = "User Name:"
        '
        'SMSNotificationReceiver
        '
        Me.SMSNotificationReceiver.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SMSNotificationReceiver.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.SMSNotificationReceiver.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.SMSNotificationReceiver.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SMSNotificationReceiver.Location = New System.Drawing.Point(152, 48)
        Me.SMSNotificationReceiver.Name = "SMSNotificationReceiver"
        Me.SMSNotificationReceiver.Size = New System.Drawing.Size(188, 21)
        Me.SMSNotificationReceiver.TabIndex = 0
        Me.SMSNotificationReceiver.TextAlignment = Janus.Windows.GridEX.TextAlignment.Near
        Me.SMSNotificationReceiver.VisualStyle = Janus.Windows.GridEX.VisualStyle.Office2003
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.BackColor = System.Drawing.Color.Transparent
        Me.Label12.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(24, 48)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(118, 17)
        Me.Label12.TabIndex = 88
        Me.Label12.Text = "Receiver Mobile No:"
        '
        'DatabaseLogging
        '
        Me.DatabaseLogging.Controls.Add(Me.UiGroupBox5)
        Me.DatabaseLogging.Icon = CType(resources.GetObject("DatabaseLogging.Icon"), System.Drawing.Icon)
        Me.DatabaseLogging.Location = New System.Drawing.Point(1, 23)
        Me.DatabaseLogging.Name = "DatabaseLogging"
        Me.DatabaseLogging.Size = New System.Drawing.Size(472, 347)
        Me.DatabaseLogging.TabIndex = 10
        Me.DatabaseLogging.Text = "Database Logging"
        '
        'UiGroupBox5
        '
        Me.UiGroupBox5.BackColor = System.Drawing.Color.Transparent
        Me.UiGroupBox5.Controls.Add(Me.PictureBox6)
        Me.UiGroupBox5.Controls.Add(Me.ConfigureDBMS)
        Me.UiGroupBox5.Controls.Add(Me.NoneCheckBox)
        Me.UiGroupBox5.Controls.Add(Me.MySQLCheckBox)
        Me.UiGroupBox5.Controls.Add(Me.MSSQLCheckBox)
        Me.UiGroupBox5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UiGroupBox5.Location = New System.Drawing.Point(58, 58)
        Me.UiGroupBox5.Name = "UiGroupBox5"
        Me.UiGroupBox5.Size = New System.Drawing.Size(356, 232)
        Me.UiGroupBox5.TabIndex = 0
        Me.UiGroupBox5.Text = "Select DBMS"
        Me.UiGroupBox5.VisualStyle = Janus.Windows.UI.Dock.PanelVisualStyle.Office2003
        '
        'PictureBox6
        '
        Me.PictureBox6.Image = CType(resources.GetObject("PictureBox6.Image"), System.Drawing.Image)
        Me.PictureBox6.Location = New System.Drawing.Point(208, 24)
        Me.PictureBox6.Name = "PictureBox6"
        Me.PictureBox6.Size = New System.Drawing.Size(130, 150)
        Me.PictureBox6.TabIndex = 103
        Me.PictureBox6.TabStop = False
        '
        'ConfigureDBMS
        '
        Me.ConfigureDBMS.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ConfigureDBMS.Location = New System.Drawing.Point(140, 192)
        Me.ConfigureDBMS.Name = "ConfigureDBMS"
        Me.ConfigureDBMS.Size = New System.Drawing.Size(76, 24)
        Me.ConfigureDBMS.TabIndex = 5
        Me.ConfigureDBMS.Text = "Configure"
        Me.ConfigureDBMS.VisualStyle = Janus.Windows.UI.VisualStyle.Office2003
        '
        'NoneCheckBox
        '
        Me.NoneCheckBox.BackColor = System.Drawing.Color.Transparent
        Me.NoneCheckBox.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NoneCheckBox.Location = New System.Drawing.Point(32, 72)
        Me.NoneCheckBox.Name = "NoneCheckBox"
        Me.NoneCheckBox.Size = New System.Drawing.Size(108, 16)
        Me.NoneCheckBox.TabIndex = 4
        Me.NoneCheckBox.Text = "Disabled"
        Me.NoneCheckBox.VisualStyle = Janus.Windows.UI.VisualStyle.Office2003
        '
        'MySQLCheckBox
        '
        Me.MySQLCheckBox.BackColor = System.Drawing.Color.Transparent
        Me.MySQLCheckBox.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MySQLCheckBox.Location = New System.Drawing.Point(32, 48)
        Me.MySQLCheckBox.Name = "MySQLCheckBox"
        Me.MySQLCheckBox.Size = New System.Drawing.Size(108, 16)
        Me.MySQLCheckBox.TabIndex = 1
        Me.MySQLCheckBox.Text = "MySQL"
        Me.MySQLCheckBox.VisualStyle = Janus.Windows.UI.VisualStyle.Office2003
        '
        'MSSQLCheckBox
        '
        Me.MSSQLCheckBox.BackColor = System.Drawing.Color.Transparent
        Me.MSSQLCheckBox.Checked = True
        Me.MSSQLCheckBox.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MSSQLCheckBox.Location = New System.Drawing.Point(32, 24)
        Me.MSSQLCheckBox.Name = "MSSQLCheckBox"
        Me.MSSQLCheckBox.Size = New System.Drawing.Size(108, 16)
        Me.MSSQLCheckBox.TabIndex = 0
        Me.MSSQLCheckBox.Text = "MS SQL Server"
        Me.MSSQLCheckBox.VisualStyle = Janus.Windows.UI.VisualStyle.Office2003
        '
        'Script
        '
        Me.Script.Controls.Add(Me.UiGroupBox6)
        Me.Script.Icon = CType(resources.GetObject("Script.Icon"), System.Drawing.Icon)
        Me.Script.Location = New System.Drawing.Point(1, 23)
        Me.Script.Name = "Script"
        Me.Script.Size = New System.Drawing.Size(472, 347)
        Me.Script.TabIndex = 11
        Me.Script.Text = "Script"
        '
        'UiGroupBox6
        '
        Me.UiGroupBox6.BackColor = System.Drawing.Color.Transparent
        Me.UiGroupBox6.Controls.Add(Me.ScriptNotificationEnabled)
        Me.UiGroupBox6.Controls.Add(Me.Label16)
        Me.UiGroupBox6.Controls.Add(Me.Label15)
        Me.UiGroupBox6.Controls.Add(Me.Label14)
        Me.UiGroupBox6.Controls.Add(Me.PictureBox4)
        Me.UiGroupBox6.Controls.Add(Me.Label1)
        Me.UiGroupBox6.Controls.Add(Me.TestScriptNotification)
        Me.UiGroupBox6.Controls.Add(Me.ScriptNotificationArguments)
        Me.UiGroupBox6.Controls.Add(Me.Label7)
        Me.UiGroupBox6.Controls.Add(Me.ScriptNotificationPath)
        Me.UiGroupBox6.Controls.Add(Me.Label13)
        Me.UiGroupBox6.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UiGroupBox6.ImageList = Me.smallimageList
        Me.UiGroupBox6.Location = New System.Drawing.Point(14, 24)
        Me.UiGroupBox6.Name = "UiGroupBox6"
        Me.UiGroupBox6.Size = New System.Drawing.Size(444, 296)
        Me.UiGroupBox6.TabIndex = 0
        Me.UiGroupBox6.Text = "Script Configuration:"
        Me.UiGroupBox6.VisualStyle = Janus.Windows.UI.Dock.PanelVisualStyle.Office2003
        '
        'ScriptNotificationEnabled
        '
        Me.ScriptNotificationEnabled.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ScriptNotificationEnabled.BackColor = System.Drawing.Color.Transparent
        Me.ScriptNotificationEnabled.Checked = True
        Me.ScriptNotificationEnabled.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ScriptNotificationEnabled.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ScriptNotificationEnabled.Location = New System.Drawing.Point(12, 260)
        Me.ScriptNotificationEnabled.Name = "ScriptNotificationEnabled"
        Me.ScriptNotificationEnabled.Size = New System.Drawing.Size(70, 24)
        Me.ScriptNotificationEnabled.TabIndex = 2
        Me.ScriptNotificationEnabled.Text = "Enabled"
        Me.ScriptNotificationEnabled.VisualStyle = Janus.Windows.UI.VisualStyle.Office2003
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.Color.Transparent
        Me.Label16.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.Location = New System.Drawing.Point(12, 216)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(238, 16)
        Me.Label16.TabIndex = 105
        Me.Label16.Text = "Example2   LaunchMe.vbs %M"
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.Color.Transparent
        Me.Label15.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(12, 232)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(238, 16)
        Me.Label15.TabIndex = 104
        Me.Label15.Text = "Example3   RestartMe.bat"
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.Color.Transparent
        Me.Label14.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(12, 200)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(238, 16)
        Me.Label14.TabIndex = 103
        Me.Label14.Text = "Example1   NotifyMe.bat %S %M johndoe"
        '
        'PictureBox4
        '
        Me.PictureBox4.Image = CType(resources.GetObject("PictureBox4.Image"), System.Drawing.Image)
        Me.PictureBox4.Location = New System.Drawing.Point(304, 16)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(128, 128)
        Me.PictureBox4.TabIndex = 102
        Me.PictureBox4.TabStop = False
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 144)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(264, 48)
        Me.Label1.TabIndex = 100
        Me.Label1.Text = "You can customize your script arguments adding %S (notification subject) and %M (" & _
        "notification message). "
        '
        'TestScriptNotification
        '
        Me.TestScriptNotification.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TestScriptNotification.Location = New System.Drawing.Point(120, 260)
        Me.TestScriptNotification.Name = "TestScriptNotification"
        Me.TestScriptNotification.Size = New System.Drawing.Size(144, 24)
        Me.TestScriptNotification.TabIndex = 3
        Me.TestScriptNotification.Text = "Test Script Notification"
        Me.TestScriptNotification.VisualStyle = Janus.Windows.UI.VisualStyle.Office2003
        '
        'ScriptNotificationArguments
        '
        Me.ScriptNotificationArguments.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ScriptNotificationArguments.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.ScriptNotificationArguments.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.ScriptNotificationArguments.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ScriptNotificationArguments.Location = New System.Drawing.Point(12, 112)
        Me.ScriptNotificationArguments.Name = "ScriptNotificationArguments"
        Me.ScriptNotificationArguments.Size = New System.Drawing.Size(280, 21)
        Me.ScriptNotificationArguments.TabIndex = 1
        Me.ScriptNotificationArguments.TextAlignment = Janus.Windows.GridEX.TextAlignment.Near
        Me.ScriptNotificationArguments.VisualStyle = Janus.Windows.GridEX.VisualStyle.Office2003
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(12, 96)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(66, 17)
        Me.Label7.TabIndex = 90
        Me.Label7.Text = "Arguments"
        '
        'ScriptNotificationPath
        '
        Me.ScriptNotificationPath.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ScriptNotificationPath.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.ScriptNotificationPath.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.ScriptNotificationPath.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ScriptNotificationPath.Location = New System.Drawing.Point(12, 64)
        Me.ScriptNotificationPath.Name = "ScriptNotificationPath"
        Me.ScriptNotificationPath.Size = New System.Drawing.Size(280, 21)
        Me.ScriptNotificationPath.TabIndex = 0
        Me.ScriptNotificationPath.TextAlignment = Janus.Windows.GridEX.TextAlignment.Near
        Me.ScriptNotificationPath.VisualStyle = Janus.Windows.GridEX.VisualStyle.Office2003
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.BackColor = System.Drawing.Color.Transparent
        Me.Label13.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(12, 48)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(88, 17)
        Me.Label13.TabIndex = 88
        Me.Label13.Text = "Script file path"
        '
        'NETSEND
        '
        Me.NETSEND.Controls.Add(Me.NETSEND1)
        Me.NETSEND.Icon = CType(resources.GetObject("NETSEND.Icon"), System.Drawing.Icon)
        Me.NETSEND.Location = New System.Drawing.Point(1, 23)
        Me.NETSEND.Name = "NETSEND"
        Me.NETSEND.Size = New System.Drawing.Size(472, 347)
        Me.NETSEND.TabIndex = 12
        Me.NETSEND.Text = "NETSEND"
        '
        'NETSEND1
        '
        Me.NETSEND1.BackColor = System.Drawing.Color.Transparent
        Me.NETSEND1.Controls.Add(Me.PictureBox5)
        Me.NETSEND1.Controls.Add(Me.NETSENDNotificationEnabled)
        Me.NETSEND1.Controls.Add(Me.Label21)
        Me.NETSEND1.Controls.Add(Me.Button2)
        Me.NETSEND1.Controls.Add(Me.TextBox4)
        Me.NETSEND1.Controls.Add(Me.Label23)
        Me.NETSEND1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NETSEND1.ImageList = Me.smallimageList
        Me.NETSEND1.Location = New System.Drawing.Point(14, 46)
        Me.NETSEND1.Name = "NETSEND1"
        Me.NETSEND1.Size = New System.Drawing.Size(444, 252)
        Me.NETSEND1.TabIndex = 0
        Me.NETSEND1.Text = "NET SEND Configuration:"
        Me.NETSEND1.VisualStyle = Janus.Windows.UI.Dock.PanelVisualStyle.Office2003
        '
        'PictureBox5
        '
        Me.PictureBox5.Image = CType(resources.GetObject("PictureBox5.Image"), System.Drawing.Image)
        Me.PictureBox5.Location = New System.Drawing.Point(332, 24)
        Me.PictureBox5.Name = "PictureBox5"
        Me.PictureBox5.Size = New System.Drawing.Size(96, 88)
        Me.PictureBox5.TabIndex = 108
        Me.PictureBox5.TabStop = False
        '
        'NETSENDNotificationEnabled
        '
        Me.NETSENDNotificationEnabled.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NETSENDNotificationEnabled.BackColor = System.Drawing.Color.Transparent
        Me.NETSENDNotificationEnabled.Checked = True
        Me.NETSENDNotificationEnabled.CheckState = System.Windows.Forms.CheckState.Checked
        Me.NETSENDNotificationEnabled.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NETSENDNotificationEnabled.Location = New System.Drawing.Point(24, 212)
        Me.NETSENDNotificationEnabled.Name = "NETSENDNotificationEnabled"
        Me.NETSENDNotificationEnabled.Size = New System.Drawing.Size(70, 24)
        Me.NETSENDNotificationEnabled.TabIndex = 1
        Me.NETSENDNotificationEnabled.Text = "Enabled"
        Me.NETSENDNotificationEnabled.VisualStyle = Janus.Windows.UI.VisualStyle.Office2003
        '
        'Label21
        '
        Me.Label21.BackColor = System.Drawing.Color.Transparent
        Me.Label21.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.Location = New System.Drawing.Point(24, 104)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(280, 72)
        Me.Label21.TabIndex = 100
        Me.Label21.Text = "This notification require MESSENGER service started (not MSN messenger) either on " & _
        "sender and receiver; if you are experiencing problem, check if the receiver host" & _
        " is firewalled."
        '
        'Button2
        '
        Me.Button2.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button2.Location = New System.Drawing.Point(138, 212)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(168, 24)
        Me.Button2.TabIndex = 2
        Me.Button2.Text = "Test NET SEND Notification"
        Me.Button2.VisualStyle = Janus.Windows.UI.VisualStyle.Office2003
        '
        'TextBox4
        '
        Me.TextBox4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBox4.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.TextBox4.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.TextBox4.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox4.Location = New System.Drawing.Point(24, 64)
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.Size = New System.Drawing.Size(280, 21)
        Me.TextBox4.TabIndex = 0
        Me.TextBox4.TextAlignment = Janus.Windows.GridEX.TextAlignment.Near
        Me.TextBox4.VisualStyle = Janus.Windows.GridEX.VisualStyle.Office2003
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.BackColor = System.Drawing.Color.Transparent
        Me.Label23.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label23.Location = New System.Drawing.Point(24, 48)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(53, 17)
        Me.Label23.TabIndex = 88
        Me.Label23.Text = "Receiver"
        '
        'Email
        '
        Me.Email.Controls.Add(Me.UiGroupBox1)
        Me.Email.Icon = CType(resources.GetObject("Email.Icon"), System.Drawing.Icon)
        Me.Email.Location = New System.Drawing.Point(1, 23)
        Me.Email.Name = "Email"
        Me.Email.Size = New System.Drawing.Size(472, 347)
        Me.Email.TabIndex = 5
        Me.Email.Text = "Email"
        '
        'UiGroupBox1
        '
        Me.UiGroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.UiGroupBox1.Controls.Add(Me.EMailNotificationEnabled)
        Me.UiGroupBox1.Controls.Add(Me.SMTPAuthentication)
        Me.UiGroupBox1.Controls.Add(Me.PictureBox2)
        Me.UiGroupBox1.Controls.Add(Me.Button1)
        Me.UiGroupBox1.Controls.Add(Me.TxtSMTPServer)
        Me.UiGroupBox1.Controls.Add(Me.Label4)
        Me.UiGroupBox1.Controls.Add(Me.TxtTo)
        Me.UiGroupBox1.Controls.Add(Me.Label3)
        Me.UiGroupBox1.Controls.Add(Me.TxtFromName)
        Me.UiGroupBox1.Controls.Add(Me.Label2)
        Me.UiGroupBox1.Controls.Add(Me.TxtFrom)
        Me.UiGroupBox1.Controls.Add(Me.lblUnitsOnOrder)
        Me.UiGroupBox1.Controls.Add(Me.UiGroupBox4)
        Me.UiGroupBox1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UiGroupBox1.ImageList = Me.smallimageList
        Me.UiGroupBox1.Location = New System.Drawing.Point(12, 10)
        Me.UiGroupBox1.Name = "UiGroupBox1"
        Me.UiGroupBox1.Size = New System.Drawing.Size(448, 324)
        Me.UiGroupBox1.TabIndex = 0
        Me.UiGroupBox1.Text = "E-Mail Configuration:"
        Me.UiGroupBox1.VisualStyle = Janus.Windows.UI.Dock.PanelVisualStyle.Office2003
        '
        'EMailNotificationEnabled
        '
        Me.EMailNotificationEnabled.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.EMailNotificationEnabled.BackColor = System.Drawing.Color.Transparent
        Me.EMailNotificationEnabled.Checked = True
        Me.EMailNotificationEnabled.CheckState = System.Windows.Forms.CheckState.Checked
        Me.EMailNotificationEnabled.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EMailNotificationEnabled.Location = New System.Drawing.Point(12, 288)
        Me.EMailNotificationEnabled.Name = "EMailNotificationEnabled"
        Me.EMailNotificationEnabled.Size = New System.Drawing.Size(70, 24)
        Me.EMailNotificationEnabled.TabIndex = 6
        Me.EMailNotificationEnabled.Text = "Enabled"
        Me.EMailNotificationEnabled.VisualStyle = Janus.Windows.UI.VisualStyle.Office2003
        '
        'SMTPAuthentication
        '
        Me.SMTPAuthentication.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SMTPAuthentication.BackColor = System.Drawing.Color.Transparent
        Me.SMTPAuthentication.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SMTPAuthentication.Location = New System.Drawing.Point(116, 180)
        Me.SMTPAuthentication.Name = "SMTPAuthentication"
        Me.SMTPAuthentication.Size = New System.Drawing.Size(16, 16)
        Me.SMTPAuthentication.TabIndex = 4
        Me.SMTPAuthentication.VisualStyle = Janus.Windows.UI.VisualStyle.Office2003
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(356, 12)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(88, 88)
        Me.PictureBox2.TabIndex = 98
        Me.PictureBox2.TabStop = False
        '
        'Button1
        '
        Me.Button1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.Location = New System.Drawing.Point(148, 288)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(144, 24)
        Me.Button1.TabIndex = 7
        Me.Button1.Text = "Test E-Mail Notification"
        Me.Button1.VisualStyle = Janus.Windows.UI.VisualStyle.Office2003
        '
        'TxtSMTPServer
        '
        Me.TxtSMTPServer.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtSMTPServer.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.TxtSMTPServer.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.TxtSMTPServer.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtSMTPServer.Location = New System.Drawing.Point(108, 146)
        Me.TxtSMTPServer.Name = "TxtSMTPServer"
        Me.TxtSMTPServer.Size = New System.Drawing.Size(244, 21)
        Me.TxtSMTPServer.TabIndex = 3
        Me.TxtSMTPServer.Text = "[my smtp server address]"
        Me.TxtSMTPServer.TextAlignment = Janus.Windows.GridEX.TextAlignment.Near
        Me.TxtSMTPServer.VisualStyle = Janus.Windows.GridEX.VisualStyle.Office2003
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(12, 148)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(82, 17)
        Me.Label4.TabIndex = 94
        Me.Label4.Text = "SMTP Server:"
        '
        'TxtTo
        '
        Me.TxtTo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtTo.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.TxtTo.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.TxtTo.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtTo.Location = New System.Drawing.Point(108, 114)
        Me.TxtTo.Name = "TxtTo"
        Me.TxtTo.Size = New System.Drawing.Size(244, 21)
        Me.TxtTo.TabIndex = 2
        Me.TxtTo.Text = "Administrator@mydomain.com"
        Me.TxtTo.TextAlignment = Janus.Windows.GridEX.TextAlignment.Near
        Me.TxtTo.VisualStyle = Janus.Windows.GridEX.VisualStyle.Office2003
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(12, 116)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(97, 17)
        Me.Label3.TabIndex = 92
        Me.Label3.Text = "Receiver E-Mail:"
        '
        'TxtFromName
        '
        Me.TxtFromName.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtFromName.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.TxtFromName.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.TxtFromName.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtFromName.Location = New System.Drawing.Point(108, 82)
        Me.TxtFromName.Name = "TxtFromName"
        Me.TxtFromName.Size = New System.Drawing.Size(244, 21)
        Me.TxtFromName.TabIndex = 1
        Me.TxtFromName.Text = "PelveNia"
        Me.TxtFromName.TextAlignment = Janus.Windows.GridEX.TextAlignment.Near
        Me.TxtFromName.VisualStyle = Janus.Windows.GridEX.VisualStyle.Office2003
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(12, 84)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(87, 17)
        Me.Label2.TabIndex = 90
        Me.Label2.Text = "Sender Name:"
        '
        'TxtFrom
        '
        Me.TxtFrom.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtFrom.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.TxtFrom.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.TxtFrom.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    End Sub
#End Region

End Class
