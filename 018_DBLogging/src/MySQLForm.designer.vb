<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MySQLForm
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents UiGroupBox1 As Janus.Windows.EditControls.UIGroupBox
    Friend WithEvents UiGroupBox3 As Janus.Windows.EditControls.UIGroupBox
    Friend WithEvents UiGroupBox2 As Janus.Windows.EditControls.UIGroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents UiGroupBox4 As Janus.Windows.EditControls.UIGroupBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents CheckBox2 As Janus.Windows.EditControls.UICheckBox
    Friend WithEvents ButtonTestConnect As Janus.Windows.EditControls.UIButton
    Friend WithEvents TextBoxMySqlServerName As Janus.Windows.GridEX.EditControls.EditBox
    Friend WithEvents TextBoxDBName As Janus.Windows.GridEX.EditControls.EditBox
    Friend WithEvents TextBoxSqlLoginPassword As Janus.Windows.GridEX.EditControls.EditBox
    Friend WithEvents TextBoxSqlLoginAccount As Janus.Windows.GridEX.EditControls.EditBox
    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(MySQLForm))
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.UiGroupBox1 = New Janus.Windows.EditControls.UIGroupBox
        Me.UiGroupBox3 = New Janus.Windows.EditControls.UIGroupBox
        Me.UiGroupBox2 = New Janus.Windows.EditControls.UIGroupBox
        Me.TextBoxSqlLoginPassword = New Janus.Windows.GridEX.EditControls.EditBox
        Me.TextBoxSqlLoginAccount = New Janus.Windows.GridEX.EditControls.EditBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.UiGroupBox4 = New Janus.Windows.EditControls.UIGroupBox
        Me.TextBoxDBName = New Janus.Windows.GridEX.EditControls.EditBox
        Me.TextBoxMySqlServerName = New Janus.Windows.GridEX.EditControls.EditBox
        Me.CheckBox2 = New Janus.Windows.EditControls.UICheckBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.ButtonTestConnect = New Janus.Windows.EditControls.UIButton
        CType(Me.UiGroupBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UiGroupBox1.SuspendLayout()
        CType(Me.UiGroupBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UiGroupBox3.SuspendLayout()
        CType(Me.UiGroupBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UiGroupBox2.SuspendLayout()
        CType(Me.UiGroupBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UiGroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(364, 20)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(200, 116)
        Me.PictureBox1.TabIndex = 16
        Me.PictureBox1.TabStop = False
        '
        'UiGroupBox1
        '
        Me.UiGroupBox1.BackgroundStyle = Janus.Windows.EditControls.BackgroundStyle.ControlContainer
        Me.UiGroupBox1.Controls.Add(Me.UiGroupBox3)
        Me.UiGroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UiGroupBox1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UiGroupBox1.FrameStyle = Janus.Windows.EditControls.FrameStyle.None
        Me.UiGroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.UiGroupBox1.Name = "UiGroupBox1"
        Me.UiGroupBox1.Size = New System.Drawing.Size(616, 277)
        Me.UiGroupBox1.TabIndex = 17
        Me.UiGroupBox1.VisualStyle = Janus.Windows.UI.Dock.PanelVisualStyle.Office2003
        '
        'UiGroupBox3
        '
        Me.UiGroupBox3.BackColor = System.Drawing.Color.Transparent
        Me.UiGroupBox3.Controls.Add(Me.UiGroupBox2)
        Me.UiGroupBox3.Controls.Add(Me.UiGroupBox4)
        Me.UiGroupBox3.Controls.Add(Me.Label1)
        Me.UiGroupBox3.Controls.Add(Me.ButtonTestConnect)
        Me.UiGroupBox3.Controls.Add(Me.PictureBox1)
        Me.UiGroupBox3.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UiGroupBox3.ImageIndex = 3
        Me.UiGroupBox3.Location = New System.Drawing.Point(15, 8)
        Me.UiGroupBox3.Name = "UiGroupBox3"
        Me.UiGroupBox3.Size = New System.Drawing.Size(589, 260)
        Me.UiGroupBox3.TabIndex = 33
        Me.UiGroupBox3.Text = "MySQL Configuration"
        Me.UiGroupBox3.VisualStyle = Janus.Windows.UI.Dock.PanelVisualStyle.Office2003
        '
        'UiGroupBox2
        '
        Me.UiGroupBox2.BackColor = System.Drawing.Color.Transparent
        Me.UiGroupBox2.Controls.Add(Me.TextBoxSqlLoginPassword)
        Me.UiGroupBox2.Controls.Add(Me.TextBoxSqlLoginAccount)
        Me.UiGroupBox2.Controls.Add(Me.Label2)
        Me.UiGroupBox2.Controls.Add(Me.Label3)
        Me.UiGroupBox2.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UiGroupBox2.ImageIndex = 3
        Me.UiGroupBox2.Location = New System.Drawing.Point(20, 136)
        Me.UiGroupBox2.Name = "UiGroupBox2"
        Me.UiGroupBox2.Size = New System.Drawing.Size(316, 76)
        Me.UiGroupBox2.TabIndex = 1
        Me.UiGroupBox2.Text = "Authentication"
        Me.UiGroupBox2.VisualStyle = Janus.Windows.UI.Dock.PanelVisualStyle.Office2003
        '
        'TextBoxSqlLoginPassword
        '
        Me.TextBoxSqlLoginPassword.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxSqlLoginPassword.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.TextBoxSqlLoginPassword.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.TextBoxSqlLoginPassword.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxSqlLoginPassword.Location = New System.Drawing.Point(112, 44)
        Me.TextBoxSqlLoginPassword.Name = "TextBoxSqlLoginPassword"
        Me.TextBoxSqlLoginPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TextBoxSqlLoginPassword.Size = New System.Drawing.Size(160, 21)
        Me.TextBoxSqlLoginPassword.TabIndex = 1
        Me.TextBoxSqlLoginPassword.TextAlignment = Janus.Windows.GridEX.TextAlignment.Far
        Me.TextBoxSqlLoginPassword.VisualStyle = Janus.Windows.GridEX.VisualStyle.Office2003
        '
        'TextBoxSqlLoginAccount
        '
        Me.TextBoxSqlLoginAccount.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxSqlLoginAccount.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.TextBoxSqlLoginAccount.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.TextBoxSqlLoginAccount.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxSqlLoginAccount.Location = New System.Drawing.Point(112, 16)
        Me.TextBoxSqlLoginAccount.Name = "TextBoxSqlLoginAccount"
        Me.TextBoxSqlLoginAccount.Size = New System.Drawing.Size(160, 21)
        Me.TextBoxSqlLoginAccount.TabIndex = 0
        Me.TextBoxSqlLoginAccount.TextAlignment = Janus.Windows.GridEX.TextAlignment.Far
        Me.TextBoxSqlLoginAccount.VisualStyle = Janus.Windows.GridEX.VisualStyle.Office2003
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label2.Location = New System.Drawing.Point(8, 46)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(97, 17)
        Me.Label2.TabIndex = 85
        Me.Label2.Text = "Login Password:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label3.Location = New System.Drawing.Point(8, 18)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(89, 17)
        Me.Label3.TabIndex = 83
        Me.Label3.Text = "Login Account:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'UiGroupBox4
        '
        Me.UiGroupBox4.BackColor = System.Drawing.Color.Transparent
        Me.UiGroupBox4.Controls.Add(Me.TextBoxDBName)
        Me.UiGroupBox4.Controls.Add(Me.TextBoxMySqlServerName)
        Me.UiGroupBox4.Controls.Add(Me.CheckBox2)
        Me.UiGroupBox4.Controls.Add(Me.Label5)
        Me.UiGroupBox4.Controls.Add(Me.Label11)
        Me.UiGroupBox4.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UiGroupBox4.ImageIndex = 3
        Me.UiGroupBox4.Location = New System.Drawing.Point(20, 20)
        Me.UiGroupBox4.Name = "UiGroupBox4"
        Me.UiGroupBox4.Size = New System.Drawing.Size(320, 104)
        Me.UiGroupBox4.TabIndex = 0
        Me.UiGroupBox4.Text = "Server"
        Me.UiGroupBox4.VisualStyle = Janus.Windows.UI.Dock.PanelVisualStyle.Office2003
        '
        'TextBoxDBName
        '
        Me.TextBoxDBName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxDBName.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.TextBoxDBName.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.TextBoxDBName.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxDBName.Location = New System.Drawing.Point(112, 44)
        Me.TextBoxDBName.Name = "TextBoxDBName"
        Me.TextBoxDBName.Size = New System.Drawing.Size(164, 21)
        Me.TextBoxDBName.TabIndex = 1
        Me.TextBoxDBName.Text = "PelveNia"
        Me.TextBoxDBName.TextAlignment = Janus.Windows.GridEX.TextAlignment.Far
        Me.TextBoxDBName.VisualStyle = Janus.Windows.GridEX.VisualStyle.Office2003
        '
        'TextBoxMySqlServerName
        '
        Me.TextBoxMySqlServerName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxMySqlServerName.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.TextBoxMySqlServerName.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.TextBoxMySqlServerName.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxMySqlServerName.Location = New System.Drawing.Point(112, 16)
        Me.TextBoxMySqlServerName.Name = "TextBoxMySqlServerName"
        Me.TextBoxMySqlServerName.Size = New System.Drawing.Size(164, 21)
        Me.TextBoxMySqlServerName.TabIndex = 0
        Me.TextBoxMySqlServerName.TextAlignment = Janus.Windows.GridEX.TextAlignment.Far
        Me.TextBoxMySqlServerName.VisualStyle = Janus.Windows.GridEX.VisualStyle.Office2003
        '
        'CheckBox2
        '
        Me.CheckBox2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CheckBox2.BackColor = System.Drawing.Color.Transparent
        Me.CheckBox2.Checked = True
        Me.CheckBox2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox2.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBox2.Location = New System.Drawing.Point(8, 72)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(288, 24)
        Me.CheckBox2.TabIndex = 2
        Me.CheckBox2.Text = "Keep connection open (use it with remote DB)"
        Me.CheckBox2.VisualStyle = Janus.Windows.UI.VisualStyle.Office2003Manager
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label5.Location = New System.Drawing.Point(8, 46)
        Me.Label5.Name = "Label5"
        Me.Label5.TabIndex = 85
        Me.Label5.Text = "Database Name:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        Me.Label11.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label11.Location = New System.Drawing.Point(8, 18)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(84, 17)
        Me.Label11.TabIndex = 83
        Me.Label11.Text = "Server Name:"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(364, 144)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(220, 68)
        Me.Label1.TabIndex = 99
        Me.Label1.Text = "Test Connection button will check for the existance of DB and will check all the " & _
            "structure inside it.  If your DB is already existing, the Test Connection button " & _
            "will check its structure."
        '
        'ButtonTestConnect
        '
        Me.ButtonTestConnect.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonTestConnect.Location = New System.Drawing.Point(237, 224)
        Me.ButtonTestConnect.Name = "ButtonTestConnect"
        Me.ButtonTestConnect.Size = New System.Drawing.Size(150, 24)
        Me.ButtonTestConnect.TabIndex = 2
        Me.ButtonTestConnect.Text = "Test Connection"
        Me.ButtonTestConnect.VisualStyle = Janus.Windows.UI.VisualStyle.Office2003Manager
        '
        'MySQLForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(616, 277)
        Me.Controls.Add(Me.UiGroupBox1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "MySQLForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "MySQL Configuration"
        CType(Me.UiGroupBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UiGroupBox1.ResumeLayout(False)
        CType(Me.UiGroupBox3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UiGroupBox3.ResumeLayout(False)
        CType(Me.UiGroupBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UiGroupBox2.ResumeLayout(False)
        CType(Me.UiGroupBox4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UiGroupBox4.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
