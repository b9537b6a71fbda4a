Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponentPart3()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(MainForm))
        Dim UiComboBoxItem1 As Janus.Windows.EditControls.UIComboBoxItem = New Janus.Windows.EditControls.UIComboBoxItem
        Dim UiComboBoxItem2 As Janus.Windows.EditControls.UIComboBoxItem = New Janus.Windows.EditControls.UIComboBoxItem
        Dim UiComboBoxItem3 As Janus.Windows.EditControls.UIComboBoxItem = New Janus.Windows.EditControls.UIComboBoxItem
        Dim UiComboBoxItem4 As Janus.Windows.EditControls.UIComboBoxItem = New Janus.Windows.EditControls.UIComboBoxItem
        Dim UiComboBoxItem5 As Janus.Windows.EditControls.UIComboBoxItem = New Janus.Windows.EditControls.UIComboBoxItem
        Dim UiComboBoxItem6 As Janus.Windows.EditControls.UIComboBoxItem = New Janus.Windows.EditControls.UIComboBoxItem
        Dim UiComboBoxItem7 As Janus.Windows.EditControls.UIComboBoxItem = New Janus.Windows.EditControls.UIComboBoxItem
        '
        'TxtFrom
        '
        Me.TxtFrom.Location = New System.Drawing.Point(108, 50)
        Me.TxtFrom.Name = "TxtFrom"
        Me.TxtFrom.Size = New System.Drawing.Size(244, 21)
        Me.TxtFrom.TabIndex = 0
        Me.TxtFrom.Text = "PelveNia@mydomain.com"
        Me.TxtFrom.TextAlignment = Janus.Windows.GridEX.TextAlignment.Near
        Me.TxtFrom.VisualStyle = Janus.Windows.GridEX.VisualStyle.Office2003
        '
        'lblUnitsOnOrder
        '
        Me.lblUnitsOnOrder.AutoSize = True
        Me.lblUnitsOnOrder.BackColor = System.Drawing.Color.Transparent
        Me.lblUnitsOnOrder.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUnitsOnOrder.Location = New System.Drawing.Point(12, 52)
        Me.lblUnitsOnOrder.Name = "lblUnitsOnOrder"
        Me.lblUnitsOnOrder.Size = New System.Drawing.Size(85, 17)
        Me.lblUnitsOnOrder.TabIndex = 88
        Me.lblUnitsOnOrder.Text = "Sender Email:"
        '
        'UiGroupBox4
        '
        Me.UiGroupBox4.BackColor = System.Drawing.Color.Transparent
        Me.UiGroupBox4.Controls.Add(Me.Label5)
        Me.UiGroupBox4.Controls.Add(Me.Label11)
        Me.UiGroupBox4.Controls.Add(Me.SMTPUsername)
        Me.UiGroupBox4.Controls.Add(Me.SMTPPassword)
        Me.UiGroupBox4.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UiGroupBox4.ImageIndex = 3
        Me.UiGroupBox4.Location = New System.Drawing.Point(108, 180)
        Me.UiGroupBox4.Name = "UiGroupBox4"
        Me.UiGroupBox4.Size = New System.Drawing.Size(256, 96)
        Me.UiGroupBox4.TabIndex = 5
        Me.UiGroupBox4.Text = "    SMTP Require Authentication"
        Me.UiGroupBox4.VisualStyle = Janus.Windows.UI.Dock.PanelVisualStyle.Office2003
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label5.Location = New System.Drawing.Point(8, 60)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(98, 17)
        Me.Label5.TabIndex = 85
        Me.Label5.Text = "SMTP Password:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        Me.Label11.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label11.Location = New System.Drawing.Point(8, 28)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(102, 17)
        Me.Label11.TabIndex = 83
        Me.Label11.Text = "SMTP Username:"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SMTPUsername
        '
        Me.SMTPUsername.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SMTPUsername.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.SMTPUsername.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.SMTPUsername.Enabled = False
        Me.SMTPUsername.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SMTPUsername.Location = New System.Drawing.Point(112, 26)
        Me.SMTPUsername.Name = "SMTPUsername"
        Me.SMTPUsername.Size = New System.Drawing.Size(132, 21)
        Me.SMTPUsername.TabIndex = 0
        Me.SMTPUsername.TextAlignment = Janus.Windows.GridEX.TextAlignment.Near
        Me.SMTPUsername.VisualStyle = Janus.Windows.GridEX.VisualStyle.Office2003
        '
        'SMTPPassword
        '
        Me.SMTPPassword.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SMTPPassword.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.SMTPPassword.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.SMTPPassword.Enabled = False
        Me.SMTPPassword.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SMTPPassword.Location = New System.Drawing.Point(112, 58)
        Me.SMTPPassword.Name = "SMTPPassword"
        Me.SMTPPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.SMTPPassword.Size = New System.Drawing.Size(132, 21)
        Me.SMTPPassword.TabIndex = 1
        Me.SMTPPassword.TextAlignment = Janus.Windows.GridEX.TextAlignment.Near
        Me.SMTPPassword.VisualStyle = Janus.Windows.GridEX.VisualStyle.Office2003
        '
        'ImportExport
        '
        Me.ImportExport.Controls.Add(Me.UiGroupBox7)
        Me.ImportExport.Icon = CType(resources.GetObject("ImportExport.Icon"), System.Drawing.Icon)
        Me.ImportExport.Location = New System.Drawing.Point(1, 23)
        Me.ImportExport.Name = "ImportExport"
        Me.ImportExport.Size = New System.Drawing.Size(472, 347)
        Me.ImportExport.TabIndex = 13
        Me.ImportExport.Text = "Import/Export"
        '
        'UiGroupBox7
        '
        Me.UiGroupBox7.BackColor = System.Drawing.Color.Transparent
        Me.UiGroupBox7.Controls.Add(Me.UiGroupBox19)
        Me.UiGroupBox7.Controls.Add(Me.UiGroupBox11)
        Me.UiGroupBox7.Controls.Add(Me.UiGroupBox10)
        Me.UiGroupBox7.Controls.Add(Me.UiGroupBox9)
        Me.UiGroupBox7.Controls.Add(Me.Button9)
        Me.UiGroupBox7.Controls.Add(Me.UiGroupBox8)
        Me.UiGroupBox7.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UiGroupBox7.ImageList = Me.smallimageList
        Me.UiGroupBox7.Location = New System.Drawing.Point(12, 4)
        Me.UiGroupBox7.Name = "UiGroupBox7"
        Me.UiGroupBox7.Size = New System.Drawing.Size(448, 334)
        Me.UiGroupBox7.TabIndex = 0
        Me.UiGroupBox7.Text = "Import/Exprt Configuration"
        Me.UiGroupBox7.VisualStyle = Janus.Windows.UI.Dock.PanelVisualStyle.Office2003
        '
        'UiGroupBox19
        '
        Me.UiGroupBox19.BackColor = System.Drawing.Color.Transparent
        Me.UiGroupBox19.Controls.Add(Me.ImpExp9)
        Me.UiGroupBox19.Controls.Add(Me.ImpExp11)
        Me.UiGroupBox19.Controls.Add(Me.ImpExp10)
        Me.UiGroupBox19.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UiGroupBox19.ImageIndex = 3
        Me.UiGroupBox19.Location = New System.Drawing.Point(14, 252)
        Me.UiGroupBox19.Name = "UiGroupBox19"
        Me.UiGroupBox19.Size = New System.Drawing.Size(420, 40)
        Me.UiGroupBox19.TabIndex = 4
        Me.UiGroupBox19.Text = "AddOn"
        Me.UiGroupBox19.VisualStyle = Janus.Windows.UI.Dock.PanelVisualStyle.Office2003
        '
        'ImpExp9
        '
        Me.ImpExp9.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ImpExp9.BackColor = System.Drawing.Color.Transparent
        Me.ImpExp9.Checked = True
        Me.ImpExp9.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ImpExp9.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ImpExp9.Location = New System.Drawing.Point(12, 20)
        Me.ImpExp9.Name = "ImpExp9"
        Me.ImpExp9.Size = New System.Drawing.Size(92, 16)
        Me.ImpExp9.TabIndex = 0
        Me.ImpExp9.Text = "VNC"
        Me.ImpExp9.VisualStyle = Janus.Windows.UI.VisualStyle.Office2003
        '
        'ImpExp11
        '
        Me.ImpExp11.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ImpExp11.BackColor = System.Drawing.Color.Transparent
        Me.ImpExp11.Checked = True
        Me.ImpExp11.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ImpExp11.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ImpExp11.Location = New System.Drawing.Point(212, 20)
        Me.ImpExp11.Name = "ImpExp11"
        Me.ImpExp11.Size = New System.Drawing.Size(148, 16)
        Me.ImpExp11.TabIndex = 2
        Me.ImpExp11.Text = "Import Configuration"
        Me.ImpExp11.VisualStyle = Janus.Windows.UI.VisualStyle.Office2003
        '
        'ImpExp10
        '
        Me.ImpExp10.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ImpExp10.BackColor = System.Drawing.Color.Transparent
        Me.ImpExp10.Checked = True
        Me.ImpExp10.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ImpExp10.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ImpExp10.Location = New System.Drawing.Point(112, 20)
        Me.ImpExp10.Name = "ImpExp10"
        Me.ImpExp10.Size = New System.Drawing.Size(92, 16)
        Me.ImpExp10.TabIndex = 1
        Me.ImpExp10.Text = "Asset Mgmt"
        Me.ImpExp10.VisualStyle = Janus.Windows.UI.VisualStyle.Office2003
        '
        'UiGroupBox11
        '
        Me.UiGroupBox11.BackColor = System.Drawing.Color.Transparent
        Me.UiGroupBox11.Controls.Add(Me.RadioButton1)
        Me.UiGroupBox11.Controls.Add(Me.RadioButton2)
        Me.UiGroupBox11.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UiGroupBox11.ImageIndex = 3
        Me.UiGroupBox11.Location = New System.Drawing.Point(12, 292)
        Me.UiGroupBox11.Name = "UiGroupBox11"
        Me.UiGroupBox11.Size = New System.Drawing.Size(212, 36)
        Me.UiGroupBox11.TabIndex = 5
        Me.UiGroupBox11.Text = "Action"
        Me.UiGroupBox11.VisualStyle = Janus.Windows.UI.Dock.PanelVisualStyle.Office2003
        '
        'RadioButton1
        '
        Me.RadioButton1.BackColor = System.Drawing.Color.Transparent
        Me.RadioButton1.Checked = True
        Me.RadioButton1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioButton1.Location = New System.Drawing.Point(12, 16)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(88, 16)
        Me.RadioButton1.TabIndex = 0
        Me.RadioButton1.Text = "Export"
        Me.RadioButton1.VisualStyle = Janus.Windows.UI.VisualStyle.Office2003
        '
        'RadioButton2
        '
        Me.RadioButton2.BackColor = System.Drawing.Color.Transparent
        Me.RadioButton2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioButton2.Location = New System.Drawing.Point(112, 16)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(88, 16)
        Me.RadioButton2.TabIndex = 1
        Me.RadioButton2.Text = "Import"
        Me.RadioButton2.VisualStyle = Janus.Windows.UI.VisualStyle.Office2003
        '
        'UiGroupBox10
        '
        Me.UiGroupBox10.BackColor = System.Drawing.Color.Transparent
        Me.UiGroupBox10.Controls.Add(Me.tvImportExportPlugins)
        Me.UiGroupBox10.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UiGroupBox10.ImageIndex = 3
        Me.UiGroupBox10.Location = New System.Drawing.Point(14, 60)
        Me.UiGroupBox10.Name = "UiGroupBox10"
        Me.UiGroupBox10.Size = New System.Drawing.Size(420, 144)
        Me.UiGroupBox10.TabIndex = 2
        Me.UiGroupBox10.Text = "Checks Plugins"
        Me.UiGroupBox10.VisualStyle = Janus.Windows.UI.Dock.PanelVisualStyle.Office2003
        '
        'tvImportExportPlugins
        '
        Me.tvImportExportPlugins.CheckBoxes = True
        Me.tvImportExportPlugins.Cursor = System.Windows.Forms.Cursors.Default
        Me.tvImportExportPlugins.ImageList = Me.PluginImageList
        Me.tvImportExportPlugins.ItemHeight = 18
        Me.tvImportExportPlugins.Location = New System.Drawing.Point(6, 16)
        Me.tvImportExportPlugins.Name = "tvImportExportPlugins"
        Me.tvImportExportPlugins.Nodes.AddRange(New System.Windows.Forms.TreeNode() {New System.Windows.Forms.TreeNode("Performance Plugis", 2, 2), New System.Windows.Forms.TreeNode("DB Plugins", 1, 1), New System.Windows.Forms.TreeNode("Mail Plugins", 5, 5), New System.Windows.Forms.TreeNode("Connectivity Plugins", 0, 0), New System.Windows.Forms.TreeNode("Security Plugins", 3, 3), New System.Windows.Forms.TreeNode("Other Plugins", 4, 4)})
        Me.tvImportExportPlugins.Size = New System.Drawing.Size(408, 116)
        Me.tvImportExportPlugins.TabIndex = 4
        '
        'UiGroupBox9
        '
        Me.UiGroupBox9.BackColor = System.Drawing.Color.Transparent
        Me.UiGroupBox9.Controls.Add(Me.ImpExp8)
        Me.UiGroupBox9.Controls.Add(Me.ImpExp7)
        Me.UiGroupBox9.Controls.Add(Me.ImpExp6)
        Me.UiGroupBox9.Controls.Add(Me.ImpExp5)
        Me.UiGroupBox9.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UiGroupBox9.ImageIndex = 3
        Me.UiGroupBox9.Location = New System.Drawing.Point(14, 208)
        Me.UiGroupBox9.Name = "UiGroupBox9"
        Me.UiGroupBox9.Size = New System.Drawing.Size(420, 40)
        Me.UiGroupBox9.TabIndex = 3
        Me.UiGroupBox9.Text = "Notification"
        Me.UiGroupBox9.VisualStyle = Janus.Windows.UI.Dock.PanelVisualStyle.Office2003
        '
        'ImpExp8
        '
        Me.ImpExp8.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ImpExp8.BackColor = System.Drawing.Color.Transparent
        Me.ImpExp8.Checked = True
        Me.ImpExp8.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ImpExp8.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ImpExp8.Location = New System.Drawing.Point(324, 20)
        Me.ImpExp8.Name = "ImpExp8"
        Me.ImpExp8.Size = New System.Drawing.Size(88, 16)
        Me.ImpExp8.TabIndex = 3
        Me.ImpExp8.Text = "Script"
        Me.ImpExp8.VisualStyle = Janus.Windows.UI.VisualStyle.Office2003
        '
        'ImpExp7
        '
        Me.ImpExp7.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ImpExp7.BackColor = System.Drawing.Color.Transparent
        Me.ImpExp7.Checked = True
        Me.ImpExp7.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ImpExp7.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ImpExp7.Location = New System.Drawing.Point(212, 20)
        Me.ImpExp7.Name = "ImpExp7"
        Me.ImpExp7.Size = New System.Drawing.Size(104, 16)
        Me.ImpExp7.TabIndex = 2
        Me.ImpExp7.Text = "NET SEND"
        Me.ImpExp7.VisualStyle = Janus.Windows.UI.VisualStyle.Office2003
        '
        'ImpExp6
        '
        Me.ImpExp6.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ImpExp6.BackColor = System.Drawing.Color.Transparent
        Me.ImpExp6.Checked = True
        Me.ImpExp6.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ImpExp6.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ImpExp6.Location = New System.Drawing.Point(112, 20)
        Me.ImpExp6.Name = "ImpExp6"
        Me.ImpExp6.Size = New System.Drawing.Size(92, 16)
        Me.ImpExp6.TabIndex = 1
        Me.ImpExp6.Text = "SMS"
        Me.ImpExp6.VisualStyle = Janus.Windows.UI.VisualStyle.Office2003
        '
        'ImpExp5
        '
        Me.ImpExp5.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ImpExp5.BackColor = System.Drawing.Color.Transparent
        Me.ImpExp5.Checked = True
        Me.ImpExp5.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ImpExp5.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ImpExp5.Location = New System.Drawing.Point(12, 20)
        Me.ImpExp5.Name = "ImpExp5"
        Me.ImpExp5.Size = New System.Drawing.Size(92, 16)
        Me.ImpExp5.TabIndex = 0
        Me.ImpExp5.Text = "E-Mail"
        Me.ImpExp5.VisualStyle = Janus.Windows.UI.VisualStyle.Office2003
        '
        'Button9
        '
        Me.Button9.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button9.Location = New System.Drawing.Point(272, 298)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(152, 24)
        Me.Button9.TabIndex = 6
        Me.Button9.Text = "Execute"
        Me.Button9.VisualStyle = Janus.Windows.UI.VisualStyle.Office2003
        '
        'UiGroupBox8
        '
        Me.UiGroupBox8.BackColor = System.Drawing.Color.Transparent
        Me.UiGroupBox8.Controls.Add(Me.ImpExp4)
        Me.UiGroupBox8.Controls.Add(Me.ImpExp3)
        Me.UiGroupBox8.Controls.Add(Me.ImpExp2)
        Me.UiGroupBox8.Controls.Add(Me.ImpExp1)
        Me.UiGroupBox8.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UiGroupBox8.ImageIndex = 3
        Me.UiGroupBox8.Location = New System.Drawing.Point(14, 16)
        Me.UiGroupBox8.Name = "UiGroupBox8"
        Me.UiGroupBox8.Size = New System.Drawing.Size(420, 40)
        Me.UiGroupBox8.TabIndex = 1
        Me.UiGroupBox8.Text = "Generic Parameters"
        Me.UiGroupBox8.VisualStyle = Janus.Windows.UI.Dock.PanelVisualStyle.Office2003
        '
        'ImpExp4
        '
        Me.ImpExp4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ImpExp4.BackColor = System.Drawing.Color.Transparent
        Me.ImpExp4.Checked = True
        Me.ImpExp4.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ImpExp4.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ImpExp4.Location = New System.Drawing.Point(324, 20)
        Me.ImpExp4.Name = "ImpExp4"
        Me.ImpExp4.Size = New System.Drawing.Size(92, 16)
        Me.ImpExp4.TabIndex = 3
        Me.ImpExp4.Text = "DB Logging"
        Me.ImpExp4.Visible = False
        Me.ImpExp4.VisualStyle = Janus.Windows.UI.VisualStyle.Office2003
        '
        'ImpExp3
        '
        Me.ImpExp3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ImpExp3.BackColor = System.Drawing.Color.Transparent
        Me.ImpExp3.Checked = True
        Me.ImpExp3.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ImpExp3.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ImpExp3.Location = New System.Drawing.Point(212, 20)
        Me.ImpExp3.Name = "ImpExp3"
        Me.ImpExp3.Size = New System.Drawing.Size(104, 16)
        Me.ImpExp3.TabIndex = 2
        Me.ImpExp3.Text = "Check Update"
        Me.ImpExp3.Visible = False
        Me.ImpExp3.VisualStyle = Janus.Windows.UI.VisualStyle.Office2003
        '
        'ImpExp2
        '
        Me.ImpExp2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ImpExp2.BackColor = System.Drawing.Color.Transparent
        Me.ImpExp2.Checked = True
        Me.ImpExp2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ImpExp2.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ImpExp2.Location = New System.Drawing.Point(112, 20)
        Me.ImpExp2.Name = "ImpExp2"
        Me.ImpExp2.Size = New System.Drawing.Size(92, 16)
        Me.ImpExp2.TabIndex = 1
        Me.ImpExp2.Text = "Notif. Rules"
        Me.ImpExp2.VisualStyle = Janus.Windows.UI.VisualStyle.Office2003
        '
        'ImpExp1
        '
        Me.ImpExp1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ImpExp1.BackColor = System.Drawing.Color.Transparent
        Me.ImpExp1.Checked = True
        Me.ImpExp1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ImpExp1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ImpExp1.Location = New System.Drawing.Point(12, 20)
        Me.ImpExp1.Name = "ImpExp1"
        Me.ImpExp1.Size = New System.Drawing.Size(92, 16)
        Me.ImpExp1.TabIndex = 0
        Me.ImpExp1.Text = "Startup Opt."
        Me.ImpExp1.VisualStyle = Janus.Windows.UI.VisualStyle.Office2003
        '
        'UiTabPage3
        '
        Me.UiTabPage3.Controls.Add(Me.UiGroupBox12)
        Me.UiTabPage3.Icon = CType(resources.GetObject("UiTabPage3.Icon"), System.Drawing.Icon)
        Me.UiTabPage3.Location = New System.Drawing.Point(1, 23)
        Me.UiTabPage3.Name = "UiTabPage3"
        Me.UiTabPage3.Size = New System.Drawing.Size(472, 347)
        Me.UiTabPage3.TabIndex = 14
        Me.UiTabPage3.Text = "Notification Rules"
        '
        'UiGroupBox12
        '
        Me.UiGroupBox12.BackColor = System.Drawing.Color.Transparent
        Me.UiGroupBox12.Controls.Add(Me.ComboBox1)
        Me.UiGroupBox12.Controls.Add(Me.SelectNotificationLogFile)
        Me.UiGroupBox12.Controls.Add(Me.LogFileNotification)
        Me.UiGroupBox12.Controls.Add(Me.Label18)
        Me.UiGroupBox12.Controls.Add(Me.Label151)
        Me.UiGroupBox12.Controls.Add(Me.RadioButton45)
        Me.UiGroupBox12.Controls.Add(Me.RadioButton44)
        Me.UiGroupBox12.Controls.Add(Me.RadioButton43)
        Me.UiGroupBox12.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UiGroupBox12.ImageIndex = 3
        Me.UiGroupBox12.Location = New System.Drawing.Point(42, 36)
        Me.UiGroupBox12.Name = "UiGroupBox12"
        Me.UiGroupBox12.Size = New System.Drawing.Size(390, 288)
        Me.UiGroupBox12.TabIndex = 0
        Me.UiGroupBox12.Text = "Notification Rule"
        Me.UiGroupBox12.VisualStyle = Janus.Windows.UI.Dock.PanelVisualStyle.Office2003
        '
        'ComboBox1
        '
        Me.ComboBox1.Enabled = False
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
        Me.ComboBox1.Items.AddRange(New Janus.Windows.EditControls.UIComboBoxItem() {UiComboBoxItem1, UiComboBoxItem2, UiComboBoxItem3, UiComboBoxItem4, UiComboBoxItem5, UiComboBoxItem6, UiComboBoxItem7})
        Me.ComboBox1.Location = New System.Drawing.Point(288, 70)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(80, 21)
        Me.ComboBox1.TabIndex = 3
        Me.ComboBox1.VisualStyle = Janus.Windows.UI.VisualStyle.Office2003
        '
        'SelectNotificationLogFile
        '
        Me.SelectNotificationLogFile.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SelectNotificationLogFile.Location = New System.Drawing.Point(296, 250)
        Me.SelectNotificationLogFile.Name = "SelectNotificationLogFile"
        Me.SelectNotificationLogFile.Size = New System.Drawing.Size(32, 24)
        Me.SelectNotificationLogFile.TabIndex = 4
        Me.SelectNotificationLogFile.Text = "..."
        Me.SelectNotificationLogFile.VisualStyle = Janus.Windows.UI.VisualStyle.Office2003
        '
        'LogFileNotification
        '
        Me.LogFileNotification.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LogFileNotification.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.LogFileNotification.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.LogFileNotification.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LogFileNotification.Location = New System.Drawing.Point(12, 252)
        Me.LogFileNotification.Name = "LogFileNotification"
        Me.LogFileNotification.Size = New System.Drawing.Size(282, 21)
        Me.LogFileNotification.TabIndex = 5
        Me.LogFileNotification.TextAlignment = Janus.Windows.GridEX.TextAlignment.Near
        Me.LogFileNotification.VisualStyle = Janus.Windows.GridEX.VisualStyle.Office2003
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.BackColor = System.Drawing.Color.Transparent
        Me.Label18.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.Location = New System.Drawing.Point(12, 236)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(53, 17)
        Me.Label18.TabIndex = 102
        Me.Label18.Text = "Log File:"
        '
        'Label151
        '
        Me.Label151.BackColor = System.Drawing.Color.Transparent
        Me.Label151.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label151.Location = New System.Drawing.Point(12, 100)
        Me.Label151.Name = "Label151"
        Me.Label151.Size = New System.Drawing.Size(368, 132)
        Me.Label151.TabIndex = 101
        '
        'RadioButton45
        '
        Me.RadioButton45.BackColor = System.Drawing.Color.Transparent
        Me.RadioButton45.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioButton45.Location = New System.Drawing.Point(12, 72)
        Me.RadioButton45.Name = "RadioButton45"
        Me.RadioButton45.Size = New System.Drawing.Size(276, 16)
        Me.RadioButton45.TabIndex = 2
        Me.RadioButton45.Text = "Send notification whenever status change or every:"
        Me.RadioButton45.VisualStyle = Janus.Windows.UI.VisualStyle.Office2003
        '
        'RadioButton44
        '
        Me.RadioButton44.BackColor = System.Drawing.Color.Transparent
        Me.RadioButton44.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioButton44.Location = New System.Drawing.Point(12, 48)
        Me.RadioButton44.Name = "RadioButton44"
        Me.RadioButton44.Size = New System.Drawing.Size(276, 16)
        Me.RadioButton44.TabIndex = 1
        Me.RadioButton44.Text = "Send notification whenever status change"
        Me.RadioButton44.VisualStyle = Janus.Windows.UI.VisualStyle.Office2003
        '
        'RadioButton43
        '
        Me.RadioButton43.BackColor = System.Drawing.Color.Transparent
        Me.RadioButton43.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioButton43.Location = New System.Drawing.Point(12, 24)
        Me.RadioButton43.Name = "RadioButton43"
        Me.RadioButton43.Size = New System.Drawing.Size(276, 16)
        Me.RadioButton43.TabIndex = 0
        Me.RadioButton43.Text = "Always send notification"
        Me.RadioButton43.VisualStyle = Janus.Windows.UI.VisualStyle.Office2003
        '
        'UiTabPage10
        '
        Me.UiTabPage10.Controls.Add(Me.GroupBox2)
        Me.UiTabPage10.Icon = CType(resources.GetObject("UiTabPage10.Icon"), System.Drawing.Icon)
        Me.UiTabPage10.Location = New System.Drawing.Point(1, 23)
        Me.UiTabPage10.Name = "UiTabPage10"
        Me.UiTabPage10.Size = New System.Drawing.Size(472, 347)
        Me.UiTabPage10.TabIndex = 8
        Me.UiTabPage10.Text = "Check"
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox2.Controls.Add(Me.lblCheckDetails)
        Me.GroupBox2.Controls.Add(Me.Label17)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.Label611)
        Me.GroupBox2.Controls.Add(Me.Button6)
        Me.GroupBox2.Controls.Add(Me.Button5)
        Me.GroupBox2.Controls.Add(Me.Button7)
        Me.GroupBox2.Controls.Add(Me.Button4)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Controls.Add(Me.PictureBox1)
        Me.GroupBox2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.ImageList = Me.smallimageList
        Me.GroupBox2.Location = New System.Drawing.Point(44, 26)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(384, 296)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.Text = "Check CPU"
        Me.GroupBox2.VisualStyle = Janus.Windows.UI.Dock.PanelVisualStyle.Office2003
        '
        'lblCheckDetails
        '
        Me.lblCheckDetails.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCheckDetails.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.lblCheckDetails.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.lblCheckDetails.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCheckDetails.Location = New System.Drawing.Point(88, 68)
        Me.lblCheckDetails.MaxLength = 50000000
        Me.lblCheckDetails.Multiline = True
        Me.lblCheckDetails.Name = "lblCheckDetails"
        Me.lblCheckDetails.ReadOnly = True
        Me.lblCheckDetails.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.lblCheckDetails.Size = New System.Drawing.Size(280, 160)
        Me.lblCheckDetails.TabIndex = 118
        Me.lblCheckDetails.TextAlignment = Janus.Windows.GridEX.TextAlignment.Near
        Me.lblCheckDetails.VisualStyle = Janus.Windows.GridEX.VisualStyle.Office2003
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.BackColor = System.Drawing.Color.Transparent
        Me.Label17.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(12, 72)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(48, 17)
        Me.Label17.TabIndex = 106
        Me.Label17.Text = "Details:"
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(92, 32)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(188, 17)
        Me.Label6.TabIndex = 105
        '
        'Label611
        '
        Me.Label611.AutoSize = True
        Me.Label611.BackColor = System.Drawing.Color.Transparent
        Me.Label611.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label611.Location = New System.Drawing.Point(281, 32)
        Me.Label611.Name = "Label611"
        Me.Label611.Size = New System.Drawing.Size(46, 17)
        Me.Label611.TabIndex = 103
        Me.Label611.Text = "Status:"
        '
        'Button6
        '
        Me.Button6.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button6.Location = New System.Drawing.Point(208, 240)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(72, 24)
        Me.Button6.TabIndex = 2
        Me.Button6.Text = "Check Now"
        Me.Button6.VisualStyle = Janus.Windows.UI.VisualStyle.Office2003
        '
        'Button5
        '
        Me.Button5.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button5.Location = New System.Drawing.Point(120, 240)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(72, 24)
        Me.Button5.TabIndex = 1
        Me.Button5.Text = "Configure"
        Me.Button5.VisualStyle = Janus.Windows.UI.VisualStyle.Office2003
        '
        'Button7
        '
        Me.Button7.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button7.Location = New System.Drawing.Point(296, 240)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(72, 24)
        Me.Button7.TabIndex = 3
        Me.Button7.Text = "Refresh"
        Me.Button7.VisualStyle = Janus.Windows.UI.VisualStyle.Office2003
        '
        'Button4
        '
        Me.Button4.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button4.Location = New System.Drawing.Point(32, 240)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(72, 24)
        Me.Button4.TabIndex = 0
        Me.Button4.Text = "About"
        Me.Button4.VisualStyle = Janus.Windows.UI.VisualStyle.Office2003
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        Me.Label9.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(12, 32)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(76, 17)
        Me.Label9.TabIndex = 88
        Me.Label9.Text = "Check Time:"
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.Transparent
        Me.PictureBox1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(328, 16)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(48, 48)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 102
        Me.PictureBox1.TabStop = False
        '
        'UiTabPage4
        '
        Me.UiTabPage4.Controls.Add(Me.UiGroupBox13)
        Me.UiTabPage4.Icon = CType(resources.GetObject("UiTabPage4.Icon"), System.Drawing.Icon)
        Me.UiTabPage4.Location = New System.Drawing.Point(1, 23)
        Me.UiTabPage4.Name = "UiTabPage4"
        Me.UiTabPage4.Size = New System.Drawing.Size(472, 347)
        Me.UiTabPage4.TabIndex = 15
        Me.UiTabPage4.Text = "Check For Update"
        '
        'UiGroupBox13
        '
        Me.UiGroupBox13.BackColor = System.Drawing.Color.Transparent
        Me.UiGroupBox13.Controls.Add(Me.Button8)
        Me.UiGroupBox13.Controls.Add(Me.SetProxyBtn)
        Me.UiGroupBox13.Controls.Add(Me.CheckBox2)
        Me.UiGroupBox13.Controls.Add(Me.CheckForUpdateLabel)
        Me.UiGroupBox13.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UiGroupBox13.ImageList = Me.smallimageList
        Me.UiGroupBox13.Location = New System.Drawing.Point(44, 26)
        Me.UiGroupBox13.Name = "UiGroupBox13"
        Me.UiGroupBox13.Size = New System.Drawing.Size(384, 296)
        Me.UiGroupBox13.TabIndex = 0
        Me.UiGroupBox13.Text = "Check for update"
        Me.UiGroupBox13.VisualStyle = Janus.Windows.UI.Dock.PanelVisualStyle.Office2003
        '
        'Button8
        '
        Me.Button8.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button8.Location = New System.Drawing.Point(200, 240)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(80, 24)
        Me.Button8.TabIndex = 2
    End Sub

#End Region

End Class
