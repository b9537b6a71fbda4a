<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class ProxyCfg
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents UiGroupBox1 As Janus.Windows.EditControls.UIGroupBox
    Friend WithEvents UiGroupBox2 As Janus.Windows.EditControls.UIGroupBox
    Friend WithEvents Button1 As Janus.Windows.EditControls.UIButton
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Address As Janus.Windows.GridEX.EditControls.EditBox
    Friend WithEvents lblUnitsOnOrder As System.Windows.Forms.Label
    Friend WithEvents UiGroupBox4 As Janus.Windows.EditControls.UIGroupBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents CheckBox1 As Janus.Windows.EditControls.UICheckBox
    Friend WithEvents Username As Janus.Windows.GridEX.EditControls.EditBox
    Friend WithEvents Password As Janus.Windows.GridEX.EditControls.EditBox
    Friend WithEvents Port As Janus.Windows.GridEX.EditControls.NumericEditBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.UiGroupBox1 = New Janus.Windows.EditControls.UIGroupBox
        Me.UiGroupBox2 = New Janus.Windows.EditControls.UIGroupBox
        Me.Port = New Janus.Windows.GridEX.EditControls.NumericEditBox
        Me.Button1 = New Janus.Windows.EditControls.UIButton
        Me.Label7 = New System.Windows.Forms.Label
        Me.Address = New Janus.Windows.GridEX.EditControls.EditBox
        Me.lblUnitsOnOrder = New System.Windows.Forms.Label
        Me.UiGroupBox4 = New Janus.Windows.EditControls.UIGroupBox
        Me.Password = New Janus.Windows.GridEX.EditControls.EditBox
        Me.Username = New Janus.Windows.GridEX.EditControls.EditBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.CheckBox1 = New Janus.Windows.EditControls.UICheckBox
        CType(Me.UiGroupBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UiGroupBox1.SuspendLayout()
        CType(Me.UiGroupBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UiGroupBox2.SuspendLayout()
        CType(Me.UiGroupBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UiGroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'UiGroupBox1
        '
        Me.UiGroupBox1.BackgroundStyle = Janus.Windows.EditControls.BackgroundStyle.Panel
        Me.UiGroupBox1.Controls.Add(Me.UiGroupBox2)
        Me.UiGroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UiGroupBox1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UiGroupBox1.FrameStyle = Janus.Windows.EditControls.FrameStyle.None
        Me.UiGroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.UiGroupBox1.Name = "UiGroupBox1"
        Me.UiGroupBox1.Size = New System.Drawing.Size(402, 226)
        Me.UiGroupBox1.TabIndex = 15
        Me.UiGroupBox1.VisualStyle = Janus.Windows.UI.Dock.PanelVisualStyle.Office2003
        '
        'UiGroupBox2
        '
        Me.UiGroupBox2.BackColor = System.Drawing.Color.Transparent
        Me.UiGroupBox2.Controls.Add(Me.Port)
        Me.UiGroupBox2.Controls.Add(Me.Button1)
        Me.UiGroupBox2.Controls.Add(Me.Label7)
        Me.UiGroupBox2.Controls.Add(Me.Address)
        Me.UiGroupBox2.Controls.Add(Me.lblUnitsOnOrder)
        Me.UiGroupBox2.Controls.Add(Me.UiGroupBox4)
        Me.UiGroupBox2.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UiGroupBox2.Location = New System.Drawing.Point(8, 8)
        Me.UiGroupBox2.Name = "UiGroupBox2"
        Me.UiGroupBox2.Size = New System.Drawing.Size(384, 204)
        Me.UiGroupBox2.TabIndex = 0
        Me.UiGroupBox2.Text = "Proxy Configuration"
        Me.UiGroupBox2.VisualStyle = Janus.Windows.UI.Dock.PanelVisualStyle.Office2003
        '
        'Port
        '
        Me.Port.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Port.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.Port.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.Port.Location = New System.Drawing.Point(116, 48)
        Me.Port.MaxLength = 6
        Me.Port.Name = "Port"
        Me.Port.NullBehavior = Janus.Windows.GridEX.NumericEditNullBehavior.Empty
        Me.Port.Size = New System.Drawing.Size(68, 21)
        Me.Port.TabIndex = 1
        Me.Port.Text = "0"
        Me.Port.TextAlignment = Janus.Windows.GridEX.TextAlignment.Far
        Me.Port.ValueType = Janus.Windows.GridEX.NumericEditValueType.Int32
        Me.Port.VisualStyle = Janus.Windows.GridEX.VisualStyle.Office2003
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(120, 168)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(144, 24)
        Me.Button1.TabIndex = 4
        Me.Button1.Text = "Save"
        Me.Button1.VisualStyle = Janus.Windows.UI.VisualStyle.Office2003
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(16, 48)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(68, 17)
        Me.Label7.TabIndex = 90
        Me.Label7.Text = "Proxy Port:"
        '
        'Address
        '
        Me.Address.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Address.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.Address.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.Address.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Address.Location = New System.Drawing.Point(116, 20)
        Me.Address.Name = "Address"
        Me.Address.Size = New System.Drawing.Size(236, 21)
        Me.Address.TabIndex = 0
        Me.Address.TextAlignment = Janus.Windows.GridEX.TextAlignment.Near
        Me.Address.VisualStyle = Janus.Windows.GridEX.VisualStyle.Office2003
        '
        'lblUnitsOnOrder
        '
        Me.lblUnitsOnOrder.AutoSize = True
        Me.lblUnitsOnOrder.BackColor = System.Drawing.Color.Transparent
        Me.lblUnitsOnOrder.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUnitsOnOrder.Location = New System.Drawing.Point(16, 24)
        Me.lblUnitsOnOrder.Name = "lblUnitsOnOrder"
        Me.lblUnitsOnOrder.Size = New System.Drawing.Size(90, 17)
        Me.lblUnitsOnOrder.TabIndex = 88
        Me.lblUnitsOnOrder.Text = "Proxy Address:"
        '
        'UiGroupBox4
        '
        Me.UiGroupBox4.BackColor = System.Drawing.Color.Transparent
        Me.UiGroupBox4.Controls.Add(Me.Password)
        Me.UiGroupBox4.Controls.Add(Me.Username)
        Me.UiGroupBox4.Controls.Add(Me.Label8)
        Me.UiGroupBox4.Controls.Add(Me.Label11)
        Me.UiGroupBox4.Controls.Add(Me.CheckBox1)
        Me.UiGroupBox4.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UiGroupBox4.ImageIndex = 3
        Me.UiGroupBox4.Location = New System.Drawing.Point(96, 76)
        Me.UiGroupBox4.Name = "UiGroupBox4"
        Me.UiGroupBox4.Size = New System.Drawing.Size(272, 76)
        Me.UiGroupBox4.TabIndex = 3
        Me.UiGroupBox4.Text = "     Proxy Require Authentication"
        Me.UiGroupBox4.VisualStyle = Janus.Windows.UI.Dock.PanelVisualStyle.Office2003
        '
        'Password
        '
        Me.Password.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Password.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.Password.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.Password.Enabled = False
        Me.Password.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Password.Location = New System.Drawing.Point(100, 48)
        Me.Password.Name = "Password"
        Me.Password.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.Password.Size = New System.Drawing.Size(160, 21)
        Me.Password.TabIndex = 1
        Me.Password.TextAlignment = Janus.Windows.GridEX.TextAlignment.Near
        Me.Password.VisualStyle = Janus.Windows.GridEX.VisualStyle.Office2003
        '
        'Username
        '
        Me.Username.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Username.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.Username.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.Username.Enabled = False
        Me.Username.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Username.Location = New System.Drawing.Point(100, 20)
        Me.Username.Name = "Username"
        Me.Username.Size = New System.Drawing.Size(160, 21)
        Me.Username.TabIndex = 0
        Me.Username.TextAlignment = Janus.Windows.GridEX.TextAlignment.Near
        Me.Username.VisualStyle = Janus.Windows.GridEX.VisualStyle.Office2003
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.BackColor = System.Drawing.Color.Transparent
        Me.Label8.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label8.Location = New System.Drawing.Point(28, 50)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(63, 17)
        Me.Label8.TabIndex = 85
        Me.Label8.Text = "Password:"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        Me.Label11.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label11.Location = New System.Drawing.Point(28, 22)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(67, 17)
        Me.Label11.TabIndex = 83
        Me.Label11.Text = "Username:"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CheckBox1
        '
        Me.CheckBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CheckBox1.BackColor = System.Drawing.Color.Transparent
        Me.CheckBox1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBox1.Location = New System.Drawing.Point(12, 1)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(16, 15)
        Me.CheckBox1.TabIndex = 2
        Me.CheckBox1.VisualStyle = Janus.Windows.UI.VisualStyle.Office2003
        '
        'ProxyCfg
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(402, 226)
        Me.Controls.Add(Me.UiGroupBox1)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "ProxyCfg"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Proxy Configuration"
        CType(Me.UiGroupBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UiGroupBox1.ResumeLayout(False)
        CType(Me.UiGroupBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UiGroupBox2.ResumeLayout(False)
        CType(Me.UiGroupBox4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UiGroupBox4.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
