Partial Class MDBFrm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog 'save file dialog
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents UiGroupBox1 As Janus.Windows.EditControls.UIGroupBox
    Friend WithEvents ButtonTestConnect As Janus.Windows.EditControls.UIButton 'Test Connect button
    Friend WithEvents UiGroupBox3 As Janus.Windows.EditControls.UIGroupBox 'ms access group box
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Button1 As Janus.Windows.EditControls.UIButton
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents CheckBox2 As Janus.Windows.EditControls.UICheckBox
    Friend WithEvents TextBoxMDBFileName As Janus.Windows.GridEX.EditControls.EditBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(MDBFrm))
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.UiGroupBox1 = New Janus.Windows.EditControls.UIGroupBox
        Me.UiGroupBox3 = New Janus.Windows.EditControls.UIGroupBox
        Me.TextBoxMDBFileName = New Janus.Windows.GridEX.EditControls.EditBox
        Me.Button1 = New Janus.Windows.EditControls.UIButton
        Me.CheckBox2 = New Janus.Windows.EditControls.UICheckBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label20 = New System.Windows.Forms.Label
        Me.ButtonTestConnect = New Janus.Windows.EditControls.UIButton
        CType(Me.UiGroupBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UiGroupBox1.SuspendLayout()
        CType(Me.UiGroupBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UiGroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'SaveFileDialog1
        '
        Me.SaveFileDialog1.DefaultExt = "*.mdb"
        Me.SaveFileDialog1.FileName = "PelveNia_DB.mdb"
        Me.SaveFileDialog1.Filter = "File mdb|*.mdb|All files|*.*"
        Me.SaveFileDialog1.Title = "Select file for DB Logging"
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.Transparent
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(376, 40)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(280, 148)
        Me.PictureBox1.TabIndex = 13
        Me.PictureBox1.TabStop = False
        '
        'UiGroupBox1
        '
        Me.UiGroupBox1.BackgroundStyle = Janus.Windows.EditControls.BackgroundStyle.Panel
        Me.UiGroupBox1.Controls.Add(Me.UiGroupBox3)
        Me.UiGroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UiGroupBox1.FrameStyle = Janus.Windows.EditControls.FrameStyle.None
        Me.UiGroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.UiGroupBox1.Name = "UiGroupBox1"
        Me.UiGroupBox1.Size = New System.Drawing.Size(696, 261)
        Me.UiGroupBox1.TabIndex = 14
        Me.UiGroupBox1.VisualStyle = Janus.Windows.UI.Dock.PanelVisualStyle.Office2003
        '
        'UiGroupBox3
        '
        Me.UiGroupBox3.BackColor = System.Drawing.Color.Transparent
        Me.UiGroupBox3.Controls.Add(Me.TextBoxMDBFileName)
        Me.UiGroupBox3.Controls.Add(Me.Button1)
        Me.UiGroupBox3.Controls.Add(Me.CheckBox2)
        Me.UiGroupBox3.Controls.Add(Me.Label2)
        Me.UiGroupBox3.Controls.Add(Me.Label20)
        Me.UiGroupBox3.Controls.Add(Me.PictureBox1)
        Me.UiGroupBox3.Controls.Add(Me.ButtonTestConnect)
        Me.UiGroupBox3.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UiGroupBox3.ImageIndex = 3
        Me.UiGroupBox3.Location = New System.Drawing.Point(15, 8)
        Me.UiGroupBox3.Name = "UiGroupBox3"
        Me.UiGroupBox3.Size = New System.Drawing.Size(666, 236)
        Me.UiGroupBox3.TabIndex = 0
        Me.UiGroupBox3.Text = "MS Access Configuration"
        Me.UiGroupBox3.VisualStyle = Janus.Windows.UI.Dock.PanelVisualStyle.Office2003
        '
        'TextBoxMDBFileName
        '
        Me.TextBoxMDBFileName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxMDBFileName.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.TextBoxMDBFileName.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.TextBoxMDBFileName.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxMDBFileName.Location = New System.Drawing.Point(20, 42)
        Me.TextBoxMDBFileName.Name = "TextBoxMDBFileName"
        Me.TextBoxMDBFileName.Size = New System.Drawing.Size(302, 21)
        Me.TextBoxMDBFileName.TabIndex = 0
        Me.TextBoxMDBFileName.TextAlignment = Janus.Windows.GridEX.TextAlignment.Near
        Me.TextBoxMDBFileName.VisualStyle = Janus.Windows.GridEX.VisualStyle.Office2003
        '
        'Button1
        '
        Me.Button1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.Location = New System.Drawing.Point(330, 40)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(27, 24)
        Me.Button1.TabIndex = 1
        Me.Button1.Text = "..."
        Me.Button1.VisualStyle = Janus.Windows.UI.VisualStyle.Office2003
        '
        'CheckBox2
        '
        Me.CheckBox2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CheckBox2.BackColor = System.Drawing.Color.Transparent
        Me.CheckBox2.Checked = True
        Me.CheckBox2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox2.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBox2.Location = New System.Drawing.Point(20, 76)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(288, 24)
        Me.CheckBox2.TabIndex = 2
        Me.CheckBox2.Text = "Keep connection open (use it with remote DB)"
        Me.CheckBox2.VisualStyle = Janus.Windows.UI.VisualStyle.Office2003
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(20, 20)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(66, 17)
        Me.Label2.TabIndex = 91
        Me.Label2.Text = "File Name:"
        '
        'Label20
        '
        Me.Label20.BackColor = System.Drawing.Color.Transparent
        Me.Label20.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.Location = New System.Drawing.Point(20, 132)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(332, 56)
        Me.Label20.TabIndex = 99
        Me.Label20.Text = "Test Connection button will check for the existance of DB and will check all the " & _
            "structure inside it.  If your DB is already existing, the Test Connection button " & _
            "will check its structure."
        '
        'ButtonTestConnect
        '
        Me.ButtonTestConnect.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonTestConnect.Location = New System.Drawing.Point(248, 200)
        Me.ButtonTestConnect.Name = "ButtonTestConnect"
        Me.ButtonTestConnect.Size = New System.Drawing.Size(150, 24)
        Me.ButtonTestConnect.TabIndex = 3
        Me.ButtonTestConnect.Text = "Test Connection"
        Me.ButtonTestConnect.VisualStyle = Janus.Windows.UI.VisualStyle.Office2003
        '
        'MDBFrm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(696, 261)
        Me.Controls.Add(Me.UiGroupBox1)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "MDBFrm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "MS Access Configuration"
        CType(Me.UiGroupBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UiGroupBox1.ResumeLayout(False)
        CType(Me.UiGroupBox3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UiGroupBox3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
