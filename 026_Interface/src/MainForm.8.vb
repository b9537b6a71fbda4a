Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponentPart5()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(MainForm))
        Me.txtServicesCheckMinutes.VisualStyle = Janus.Windows.GridEX.VisualStyle.Office2003
        Me.chkServices.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkServices.BackColor = System.Drawing.Color.Transparent
        Me.chkServices.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkServices.Location = New System.Drawing.Point(8, 16)
        Me.chkServices.Name = "chkServices"
        Me.chkServices.Size = New System.Drawing.Size(112, 17)
        Me.chkServices.TabIndex = 0
        Me.chkServices.Text = "Enabled"
        Me.chkServices.VisualStyle = Janus.Windows.UI.VisualStyle.Office2003
        Me.UiGroupBox24.BackColor = System.Drawing.Color.Transparent
        Me.UiGroupBox24.Controls.Add(Me.Label34)
        Me.UiGroupBox24.Controls.Add(Me.txtSoftwareCheckMinutes)
        Me.UiGroupBox24.Controls.Add(Me.chkSoftware)
        Me.UiGroupBox24.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UiGroupBox24.ImageIndex = 3
        Me.UiGroupBox24.Location = New System.Drawing.Point(226, 112)
        Me.UiGroupBox24.Name = "UiGroupBox24"
        Me.UiGroupBox24.Size = New System.Drawing.Size(168, 60)
        Me.UiGroupBox24.TabIndex = 1
        Me.UiGroupBox24.Text = "Software"
        Me.UiGroupBox24.VisualStyle = Janus.Windows.UI.Dock.PanelVisualStyle.Office2003
        Me.Label34.AutoSize = True
        Me.Label34.BackColor = System.Drawing.Color.Transparent
        Me.Label34.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label34.Location = New System.Drawing.Point(4, 38)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(92, 17)
        Me.Label34.TabIndex = 102
        Me.Label34.Text = "Check Minutes:"
        Me.txtSoftwareCheckMinutes.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSoftwareCheckMinutes.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.txtSoftwareCheckMinutes.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.txtSoftwareCheckMinutes.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSoftwareCheckMinutes.Location = New System.Drawing.Point(100, 36)
        Me.txtSoftwareCheckMinutes.Name = "txtSoftwareCheckMinutes"
        Me.txtSoftwareCheckMinutes.Size = New System.Drawing.Size(60, 21)
        Me.txtSoftwareCheckMinutes.TabIndex = 1
        Me.txtSoftwareCheckMinutes.Tag = "Software"
        Me.txtSoftwareCheckMinutes.TextAlignment = Janus.Windows.GridEX.TextAlignment.Near
        Me.txtSoftwareCheckMinutes.VisualStyle = Janus.Windows.GridEX.VisualStyle.Office2003
        Me.chkSoftware.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkSoftware.BackColor = System.Drawing.Color.Transparent
        Me.chkSoftware.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSoftware.Location = New System.Drawing.Point(8, 16)
        Me.chkSoftware.Name = "chkSoftware"
        Me.chkSoftware.Size = New System.Drawing.Size(112, 17)
        Me.chkSoftware.TabIndex = 0
        Me.chkSoftware.Text = "Enabled"
        Me.chkSoftware.VisualStyle = Janus.Windows.UI.VisualStyle.Office2003
        Me.UiGroupBox22.BackColor = System.Drawing.Color.Transparent
        Me.UiGroupBox22.Controls.Add(Me.Label32)
        Me.UiGroupBox22.Controls.Add(Me.chkHardware)
        Me.UiGroupBox22.Controls.Add(Me.txtHardwareCheckMinutes)
        Me.UiGroupBox22.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UiGroupBox22.ImageIndex = 3
        Me.UiGroupBox22.Location = New System.Drawing.Point(38, 112)
        Me.UiGroupBox22.Name = "UiGroupBox22"
        Me.UiGroupBox22.Size = New System.Drawing.Size(168, 60)
        Me.UiGroupBox22.TabIndex = 0
        Me.UiGroupBox22.Text = "Hardware"
        Me.UiGroupBox22.VisualStyle = Janus.Windows.UI.Dock.PanelVisualStyle.Office2003
        Me.Label32.AutoSize = True
        Me.Label32.BackColor = System.Drawing.Color.Transparent
        Me.Label32.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label32.Location = New System.Drawing.Point(4, 38)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(92, 17)
        Me.Label32.TabIndex = 102
        Me.Label32.Text = "Check Minutes:"
        Me.chkHardware.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkHardware.BackColor = System.Drawing.Color.Transparent
        Me.chkHardware.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkHardware.Location = New System.Drawing.Point(8, 16)
        Me.chkHardware.Name = "chkHardware"
        Me.chkHardware.Size = New System.Drawing.Size(112, 17)
        Me.chkHardware.TabIndex = 0
        Me.chkHardware.Text = "Enabled"
        Me.chkHardware.VisualStyle = Janus.Windows.UI.VisualStyle.Office2003
        Me.txtHardwareCheckMinutes.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtHardwareCheckMinutes.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.txtHardwareCheckMinutes.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.txtHardwareCheckMinutes.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtHardwareCheckMinutes.Location = New System.Drawing.Point(100, 36)
        Me.txtHardwareCheckMinutes.Name = "txtHardwareCheckMinutes"
        Me.txtHardwareCheckMinutes.Size = New System.Drawing.Size(60, 21)
        Me.txtHardwareCheckMinutes.TabIndex = 1
        Me.txtHardwareCheckMinutes.Tag = "Hardware"
        Me.txtHardwareCheckMinutes.TextAlignment = Janus.Windows.GridEX.TextAlignment.Near
        Me.txtHardwareCheckMinutes.VisualStyle = Janus.Windows.GridEX.VisualStyle.Office2003
        Me.PictureBox8.Image = CType(resources.GetObject("PictureBox8.Image"), System.Drawing.Image)
        Me.PictureBox8.Location = New System.Drawing.Point(360, 24)
        Me.PictureBox8.Name = "PictureBox8"
        Me.PictureBox8.Size = New System.Drawing.Size(48, 49)
        Me.PictureBox8.TabIndex = 111
        Me.PictureBox8.TabStop = False
        Me.Label29.BackColor = System.Drawing.Color.Transparent
        Me.Label29.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label29.Location = New System.Drawing.Point(12, 32)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(344, 72)
        Me.Label29.TabIndex = 110
        Me.Label29.Text = "This AddOn checks the installed Software && Hardware, running Processes && Servic" & _
        "es as well as check Medium Value of CPU, RAM, Network at specified interval of t" & _
        "ime. You can enable/disable this check using checkboxes as well as specify the i" & _
        "nterval of check in Check Minutes textboxes"
        Me.chkEnableAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkEnableAll.BackColor = System.Drawing.Color.Transparent
        Me.chkEnableAll.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkEnableAll.Location = New System.Drawing.Point(40, 299)
        Me.chkEnableAll.Name = "chkEnableAll"
        Me.chkEnableAll.Size = New System.Drawing.Size(80, 17)
        Me.chkEnableAll.TabIndex = 0
        Me.chkEnableAll.Text = "Enable All"
        Me.chkEnableAll.VisualStyle = Janus.Windows.UI.VisualStyle.Office2003
        Me.TabHardware.Controls.Add(Me.UiGroupBox21)
        Me.TabHardware.Icon = CType(resources.GetObject("TabHardware.Icon"), System.Drawing.Icon)
        Me.TabHardware.Location = New System.Drawing.Point(1, 23)
        Me.TabHardware.Name = "TabHardware"
        Me.TabHardware.Size = New System.Drawing.Size(472, 347)
        Me.TabHardware.TabIndex = 22
        Me.TabHardware.Tag = "Hardware"
        Me.TabHardware.Text = "Hardware"
        Me.UiGroupBox21.BackColor = System.Drawing.Color.Transparent
        Me.UiGroupBox21.Controls.Add(Me.lblHardwareWait)
        Me.UiGroupBox21.Controls.Add(Me.dgHardware)
        Me.UiGroupBox21.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UiGroupBox21.ImageIndex = 3
        Me.UiGroupBox21.Location = New System.Drawing.Point(14, 10)
        Me.UiGroupBox21.Name = "UiGroupBox21"
        Me.UiGroupBox21.Size = New System.Drawing.Size(444, 328)
        Me.UiGroupBox21.TabIndex = 2
        Me.UiGroupBox21.Text = "Hardware"
        Me.UiGroupBox21.VisualStyle = Janus.Windows.UI.Dock.PanelVisualStyle.Office2003
        Me.lblHardwareWait.BackColor = System.Drawing.Color.White
        Me.lblHardwareWait.Location = New System.Drawing.Point(103, 157)
        Me.lblHardwareWait.Name = "lblHardwareWait"
        Me.lblHardwareWait.Size = New System.Drawing.Size(238, 15)
        Me.lblHardwareWait.TabIndex = 24
        Me.lblHardwareWait.Text = "Please wait while list is being poulated..."
        Me.lblHardwareWait.Visible = False
        Me.dgHardware.AllowEdit = Janus.Windows.GridEX.InheritableBoolean.[False]
        Me.dgHardware.ColumnAutoResize = True
        Me.dgHardware.ControlStyle.ButtonAppearance = Janus.Windows.GridEX.ButtonAppearance.Regular
        Me.dgHardware.EditorsControlStyle.ButtonAppearance = Janus.Windows.GridEX.ButtonAppearance.Regular
        Me.dgHardware.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgHardware.GroupByBoxVisible = False
        Me.dgHardware.Location = New System.Drawing.Point(8, 16)
        Me.dgHardware.Name = "dgHardware"
        Me.dgHardware.Size = New System.Drawing.Size(428, 304)
        Me.dgHardware.TabIndex = 1
        Me.dgHardware.TotalRow = Janus.Windows.GridEX.InheritableBoolean.[Default]
        Me.dgHardware.TreeLines = False
        Me.dgHardware.VisualStyle = Janus.Windows.GridEX.VisualStyle.Office2003
        Me.TabWebService.Controls.Add(Me.UiGroupBox23)
        Me.TabWebService.Location = New System.Drawing.Point(1, 23)
        Me.TabWebService.Name = "TabWebService"
        Me.TabWebService.Size = New System.Drawing.Size(472, 347)
        Me.TabWebService.TabIndex = 23
        Me.TabWebService.Tag = "WebService"
        Me.TabWebService.Text = "Web Service"
        Me.UiGroupBox23.BackColor = System.Drawing.Color.Transparent
        Me.UiGroupBox23.Controls.Add(Me.UiGroupBox31)
        Me.UiGroupBox23.Controls.Add(Me.btnWebServiceSaveConfiguration)
        Me.UiGroupBox23.Controls.Add(Me.btnWebServiceSetProxy)
        Me.UiGroupBox23.Controls.Add(Me.btnTestWebService)
        Me.UiGroupBox23.Controls.Add(Me.PictureBox11)
        Me.UiGroupBox23.Controls.Add(Me.Label33)
        Me.UiGroupBox23.Controls.Add(Me.Label35)
        Me.UiGroupBox23.Controls.Add(Me.txtServerName)
        Me.UiGroupBox23.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UiGroupBox23.ImageIndex = 3
        Me.UiGroupBox23.Location = New System.Drawing.Point(16, 13)
        Me.UiGroupBox23.Name = "UiGroupBox23"
        Me.UiGroupBox23.Size = New System.Drawing.Size(440, 321)
        Me.UiGroupBox23.TabIndex = 1
        Me.UiGroupBox23.Text = "Web Service"
        Me.UiGroupBox23.VisualStyle = Janus.Windows.UI.Dock.PanelVisualStyle.Office2003
        Me.UiGroupBox31.BackColor = System.Drawing.Color.Transparent
        Me.UiGroupBox31.Controls.Add(Me.Label55)
        Me.UiGroupBox31.Controls.Add(Me.Label52)
        Me.UiGroupBox31.Controls.Add(Me.Label50)
        Me.UiGroupBox31.Controls.Add(Me.Label53)
        Me.UiGroupBox31.Controls.Add(Me.txtCompNamePrefix)
        Me.UiGroupBox31.Controls.Add(Me.Label54)
        Me.UiGroupBox31.Controls.Add(Me.txtCompNameAlias)
        Me.UiGroupBox31.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UiGroupBox31.ImageIndex = 3
        Me.UiGroupBox31.Location = New System.Drawing.Point(20, 124)
        Me.UiGroupBox31.Name = "UiGroupBox31"
        Me.UiGroupBox31.Size = New System.Drawing.Size(400, 160)
        Me.UiGroupBox31.TabIndex = 122
        Me.UiGroupBox31.Text = "Computer Name Setting"
        Me.UiGroupBox31.VisualStyle = Janus.Windows.UI.Dock.PanelVisualStyle.Office2003
        Me.Label52.BackColor = System.Drawing.Color.Transparent
        Me.Label52.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label52.Location = New System.Drawing.Point(16, 80)
        Me.Label52.Name = "Label52"
        Me.Label52.Size = New System.Drawing.Size(368, 28)
        Me.Label52.TabIndex = 127
        Me.Label52.Text = "Prefix field will added to your computer name like               Prefix-Computer Na" & _
        "me "
        Me.Label50.BackColor = System.Drawing.Color.Transparent
        Me.Label50.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label50.Location = New System.Drawing.Point(16, 20)
        Me.Label50.Name = "Label50"
        Me.Label50.Size = New System.Drawing.Size(368, 28)
        Me.Label50.TabIndex = 126
        Me.Label50.Text = "If you want to identify this computer name as different then this computer name t" & _
        "hen set alias for this like Work-PC"
        Me.Label53.AutoSize = True
        Me.Label53.BackColor = System.Drawing.Color.Transparent
        Me.Label53.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label53.Location = New System.Drawing.Point(16, 112)
        Me.Label53.Name = "Label53"
        Me.Label53.Size = New System.Drawing.Size(42, 17)
        Me.Label53.TabIndex = 125
        Me.Label53.Text = "Prefix:"
        Me.txtCompNamePrefix.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCompNamePrefix.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.txtCompNamePrefix.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.txtCompNamePrefix.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCompNamePrefix.Location = New System.Drawing.Point(64, 112)
        Me.txtCompNamePrefix.MaxLength = 25
        Me.txtCompNamePrefix.Name = "txtCompNamePrefix"
        Me.txtCompNamePrefix.Size = New System.Drawing.Size(320, 21)
        Me.txtCompNamePrefix.TabIndex = 124
        Me.txtCompNamePrefix.TextAlignment = Janus.Windows.GridEX.TextAlignment.Near
        Me.txtCompNamePrefix.VisualStyle = Janus.Windows.GridEX.VisualStyle.Office2003
        Me.Label54.AutoSize = True
        Me.Label54.BackColor = System.Drawing.Color.Transparent
        Me.Label54.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label54.Location = New System.Drawing.Point(16, 52)
        Me.Label54.Name = "Label54"
        Me.Label54.Size = New System.Drawing.Size(36, 17)
        Me.Label54.TabIndex = 123
        Me.Label54.Text = "Alias:"
        Me.txtCompNameAlias.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCompNameAlias.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.txtCompNameAlias.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.txtCompNameAlias.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCompNameAlias.Location = New System.Drawing.Point(64, 52)
        Me.txtCompNameAlias.MaxLength = 25
        Me.txtCompNameAlias.Name = "txtCompNameAlias"
        Me.txtCompNameAlias.Size = New System.Drawing.Size(320, 21)
        Me.txtCompNameAlias.TabIndex = 122
        Me.txtCompNameAlias.TextAlignment = Janus.Windows.GridEX.TextAlignment.Near
        Me.txtCompNameAlias.VisualStyle = Janus.Windows.GridEX.VisualStyle.Office2003
        Me.btnWebServiceSaveConfiguration.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnWebServiceSaveConfiguration.Location = New System.Drawing.Point(277, 288)
        Me.btnWebServiceSaveConfiguration.Name = "btnWebServiceSaveConfiguration"
        Me.btnWebServiceSaveConfiguration.Size = New System.Drawing.Size(122, 24)
        Me.btnWebServiceSaveConfiguration.TabIndex = 117
        Me.btnWebServiceSaveConfiguration.Text = "Save Configuration"
        Me.btnWebServiceSaveConfiguration.VisualStyle = Janus.Windows.UI.VisualStyle.Office2003
        Me.btnWebServiceSetProxy.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnWebServiceSetProxy.Location = New System.Drawing.Point(42, 288)
        Me.btnWebServiceSetProxy.Name = "btnWebServiceSetProxy"
        Me.btnWebServiceSetProxy.Size = New System.Drawing.Size(80, 24)
        Me.btnWebServiceSetProxy.TabIndex = 116
        Me.btnWebServiceSetProxy.Text = "Set Proxy"
        Me.btnWebServiceSetProxy.VisualStyle = Janus.Windows.UI.VisualStyle.Office2003
        Me.btnTestWebService.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnTestWebService.Location = New System.Drawing.Point(132, 288)
        Me.btnTestWebService.Name = "btnTestWebService"
        Me.btnTestWebService.Size = New System.Drawing.Size(132, 24)
        Me.btnTestWebService.TabIndex = 115
        Me.btnTestWebService.Text = "Test Web Service"
        Me.btnTestWebService.VisualStyle = Janus.Windows.UI.VisualStyle.Office2003
        Me.PictureBox11.Image = CType(resources.GetObject("PictureBox11.Image"), System.Drawing.Image)
        Me.PictureBox11.Location = New System.Drawing.Point(368, 32)
        Me.PictureBox11.Name = "PictureBox11"
        Me.PictureBox11.Size = New System.Drawing.Size(48, 46)
        Me.PictureBox11.TabIndex = 114
        Me.PictureBox11.TabStop = False
        Me.Label33.BackColor = System.Drawing.Color.Transparent
        Me.Label33.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label33.Location = New System.Drawing.Point(20, 24)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(324, 60)
        Me.Label33.TabIndex = 110
        Me.Label33.Text = "PelveNia database logging is now done by web service.Specify the server nam" & _
        "e where this web service is hosted.Only specify the server name like  www.mycomp" & _
        "any.example/hmweb"
        Me.Label35.AutoSize = True
        Me.Label35.BackColor = System.Drawing.Color.Transparent
        Me.Label35.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label35.Location = New System.Drawing.Point(20, 100)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(84, 17)
        Me.Label35.TabIndex = 90
        Me.Label35.Text = "Server Name:"
        Me.txtServerName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtServerName.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.txtServerName.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.txtServerName.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtServerName.Location = New System.Drawing.Point(108, 100)
        Me.txtServerName.Name = "txtServerName"
        Me.txtServerName.Size = New System.Drawing.Size(308, 21)
        Me.txtServerName.TabIndex = 0
        Me.txtServerName.TextAlignment = Janus.Windows.GridEX.TextAlignment.Near
        Me.txtServerName.VisualStyle = Janus.Windows.GridEX.VisualStyle.Office2003
        Me.TabRegistration.Controls.Add(Me.UiGroupBox28)
        Me.TabRegistration.Location = New System.Drawing.Point(1, 23)
        Me.TabRegistration.Name = "TabRegistration"
        Me.TabRegistration.Size = New System.Drawing.Size(472, 347)
        Me.TabRegistration.TabIndex = 24
        Me.TabRegistration.Text = "Registration"
        Me.UiGroupBox28.BackColor = System.Drawing.Color.Transparent
        Me.UiGroupBox28.Controls.Add(Me.grpEULA)
        Me.UiGroupBox28.Controls.Add(Me.lnkEULA)
        Me.UiGroupBox28.Controls.Add(Me.Label45)
        Me.UiGroupBox28.Controls.Add(Me.Label44)
        Me.UiGroupBox28.Controls.Add(Me.btnRegistrationGetKey2)
        Me.UiGroupBox28.Controls.Add(Me.txtRegistrationKey2)
        Me.UiGroupBox28.Controls.Add(Me.txtRegistrationKey1)
        Me.UiGroupBox28.Controls.Add(Me.txtRegistrationEmail)
        Me.UiGroupBox28.Controls.Add(Me.Label43)
        Me.UiGroupBox28.Controls.Add(Me.Label42)
        Me.UiGroupBox28.Controls.Add(Me.Label41)
        Me.UiGroupBox28.Controls.Add(Me.btnRegistrationSubmit)
        Me.UiGroupBox28.Controls.Add(Me.txtRegistrationCompanyName)
        Me.UiGroupBox28.Controls.Add(Me.Label40)
        Me.UiGroupBox28.Controls.Add(Me.lblRegistrationStatus)
        Me.UiGroupBox28.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UiGroupBox28.ImageIndex = 3
        Me.UiGroupBox28.Location = New System.Drawing.Point(8, 3)
        Me.UiGroupBox28.Name = "UiGroupBox28"
        Me.UiGroupBox28.Size = New System.Drawing.Size(456, 340)
        Me.UiGroupBox28.TabIndex = 1
        Me.UiGroupBox28.Text = "Registration"
        Me.UiGroupBox28.VisualStyle = Janus.Windows.UI.Dock.PanelVisualStyle.Office2003
        Me.grpEULA.BackColor = System.Drawing.Color.Transparent
        Me.grpEULA.Controls.Add(Me.txtEULA)
        Me.grpEULA.Controls.Add(Me.btnIAgree)
        Me.grpEULA.Controls.Add(Me.btnIDonotAgree)
        Me.grpEULA.Controls.Add(Me.Label47)
        Me.grpEULA.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpEULA.ImageIndex = 3
        Me.grpEULA.Location = New System.Drawing.Point(8, 46)
        Me.grpEULA.Name = "grpEULA"
        Me.grpEULA.Size = New System.Drawing.Size(440, 248)
        Me.grpEULA.TabIndex = 114
        Me.grpEULA.Text = "End User Licence Agreement"
        Me.grpEULA.VisualStyle = Janus.Windows.UI.Dock.PanelVisualStyle.Office2003
        Me.txtEULA.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtEULA.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.txtEULA.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.txtEULA.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtEULA.Location = New System.Drawing.Point(8, 36)
        Me.txtEULA.Multiline = True
        Me.txtEULA.Name = "txtEULA"
        Me.txtEULA.ReadOnly = True
        Me.txtEULA.Size = New System.Drawing.Size(424, 160)
        Me.txtEULA.TabIndex = 117
        Me.txtEULA.TextAlignment = Janus.Windows.GridEX.TextAlignment.Near
        Me.txtEULA.VisualStyle = Janus.Windows.GridEX.VisualStyle.Office2003
        Me.btnIAgree.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnIAgree.Location = New System.Drawing.Point(109, 212)
        Me.btnIAgree.Name = "btnIAgree"
        Me.btnIAgree.Size = New System.Drawing.Size(80, 24)
        Me.btnIAgree.TabIndex = 116
        Me.btnIAgree.Text = "I Agree"
        Me.btnIAgree.VisualStyle = Janus.Windows.UI.VisualStyle.Office2003
        Me.btnIDonotAgree.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnIDonotAgree.Location = New System.Drawing.Point(199, 212)
        Me.btnIDonotAgree.Name = "btnIDonotAgree"
        Me.btnIDonotAgree.Size = New System.Drawing.Size(132, 24)
        Me.btnIDonotAgree.TabIndex = 115
        Me.btnIDonotAgree.Text = "I do not Agree"
        Me.btnIDonotAgree.VisualStyle = Janus.Windows.UI.VisualStyle.Office2003
        Me.Label47.BackColor = System.Drawing.Color.Transparent
        Me.Label47.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label47.Location = New System.Drawing.Point(12, 16)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(288, 20)
        Me.Label47.TabIndex = 110
        Me.Label47.Text = "Please read carefully and click on I Agree button"
        Me.lnkEULA.Location = New System.Drawing.Point(132, 248)
        Me.lnkEULA.Name = "lnkEULA"
        Me.lnkEULA.Size = New System.Drawing.Size(76, 16)
        Me.lnkEULA.TabIndex = 115
        Me.lnkEULA.TabStop = True
        Me.lnkEULA.Text = "View EULA"
        Me.Label45.AutoSize = True
        Me.Label45.BackColor = System.Drawing.Color.Transparent
        Me.Label45.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label45.ForeColor = System.Drawing.Color.Red
        Me.Label45.Location = New System.Drawing.Point(20, 300)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(36, 17)
        Me.Label45.TabIndex = 111
        Me.Label45.Text = "Note:"
        Me.Label44.BackColor = System.Drawing.Color.Transparent
        Me.Label44.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label44.Location = New System.Drawing.Point(60, 300)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(372, 32)
        Me.Label44.TabIndex = 110
        Me.Label44.Text = "If you do not have Key 2 then click the Get Key 2 Button this will retirve the Ke" & _
        "y 2 from www.vendor.example"
        Me.btnRegistrationGetKey2.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRegistrationGetKey2.Location = New System.Drawing.Point(104, 268)
        Me.btnRegistrationGetKey2.Name = "btnRegistrationGetKey2"
        Me.btnRegistrationGetKey2.Size = New System.Drawing.Size(112, 24)
        Me.btnRegistrationGetKey2.TabIndex = 109
        Me.btnRegistrationGetKey2.Text = "Get Key 2"
        Me.btnRegistrationGetKey2.VisualStyle = Janus.Windows.UI.VisualStyle.Office2003
        Me.txtRegistrationKey2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtRegistrationKey2.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.txtRegistrationKey2.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.txtRegistrationKey2.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRegistrationKey2.Location = New System.Drawing.Point(132, 184)
        Me.txtRegistrationKey2.Multiline = True
        Me.txtRegistrationKey2.Name = "txtRegistrationKey2"
        Me.txtRegistrationKey2.Size = New System.Drawing.Size(304, 60)
        Me.txtRegistrationKey2.TabIndex = 108
        Me.txtRegistrationKey2.TextAlignment = Janus.Windows.GridEX.TextAlignment.Near
        Me.txtRegistrationKey2.VisualStyle = Janus.Windows.GridEX.VisualStyle.Office2003
        Me.txtRegistrationKey1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtRegistrationKey1.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.txtRegistrationKey1.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.txtRegistrationKey1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRegistrationKey1.Location = New System.Drawing.Point(132, 118)
        Me.txtRegistrationKey1.Multiline = True
        Me.txtRegistrationKey1.Name = "txtRegistrationKey1"
        Me.txtRegistrationKey1.Size = New System.Drawing.Size(304, 60)
        Me.txtRegistrationKey1.TabIndex = 107
        Me.txtRegistrationKey1.TextAlignment = Janus.Windows.GridEX.TextAlignment.Near
        Me.txtRegistrationKey1.VisualStyle = Janus.Windows.GridEX.VisualStyle.Office2003
        Me.txtRegistrationEmail.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtRegistrationEmail.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.txtRegistrationEmail.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.txtRegistrationEmail.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRegistrationEmail.Location = New System.Drawing.Point(132, 92)
        Me.txtRegistrationEmail.Name = "txtRegistrationEmail"
        Me.txtRegistrationEmail.Size = New System.Drawing.Size(304, 21)
        Me.txtRegistrationEmail.TabIndex = 106
        Me.txtRegistrationEmail.TextAlignment = Janus.Windows.GridEX.TextAlignment.Near
        Me.txtRegistrationEmail.VisualStyle = Janus.Windows.GridEX.VisualStyle.Office2003
        Me.Label43.AutoSize = True
        Me.Label43.BackColor = System.Drawing.Color.Transparent
        Me.Label43.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label43.Location = New System.Drawing.Point(24, 184)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(42, 17)
        Me.Label43.TabIndex = 105
        Me.Label43.Text = "Key 2:"
        Me.Label42.AutoSize = True
        Me.Label42.BackColor = System.Drawing.Color.Transparent
        Me.Label42.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label42.Location = New System.Drawing.Point(24, 118)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(42, 17)
        Me.Label42.TabIndex = 104
        Me.Label42.Text = "Key 1:"
        Me.Label41.AutoSize = True
        Me.Label41.BackColor = System.Drawing.Color.Transparent
        Me.Label41.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label41.Location = New System.Drawing.Point(24, 92)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(44, 17)
        Me.Label41.TabIndex = 103
        Me.Label41.Text = "E-Mail:"
        Me.btnRegistrationSubmit.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRegistrationSubmit.Location = New System.Drawing.Point(232, 268)
        Me.btnRegistrationSubmit.Name = "btnRegistrationSubmit"
        Me.btnRegistrationSubmit.Size = New System.Drawing.Size(112, 24)
        Me.btnRegistrationSubmit.TabIndex = 4
        Me.btnRegistrationSubmit.Text = "Submit"
        Me.btnRegistrationSubmit.VisualStyle = Janus.Windows.UI.VisualStyle.Office2003
        Me.txtRegistrationCompanyName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtRegistrationCompanyName.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.txtRegistrationCompanyName.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.txtRegistrationCompanyName.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRegistrationCompanyName.Location = New System.Drawing.Point(132, 66)
        Me.txtRegistrationCompanyName.Name = "txtRegistrationCompanyName"
        Me.txtRegistrationCompanyName.Size = New System.Drawing.Size(304, 21)
        Me.txtRegistrationCompanyName.TabIndex = 5
        Me.txtRegistrationCompanyName.TextAlignment = Janus.Windows.GridEX.TextAlignment.Near
        Me.txtRegistrationCompanyName.VisualStyle = Janus.Windows.GridEX.VisualStyle.Office2003
        Me.Label40.AutoSize = True
        Me.Label40.BackColor = System.Drawing.Color.Transparent
        Me.Label40.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label40.Location = New System.Drawing.Point(24, 66)
        Me.Label40.Name = "Label40"
        Me.Label40.TabIndex = 102
        Me.Label40.Text = "Company Name:"
        Me.lblRegistrationStatus.BackColor = System.Drawing.Color.Transparent
        Me.lblRegistrationStatus.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRegistrationStatus.ForeColor = System.Drawing.Color.Red
        Me.lblRegistrationStatus.Location = New System.Drawing.Point(20, 16)
        Me.lblRegistrationStatus.Name = "lblRegistrationStatus"
        Me.lblRegistrationStatus.Size = New System.Drawing.Size(416, 44)
        Me.lblRegistrationStatus.TabIndex = 113
        Me.lblRegistrationStatus.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.UiTabPage8.Controls.Add(Me.UiGroupBox29)
        Me.UiTabPage8.Location = New System.Drawing.Point(1, 23)
        Me.UiTabPage8.Name = "UiTabPage8"
        Me.UiTabPage8.Size = New System.Drawing.Size(472, 347)
        Me.UiTabPage8.TabIndex = 25
        Me.UiTabPage8.Text = "Trouble Ticket"
        Me.UiGroupBox29.BackColor = System.Drawing.Color.Transparent
        Me.UiGroupBox29.Controls.Add(Me.Label46)
        Me.UiGroupBox29.Controls.Add(Me.txtTroubleTicketNote)
        Me.UiGroupBox29.Controls.Add(Me.btnTroubleTicketSend)
        Me.UiGroupBox29.Controls.Add(Me.Label51)
        Me.UiGroupBox29.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UiGroupBox29.ImageIndex = 3
        Me.UiGroupBox29.Location = New System.Drawing.Point(12, 7)
        Me.UiGroupBox29.Name = "UiGroupBox29"
        Me.UiGroupBox29.Size = New System.Drawing.Size(448, 332)
        Me.UiGroupBox29.TabIndex = 2
    End Sub
End Class
