Option Strict Off
Imports System.Web.Mail
Imports Microsoft.Win32
Imports SystemInfo.reading
Imports System.Data.SqlClient
Imports ImportConfiguration
Imports System.ServiceProcess
Imports [Interface].CRYPTO
Imports Janus.Windows.GridEX
Imports Janus.Windows.UI.Tab

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart4()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(MainForm))
        Me.Button8.Text = "Check Now"
        Me.Button8.VisualStyle = Janus.Windows.UI.VisualStyle.VS2005
        Me.SetProxyBtn.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SetProxyBtn.Location = New System.Drawing.Point(104, 240)
        Me.SetProxyBtn.Name = "SetProxyBtn"
        Me.SetProxyBtn.Size = New System.Drawing.Size(80, 24)
        Me.SetProxyBtn.TabIndex = 1
        Me.SetProxyBtn.Text = "Set Proxy"
        Me.SetProxyBtn.VisualStyle = Janus.Windows.UI.VisualStyle.VS2005
        Me.CheckBox2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CheckBox2.BackColor = System.Drawing.Color.Transparent
        Me.CheckBox2.Checked = True
        Me.CheckBox2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox2.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBox2.Location = New System.Drawing.Point(48, 200)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(248, 24)
        Me.CheckBox2.TabIndex = 0
        Me.CheckBox2.Text = "Check for a newer version on StartUp"
        Me.CheckBox2.VisualStyle = Janus.Windows.UI.VisualStyle.VS2005
        Me.CheckForUpdateLabel.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckForUpdateLabel.Location = New System.Drawing.Point(48, 32)
        Me.CheckForUpdateLabel.Name = "CheckForUpdateLabel"
        Me.CheckForUpdateLabel.Size = New System.Drawing.Size(296, 160)
        Me.CheckForUpdateLabel.TabIndex = 0
        Me.CheckForUpdateLabel.Text = "Label"
        Me.UiVNC.Controls.Add(Me.UiGroupBox2)
        Me.UiVNC.Location = New System.Drawing.Point(1, 23)
        Me.UiVNC.Name = "UiVNC"
        Me.UiVNC.Size = New System.Drawing.Size(472, 347)
        Me.UiVNC.TabIndex = 16
        Me.UiVNC.Text = "VNC"
        Me.UiGroupBox2.BackColor = System.Drawing.Color.Transparent
        Me.UiGroupBox2.Controls.Add(Me.UiGroupBox14)
        Me.UiGroupBox2.Controls.Add(Me.btnSetVNCPassword)
        Me.UiGroupBox2.Controls.Add(Me.PictureBox7)
        Me.UiGroupBox2.Controls.Add(Me.chkStartupVNC)
        Me.UiGroupBox2.Controls.Add(Me.txtVNCPassword)
        Me.UiGroupBox2.Controls.Add(Me.Label22)
        Me.UiGroupBox2.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UiGroupBox2.ImageList = Me.smallimageList
        Me.UiGroupBox2.Location = New System.Drawing.Point(14, 48)
        Me.UiGroupBox2.Name = "UiGroupBox2"
        Me.UiGroupBox2.Size = New System.Drawing.Size(444, 252)
        Me.UiGroupBox2.TabIndex = 0
        Me.UiGroupBox2.Text = "VNC Configuration:"
        Me.UiGroupBox2.VisualStyle = Janus.Windows.UI.Dock.PanelVisualStyle.VS2005
        Me.UiGroupBox14.BackColor = System.Drawing.Color.Transparent
        Me.UiGroupBox14.Controls.Add(Me.btnStopVNCServer)
        Me.UiGroupBox14.Controls.Add(Me.btnStartVNCServer)
        Me.UiGroupBox14.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UiGroupBox14.ImageIndex = 3
        Me.UiGroupBox14.Location = New System.Drawing.Point(24, 104)
        Me.UiGroupBox14.Name = "UiGroupBox14"
        Me.UiGroupBox14.Size = New System.Drawing.Size(292, 96)
        Me.UiGroupBox14.TabIndex = 2
        Me.UiGroupBox14.Text = "VNC Server"
        Me.UiGroupBox14.VisualStyle = Janus.Windows.UI.Dock.PanelVisualStyle.VS2005
        Me.btnStopVNCServer.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnStopVNCServer.Location = New System.Drawing.Point(53, 56)
        Me.btnStopVNCServer.Name = "btnStopVNCServer"
        Me.btnStopVNCServer.Size = New System.Drawing.Size(186, 24)
        Me.btnStopVNCServer.TabIndex = 1
        Me.btnStopVNCServer.Text = "Stop"
        Me.btnStopVNCServer.VisualStyle = Janus.Windows.UI.VisualStyle.VS2005
        Me.btnStartVNCServer.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnStartVNCServer.Location = New System.Drawing.Point(53, 24)
        Me.btnStartVNCServer.Name = "btnStartVNCServer"
        Me.btnStartVNCServer.Size = New System.Drawing.Size(186, 24)
        Me.btnStartVNCServer.TabIndex = 0
        Me.btnStartVNCServer.Text = "Start"
        Me.btnStartVNCServer.VisualStyle = Janus.Windows.UI.VisualStyle.VS2005
        Me.btnSetVNCPassword.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSetVNCPassword.Location = New System.Drawing.Point(216, 64)
        Me.btnSetVNCPassword.Name = "btnSetVNCPassword"
        Me.btnSetVNCPassword.Size = New System.Drawing.Size(96, 24)
        Me.btnSetVNCPassword.TabIndex = 1
        Me.btnSetVNCPassword.Text = "Set Password"
        Me.btnSetVNCPassword.VisualStyle = Janus.Windows.UI.VisualStyle.VS2005
        Me.PictureBox7.Image = CType(resources.GetObject("PictureBox7.Image"), System.Drawing.Image)
        Me.PictureBox7.Location = New System.Drawing.Point(337, 14)
        Me.PictureBox7.Name = "PictureBox7"
        Me.PictureBox7.Size = New System.Drawing.Size(96, 80)
        Me.PictureBox7.TabIndex = 108
        Me.PictureBox7.TabStop = False
        Me.chkStartupVNC.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkStartupVNC.BackColor = System.Drawing.Color.Transparent
        Me.chkStartupVNC.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkStartupVNC.Location = New System.Drawing.Point(24, 212)
        Me.chkStartupVNC.Name = "chkStartupVNC"
        Me.chkStartupVNC.Size = New System.Drawing.Size(272, 24)
        Me.chkStartupVNC.TabIndex = 3
        Me.chkStartupVNC.Text = "Start VNC Server when PelveNia starts"
        Me.chkStartupVNC.VisualStyle = Janus.Windows.UI.VisualStyle.VS2005
        Me.txtVNCPassword.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtVNCPassword.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.txtVNCPassword.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.txtVNCPassword.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtVNCPassword.Location = New System.Drawing.Point(24, 64)
        Me.txtVNCPassword.Name = "txtVNCPassword"
        Me.txtVNCPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtVNCPassword.Size = New System.Drawing.Size(184, 21)
        Me.txtVNCPassword.TabIndex = 0
        Me.txtVNCPassword.TextAlignment = Janus.Windows.GridEX.TextAlignment.Near
        Me.txtVNCPassword.VisualStyle = Janus.Windows.GridEX.VisualStyle.Office2003
        Me.Label22.AutoSize = True
        Me.Label22.BackColor = System.Drawing.Color.Transparent
        Me.Label22.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label22.Location = New System.Drawing.Point(24, 48)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(133, 17)
        Me.Label22.TabIndex = 88
        Me.Label22.Text = "VNC Server Password:"
        Me.UiTabPage2.Controls.Add(Me.PictureBox9)
        Me.UiTabPage2.Controls.Add(Me.UiGroupBox17)
        Me.UiTabPage2.Controls.Add(Me.UiGroupBox16)
        Me.UiTabPage2.Icon = CType(resources.GetObject("UiTabPage2.Icon"), System.Drawing.Icon)
        Me.UiTabPage2.Location = New System.Drawing.Point(1, 23)
        Me.UiTabPage2.Name = "UiTabPage2"
        Me.UiTabPage2.Size = New System.Drawing.Size(472, 347)
        Me.UiTabPage2.TabIndex = 17
        Me.UiTabPage2.Text = "Add/Remove Plugin"
        Me.PictureBox9.Image = CType(resources.GetObject("PictureBox9.Image"), System.Drawing.Image)
        Me.PictureBox9.Location = New System.Drawing.Point(412, 16)
        Me.PictureBox9.Name = "PictureBox9"
        Me.PictureBox9.Size = New System.Drawing.Size(48, 46)
        Me.PictureBox9.TabIndex = 113
        Me.PictureBox9.TabStop = False
        Me.UiGroupBox17.BackColor = System.Drawing.Color.Transparent
        Me.UiGroupBox17.Controls.Add(Me.btnRemovePlugin)
        Me.UiGroupBox17.Controls.Add(Me.tvRemovePlugin)
        Me.UiGroupBox17.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UiGroupBox17.ImageIndex = 3
        Me.UiGroupBox17.Location = New System.Drawing.Point(22, 8)
        Me.UiGroupBox17.Name = "UiGroupBox17"
        Me.UiGroupBox17.Size = New System.Drawing.Size(364, 172)
        Me.UiGroupBox17.TabIndex = 0
        Me.UiGroupBox17.Text = "Remove Plugin"
        Me.UiGroupBox17.VisualStyle = Janus.Windows.UI.Dock.PanelVisualStyle.VS2005
        Me.btnRemovePlugin.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRemovePlugin.Location = New System.Drawing.Point(16, 140)
        Me.btnRemovePlugin.Name = "btnRemovePlugin"
        Me.btnRemovePlugin.Size = New System.Drawing.Size(96, 24)
        Me.btnRemovePlugin.TabIndex = 1
        Me.btnRemovePlugin.Text = "Remove Plugin"
        Me.btnRemovePlugin.VisualStyle = Janus.Windows.UI.VisualStyle.VS2005
        Me.tvRemovePlugin.CheckBoxes = True
        Me.tvRemovePlugin.Cursor = System.Windows.Forms.Cursors.Hand
        Me.tvRemovePlugin.HideSelection = False
        Me.tvRemovePlugin.ImageList = Me.PluginImageList
        Me.tvRemovePlugin.ItemHeight = 18
        Me.tvRemovePlugin.Location = New System.Drawing.Point(16, 20)
        Me.tvRemovePlugin.Name = "tvRemovePlugin"
        Me.tvRemovePlugin.ShowLines = False
        Me.tvRemovePlugin.Size = New System.Drawing.Size(336, 116)
        Me.tvRemovePlugin.TabIndex = 0
        Me.UiGroupBox16.BackColor = System.Drawing.Color.Transparent
        Me.UiGroupBox16.Controls.Add(Me.cmbPluginCategory)
        Me.UiGroupBox16.Controls.Add(Me.Label25)
        Me.UiGroupBox16.Controls.Add(Me.btnAddPlugin)
        Me.UiGroupBox16.Controls.Add(Me.btnBrowsePluginDLL)
        Me.UiGroupBox16.Controls.Add(Me.Label24)
        Me.UiGroupBox16.Controls.Add(Me.Label19)
        Me.UiGroupBox16.Controls.Add(Me.txtPluginDLL)
        Me.UiGroupBox16.Controls.Add(Me.txtPluginName)
        Me.UiGroupBox16.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UiGroupBox16.ImageIndex = 3
        Me.UiGroupBox16.Location = New System.Drawing.Point(22, 192)
        Me.UiGroupBox16.Name = "UiGroupBox16"
        Me.UiGroupBox16.Size = New System.Drawing.Size(428, 144)
        Me.UiGroupBox16.TabIndex = 1
        Me.UiGroupBox16.Text = "Add Plugin"
        Me.UiGroupBox16.VisualStyle = Janus.Windows.UI.Dock.PanelVisualStyle.VS2005
        Me.cmbPluginCategory.ComboStyle = Janus.Windows.EditControls.ComboStyle.DropDownList
        Dim UiComboBoxItem1 As Janus.Windows.EditControls.UIComboBoxItem = New Janus.Windows.EditControls.UIComboBoxItem()
        Dim UiComboBoxItem2 As Janus.Windows.EditControls.UIComboBoxItem = New Janus.Windows.EditControls.UIComboBoxItem()
        Dim UiComboBoxItem3 As Janus.Windows.EditControls.UIComboBoxItem = New Janus.Windows.EditControls.UIComboBoxItem()
        Dim UiComboBoxItem4 As Janus.Windows.EditControls.UIComboBoxItem = New Janus.Windows.EditControls.UIComboBoxItem()
        Dim UiComboBoxItem5 As Janus.Windows.EditControls.UIComboBoxItem = New Janus.Windows.EditControls.UIComboBoxItem()
        Dim UiComboBoxItem6 As Janus.Windows.EditControls.UIComboBoxItem = New Janus.Windows.EditControls.UIComboBoxItem()
        Dim UiComboBoxItem7 As Janus.Windows.EditControls.UIComboBoxItem = New Janus.Windows.EditControls.UIComboBoxItem()
        UiComboBoxItem1.FormatStyle.Alpha = 0
        UiComboBoxItem1.Text = "1 Hour"
        UiComboBoxItem1.Value = "1 Hour"
        UiComboBoxItem2.FormatStyle.Alpha = 0
        UiComboBoxItem2.Text = "2 Hour"
        UiComboBoxItem2.Value = "2 Hour"
        UiComboBoxItem3.FormatStyle.Alpha = 0
        UiComboBoxItem3.Text = "3 Hour"
        UiComboBoxItem3.Value = "3 Hour"
        UiComboBoxItem4.FormatStyle.Alpha = 0
        UiComboBoxItem4.Text = "6 Hour"
        UiComboBoxItem4.Value = "6 Hour"
        UiComboBoxItem5.FormatStyle.Alpha = 0
        UiComboBoxItem5.Text = "12 Hour"
        UiComboBoxItem5.Value = "12 Hour"
        UiComboBoxItem6.FormatStyle.Alpha = 0
        UiComboBoxItem6.Text = "18 Hour"
        UiComboBoxItem6.Value = "18 Hour"
        UiComboBoxItem7.FormatStyle.Alpha = 0
        UiComboBoxItem7.Text = "24 Hour"
        UiComboBoxItem7.Value = "24 Hour"
        Me.cmbPluginCategory.Items.AddRange(New Janus.Windows.EditControls.UIComboBoxItem() {UiComboBoxItem1, UiComboBoxItem2, UiComboBoxItem3, UiComboBoxItem4, UiComboBoxItem5, UiComboBoxItem6, UiComboBoxItem7})
        Me.cmbPluginCategory.Location = New System.Drawing.Point(112, 48)
        Me.cmbPluginCategory.Name = "cmbPluginCategory"
        Me.cmbPluginCategory.Size = New System.Drawing.Size(144, 21)
        Me.cmbPluginCategory.TabIndex = 1
        Me.cmbPluginCategory.VisualStyle = Janus.Windows.UI.VisualStyle.VS2005
        Me.Label25.AutoSize = True
        Me.Label25.BackColor = System.Drawing.Color.Transparent
        Me.Label25.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label25.Location = New System.Drawing.Point(12, 50)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(99, 17)
        Me.Label25.TabIndex = 101
        Me.Label25.Text = "Plugin Category:"
        Me.btnAddPlugin.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAddPlugin.Location = New System.Drawing.Point(140, 108)
        Me.btnAddPlugin.Name = "btnAddPlugin"
        Me.btnAddPlugin.Size = New System.Drawing.Size(96, 24)
        Me.btnAddPlugin.TabIndex = 3
        Me.btnAddPlugin.Text = "Add Plugin"
        Me.btnAddPlugin.VisualStyle = Janus.Windows.UI.VisualStyle.VS2005
        Me.btnBrowsePluginDLL.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnBrowsePluginDLL.Location = New System.Drawing.Point(400, 74)
        Me.btnBrowsePluginDLL.Name = "btnBrowsePluginDLL"
        Me.btnBrowsePluginDLL.Size = New System.Drawing.Size(24, 24)
        Me.btnBrowsePluginDLL.TabIndex = 2
        Me.btnBrowsePluginDLL.Text = "..."
        Me.btnBrowsePluginDLL.VisualStyle = Janus.Windows.UI.VisualStyle.VS2005
        Me.Label24.AutoSize = True
        Me.Label24.BackColor = System.Drawing.Color.Transparent
        Me.Label24.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label24.Location = New System.Drawing.Point(12, 78)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(69, 17)
        Me.Label24.TabIndex = 92
        Me.Label24.Text = "Plugin DLL:"
        Me.Label19.AutoSize = True
        Me.Label19.BackColor = System.Drawing.Color.Transparent
        Me.Label19.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.Location = New System.Drawing.Point(12, 22)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(81, 17)
        Me.Label19.TabIndex = 90
        Me.Label19.Text = "Plugin Name:"
        Me.txtPluginDLL.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPluginDLL.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.txtPluginDLL.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.txtPluginDLL.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPluginDLL.Location = New System.Drawing.Point(112, 76)
        Me.txtPluginDLL.Name = "txtPluginDLL"
        Me.txtPluginDLL.ReadOnly = True
        Me.txtPluginDLL.Size = New System.Drawing.Size(280, 21)
        Me.txtPluginDLL.TabIndex = 93
        Me.txtPluginDLL.TabStop = False
        Me.txtPluginDLL.TextAlignment = Janus.Windows.GridEX.TextAlignment.Near
        Me.txtPluginDLL.VisualStyle = Janus.Windows.GridEX.VisualStyle.Office2003
        Me.txtPluginName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPluginName.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.txtPluginName.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.txtPluginName.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPluginName.Location = New System.Drawing.Point(112, 20)
        Me.txtPluginName.Name = "txtPluginName"
        Me.txtPluginName.ReadOnly = True
        Me.txtPluginName.Size = New System.Drawing.Size(164, 21)
        Me.txtPluginName.TabIndex = 0
        Me.txtPluginName.TextAlignment = Janus.Windows.GridEX.TextAlignment.Near
        Me.txtPluginName.VisualStyle = Janus.Windows.GridEX.VisualStyle.Office2003
        Me.UiTabPage5.Controls.Add(Me.grpPluginView)
        Me.UiTabPage5.Location = New System.Drawing.Point(1, 23)
        Me.UiTabPage5.Name = "UiTabPage5"
        Me.UiTabPage5.Size = New System.Drawing.Size(472, 347)
        Me.UiTabPage5.TabIndex = 18
        Me.UiTabPage5.Text = "Check Plugins"
        Me.grpPluginView.BackColor = System.Drawing.Color.Transparent
        Me.grpPluginView.Controls.Add(Me.tvViewPlugin)
        Me.grpPluginView.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpPluginView.ImageList = Me.smallimageList
        Me.grpPluginView.Location = New System.Drawing.Point(44, 39)
        Me.grpPluginView.Name = "grpPluginView"
        Me.grpPluginView.Size = New System.Drawing.Size(384, 270)
        Me.grpPluginView.TabIndex = 0
        Me.grpPluginView.Text = "Check Plugins"
        Me.grpPluginView.VisualStyle = Janus.Windows.UI.Dock.PanelVisualStyle.VS2005
        Me.tvViewPlugin.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tvViewPlugin.Cursor = System.Windows.Forms.Cursors.Hand
        Me.tvViewPlugin.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tvViewPlugin.HideSelection = False
        Me.tvViewPlugin.ImageList = Me.PluginImageList
        Me.tvViewPlugin.ItemHeight = 18
        Me.tvViewPlugin.Location = New System.Drawing.Point(10, 24)
        Me.tvViewPlugin.Name = "tvViewPlugin"
        Me.tvViewPlugin.ShowLines = False
        Me.tvViewPlugin.Size = New System.Drawing.Size(364, 228)
        Me.tvViewPlugin.TabIndex = 1
        Me.UiTabPage6.Controls.Add(Me.UiGroupBox15)
        Me.UiTabPage6.Icon = CType(resources.GetObject("UiTabPage6.Icon"), System.Drawing.Icon)
        Me.UiTabPage6.Location = New System.Drawing.Point(1, 23)
        Me.UiTabPage6.Name = "UiTabPage6"
        Me.UiTabPage6.Size = New System.Drawing.Size(472, 347)
        Me.UiTabPage6.TabIndex = 19
        Me.UiTabPage6.Text = "Import Config"
        Me.UiGroupBox15.BackColor = System.Drawing.Color.Transparent
        Me.UiGroupBox15.Controls.Add(Me.chkImportConfig)
        Me.UiGroupBox15.Controls.Add(Me.Label31)
        Me.UiGroupBox15.Controls.Add(Me.txtConfigurationName)
        Me.UiGroupBox15.Controls.Add(Me.btnImportNow)
        Me.UiGroupBox15.Controls.Add(Me.PictureBox10)
        Me.UiGroupBox15.Controls.Add(Me.Label27)
        Me.UiGroupBox15.Controls.Add(Me.txtCheckMinutes)
        Me.UiGroupBox15.Controls.Add(Me.chkForceImportAtStartup)
        Me.UiGroupBox15.Controls.Add(Me.Label26)
        Me.UiGroupBox15.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UiGroupBox15.ImageIndex = 3
        Me.UiGroupBox15.Location = New System.Drawing.Point(16, 23)
        Me.UiGroupBox15.Name = "UiGroupBox15"
        Me.UiGroupBox15.Size = New System.Drawing.Size(440, 301)
        Me.UiGroupBox15.TabIndex = 0
        Me.UiGroupBox15.Text = "Import Configurations"
        Me.UiGroupBox15.VisualStyle = Janus.Windows.UI.Dock.PanelVisualStyle.VS2005
        Me.chkImportConfig.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkImportConfig.BackColor = System.Drawing.Color.Transparent
        Me.chkImportConfig.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkImportConfig.Location = New System.Drawing.Point(140, 216)
        Me.chkImportConfig.Name = "chkImportConfig"
        Me.chkImportConfig.Size = New System.Drawing.Size(228, 16)
        Me.chkImportConfig.TabIndex = 118
        Me.chkImportConfig.Text = "Enabled"
        Me.chkImportConfig.VisualStyle = Janus.Windows.UI.VisualStyle.VS2005
        Me.Label31.AutoSize = True
        Me.Label31.BackColor = System.Drawing.Color.Transparent
        Me.Label31.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label31.Location = New System.Drawing.Point(12, 184)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(123, 17)
        Me.Label31.TabIndex = 117
        Me.Label31.Text = "Configuration Name:"
        Me.txtConfigurationName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtConfigurationName.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.txtConfigurationName.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.txtConfigurationName.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtConfigurationName.Location = New System.Drawing.Point(140, 184)
        Me.txtConfigurationName.Name = "txtConfigurationName"
        Me.txtConfigurationName.Size = New System.Drawing.Size(292, 21)
        Me.txtConfigurationName.TabIndex = 116
        Me.txtConfigurationName.Text = "myWebServer"
        Me.txtConfigurationName.TextAlignment = Janus.Windows.GridEX.TextAlignment.Near
        Me.txtConfigurationName.VisualStyle = Janus.Windows.GridEX.VisualStyle.Office2003
        Me.btnImportNow.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnImportNow.Location = New System.Drawing.Point(154, 264)
        Me.btnImportNow.Name = "btnImportNow"
        Me.btnImportNow.Size = New System.Drawing.Size(132, 24)
        Me.btnImportNow.TabIndex = 115
        Me.btnImportNow.Text = "Import Now"
        Me.btnImportNow.VisualStyle = Janus.Windows.UI.VisualStyle.VS2005
        Me.PictureBox10.Image = CType(resources.GetObject("PictureBox10.Image"), System.Drawing.Image)
        Me.PictureBox10.Location = New System.Drawing.Point(368, 20)
        Me.PictureBox10.Name = "PictureBox10"
        Me.PictureBox10.Size = New System.Drawing.Size(56, 46)
        Me.PictureBox10.TabIndex = 114
        Me.PictureBox10.TabStop = False
        Me.Label27.BackColor = System.Drawing.Color.Transparent
        Me.Label27.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label27.Location = New System.Drawing.Point(12, 32)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(344, 108)
        Me.Label27.TabIndex = 110
        Me.Label27.Text = "This functionality is used to set the Configuation Server where look for configur" & _
        "ation file. It will check the specified Server on interval of Check Minutes. You" & _
        " can also enable/disable this check using Enable Checkbox. Internally it will bu" & _
        "ild a Url like http://ServerName/PelveNia/ClientConfig.aspx, so specify the" & _
        " Server where this PelveNia application is hosted"
        Me.txtCheckMinutes.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCheckMinutes.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.txtCheckMinutes.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.txtCheckMinutes.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCheckMinutes.Location = New System.Drawing.Point(140, 156)
        Me.txtCheckMinutes.Name = "txtCheckMinutes"
        Me.txtCheckMinutes.Size = New System.Drawing.Size(128, 21)
        Me.txtCheckMinutes.TabIndex = 1
        Me.txtCheckMinutes.TextAlignment = Janus.Windows.GridEX.TextAlignment.Near
        Me.txtCheckMinutes.VisualStyle = Janus.Windows.GridEX.VisualStyle.Office2003
        Me.chkForceImportAtStartup.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkForceImportAtStartup.BackColor = System.Drawing.Color.Transparent
        Me.chkForceImportAtStartup.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkForceImportAtStartup.Location = New System.Drawing.Point(140, 240)
        Me.chkForceImportAtStartup.Name = "chkForceImportAtStartup"
        Me.chkForceImportAtStartup.Size = New System.Drawing.Size(228, 16)
        Me.chkForceImportAtStartup.TabIndex = 2
        Me.chkForceImportAtStartup.Text = "Force Import when service start"
        Me.chkForceImportAtStartup.VisualStyle = Janus.Windows.UI.VisualStyle.VS2005
        Me.Label26.AutoSize = True
        Me.Label26.BackColor = System.Drawing.Color.Transparent
        Me.Label26.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label26.Location = New System.Drawing.Point(12, 160)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(92, 17)
        Me.Label26.TabIndex = 101
        Me.Label26.Text = "Check Minutes:"
        Me.UiTabPage7.Controls.Add(Me.UiGroupBox18)
        Me.UiTabPage7.Icon = CType(resources.GetObject("UiTabPage7.Icon"), System.Drawing.Icon)
        Me.UiTabPage7.Location = New System.Drawing.Point(1, 23)
        Me.UiTabPage7.Name = "UiTabPage7"
        Me.UiTabPage7.Size = New System.Drawing.Size(472, 347)
        Me.UiTabPage7.TabIndex = 20
        Me.UiTabPage7.Text = "Asset Mgmt"
        Me.UiGroupBox18.BackColor = System.Drawing.Color.Transparent
        Me.UiGroupBox18.Controls.Add(Me.UiGroupBox27)
        Me.UiGroupBox18.Controls.Add(Me.UiGroupBox26)
        Me.UiGroupBox18.Controls.Add(Me.UiGroupBox25)
        Me.UiGroupBox18.Controls.Add(Me.UiGroupBox24)
        Me.UiGroupBox18.Controls.Add(Me.UiGroupBox22)
        Me.UiGroupBox18.Controls.Add(Me.PictureBox8)
        Me.UiGroupBox18.Controls.Add(Me.Label29)
        Me.UiGroupBox18.Controls.Add(Me.chkEnableAll)
        Me.UiGroupBox18.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UiGroupBox18.ImageIndex = 3
        Me.UiGroupBox18.Location = New System.Drawing.Point(20, 7)
        Me.UiGroupBox18.Name = "UiGroupBox18"
        Me.UiGroupBox18.Size = New System.Drawing.Size(432, 332)
        Me.UiGroupBox18.TabIndex = 0
        Me.UiGroupBox18.Text = "Asset Management"
        Me.UiGroupBox18.VisualStyle = Janus.Windows.UI.Dock.PanelVisualStyle.VS2005
        Me.UiGroupBox27.BackColor = System.Drawing.Color.Transparent
        Me.UiGroupBox27.Controls.Add(Me.Label38)
        Me.UiGroupBox27.Controls.Add(Me.txtProcessesCheckMinutes)
        Me.UiGroupBox27.Controls.Add(Me.chkProcesses)
        Me.UiGroupBox27.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UiGroupBox27.ImageIndex = 3
        Me.UiGroupBox27.Location = New System.Drawing.Point(38, 184)
        Me.UiGroupBox27.Name = "UiGroupBox27"
        Me.UiGroupBox27.Size = New System.Drawing.Size(168, 60)
        Me.UiGroupBox27.TabIndex = 2
        Me.UiGroupBox27.Text = "Processes"
        Me.UiGroupBox27.VisualStyle = Janus.Windows.UI.Dock.PanelVisualStyle.VS2005
        Me.Label38.AutoSize = True
        Me.Label38.BackColor = System.Drawing.Color.Transparent
        Me.Label38.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label38.Location = New System.Drawing.Point(4, 38)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(92, 17)
        Me.Label38.TabIndex = 102
        Me.Label38.Text = "Check Minutes:"
        Me.txtProcessesCheckMinutes.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtProcessesCheckMinutes.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.txtProcessesCheckMinutes.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.txtProcessesCheckMinutes.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtProcessesCheckMinutes.Location = New System.Drawing.Point(100, 36)
        Me.txtProcessesCheckMinutes.Name = "txtProcessesCheckMinutes"
        Me.txtProcessesCheckMinutes.Size = New System.Drawing.Size(60, 21)
        Me.txtProcessesCheckMinutes.TabIndex = 1
        Me.txtProcessesCheckMinutes.Tag = "Processes"
        Me.txtProcessesCheckMinutes.TextAlignment = Janus.Windows.GridEX.TextAlignment.Near
        Me.txtProcessesCheckMinutes.VisualStyle = Janus.Windows.GridEX.VisualStyle.Office2003
        Me.chkProcesses.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkProcesses.BackColor = System.Drawing.Color.Transparent
        Me.chkProcesses.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkProcesses.Location = New System.Drawing.Point(8, 16)
        Me.chkProcesses.Name = "chkProcesses"
        Me.chkProcesses.Size = New System.Drawing.Size(112, 17)
        Me.chkProcesses.TabIndex = 0
        Me.chkProcesses.Text = "Enabled"
        Me.chkProcesses.VisualStyle = Janus.Windows.UI.VisualStyle.VS2005
        Me.UiGroupBox26.BackColor = System.Drawing.Color.Transparent
        Me.UiGroupBox26.Controls.Add(Me.Label37)
        Me.UiGroupBox26.Controls.Add(Me.chkMediumValue)
        Me.UiGroupBox26.Controls.Add(Me.txtMdValCheckMinutes)
        Me.UiGroupBox26.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UiGroupBox26.ImageIndex = 3
        Me.UiGroupBox26.Location = New System.Drawing.Point(132, 256)
        Me.UiGroupBox26.Name = "UiGroupBox26"
        Me.UiGroupBox26.Size = New System.Drawing.Size(168, 60)
        Me.UiGroupBox26.TabIndex = 4
        Me.UiGroupBox26.Text = "Medium values"
        Me.UiGroupBox26.VisualStyle = Janus.Windows.UI.Dock.PanelVisualStyle.VS2005
        Me.Label37.AutoSize = True
        Me.Label37.BackColor = System.Drawing.Color.Transparent
        Me.Label37.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label37.Location = New System.Drawing.Point(4, 38)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(92, 17)
        Me.Label37.TabIndex = 102
        Me.Label37.Text = "Check Minutes:"
        Me.chkMediumValue.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkMediumValue.BackColor = System.Drawing.Color.Transparent
        Me.chkMediumValue.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkMediumValue.Location = New System.Drawing.Point(8, 16)
        Me.chkMediumValue.Name = "chkMediumValue"
        Me.chkMediumValue.Size = New System.Drawing.Size(112, 17)
        Me.chkMediumValue.TabIndex = 0
        Me.chkMediumValue.Text = "Enabled"
        Me.chkMediumValue.VisualStyle = Janus.Windows.UI.VisualStyle.VS2005
        Me.txtMdValCheckMinutes.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtMdValCheckMinutes.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.txtMdValCheckMinutes.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.txtMdValCheckMinutes.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMdValCheckMinutes.Location = New System.Drawing.Point(96, 36)
        Me.txtMdValCheckMinutes.Name = "txtMdValCheckMinutes"
        Me.txtMdValCheckMinutes.Size = New System.Drawing.Size(60, 21)
        Me.txtMdValCheckMinutes.TabIndex = 1
        Me.txtMdValCheckMinutes.Tag = "Medium Value"
        Me.txtMdValCheckMinutes.TextAlignment = Janus.Windows.GridEX.TextAlignment.Near
        Me.txtMdValCheckMinutes.VisualStyle = Janus.Windows.GridEX.VisualStyle.Office2003
        Me.UiGroupBox25.BackColor = System.Drawing.Color.Transparent
        Me.UiGroupBox25.Controls.Add(Me.Label36)
        Me.UiGroupBox25.Controls.Add(Me.txtServicesCheckMinutes)
        Me.UiGroupBox25.Controls.Add(Me.chkServices)
        Me.UiGroupBox25.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UiGroupBox25.ImageIndex = 3
        Me.UiGroupBox25.Location = New System.Drawing.Point(226, 184)
        Me.UiGroupBox25.Name = "UiGroupBox25"
        Me.UiGroupBox25.Size = New System.Drawing.Size(168, 60)
        Me.UiGroupBox25.TabIndex = 3
        Me.UiGroupBox25.Text = "Services"
        Me.UiGroupBox25.VisualStyle = Janus.Windows.UI.Dock.PanelVisualStyle.VS2005
        Me.Label36.AutoSize = True
        Me.Label36.BackColor = System.Drawing.Color.Transparent
        Me.Label36.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label36.Location = New System.Drawing.Point(4, 38)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(92, 17)
        Me.Label36.TabIndex = 102
        Me.Label36.Text = "Check Minutes:"
        Me.txtServicesCheckMinutes.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtServicesCheckMinutes.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.txtServicesCheckMinutes.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.txtServicesCheckMinutes.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtServicesCheckMinutes.Location = New System.Drawing.Point(100, 36)
        Me.txtServicesCheckMinutes.Name = "txtServicesCheckMinutes"
        Me.txtServicesCheckMinutes.Size = New System.Drawing.Size(60, 21)
        Me.txtServicesCheckMinutes.TabIndex = 1
        Me.txtServicesCheckMinutes.Tag = "Services"
        Me.txtServicesCheckMinutes.TextAlignment = Janus.Windows.GridEX.TextAlignment.Near
    End Sub
End Class
