Partial Public Class FrmConfigure
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents TreeViewFileSystem As System.Windows.Forms.TreeView
    Friend WithEvents ButtonAddFilePattern As System.Windows.Forms.Button
    Friend WithEvents ListBoxFilePattern As System.Windows.Forms.ListBox
    Friend WithEvents ButtonRemoveFilePattern As System.Windows.Forms.Button
    Friend WithEvents chkIncludeSubFolders As System.Windows.Forms.CheckBox
    Friend WithEvents chkSize As System.Windows.Forms.CheckBox
    Friend WithEvents chkSecuritySettings As System.Windows.Forms.CheckBox
    Friend WithEvents chkLastWrite As System.Windows.Forms.CheckBox
    Friend WithEvents chkLastAccess As System.Windows.Forms.CheckBox
    Friend WithEvents chkFileName As System.Windows.Forms.CheckBox
    Friend WithEvents chkFolderName As System.Windows.Forms.CheckBox
    Friend WithEvents chkCreationTime As System.Windows.Forms.CheckBox
    Friend WithEvents chkAttributes As System.Windows.Forms.CheckBox
    Friend WithEvents ButtonRemoveAllFilePattern As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents chkEnabled As System.Windows.Forms.CheckBox
    Friend WithEvents chkLoggingEnabled As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents chkSMSNotify As System.Windows.Forms.CheckBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FrmConfigure))
        Me.chkEnabled = New System.Windows.Forms.CheckBox
        Me.chkLoggingEnabled = New System.Windows.Forms.CheckBox
        Me.btnSave = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.TreeViewFileSystem = New System.Windows.Forms.TreeView
        Me.ButtonAddFilePattern = New System.Windows.Forms.Button
        Me.ListBoxFilePattern = New System.Windows.Forms.ListBox
        Me.ButtonRemoveFilePattern = New System.Windows.Forms.Button
        Me.chkIncludeSubFolders = New System.Windows.Forms.CheckBox
        Me.chkSize = New System.Windows.Forms.CheckBox
        Me.chkSecuritySettings = New System.Windows.Forms.CheckBox
        Me.chkLastWrite = New System.Windows.Forms.CheckBox
        Me.chkLastAccess = New System.Windows.Forms.CheckBox
        Me.chkFileName = New System.Windows.Forms.CheckBox
        Me.chkFolderName = New System.Windows.Forms.CheckBox
        Me.chkCreationTime = New System.Windows.Forms.CheckBox
        Me.chkAttributes = New System.Windows.Forms.CheckBox
        Me.ButtonRemoveAllFilePattern = New System.Windows.Forms.Button
        Me.CheckBox1 = New System.Windows.Forms.CheckBox
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.chkSMSNotify = New System.Windows.Forms.CheckBox
        Me.GroupBox1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.SuspendLayout()
        '
        'chkEnabled
        '
        Me.chkEnabled.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkEnabled.Location = New System.Drawing.Point(48, 448)
        Me.chkEnabled.Name = "chkEnabled"
        Me.chkEnabled.TabIndex = 5
        Me.chkEnabled.Text = "Check Enabled"
        '
        'chkLoggingEnabled
        '
        Me.chkLoggingEnabled.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkLoggingEnabled.Location = New System.Drawing.Point(48, 472)
        Me.chkLoggingEnabled.Name = "chkLoggingEnabled"
        Me.chkLoggingEnabled.TabIndex = 6
        Me.chkLoggingEnabled.Text = "Logging Enabled"
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(200, 464)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.TabIndex = 7
        Me.btnSave.Text = "Save"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TextBox1)
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox1.Location = New System.Drawing.Point(40, 16)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(232, 56)
        Me.GroupBox1.TabIndex = 8
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Hostname"
        Me.GroupBox1.Visible = False
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(8, 24)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(216, 20)
        Me.TextBox1.TabIndex = 10
        Me.TextBox1.Text = "localhost"
        Me.TextBox1.Visible = False
        '
        'TreeViewFileSystem
        '
        Me.TreeViewFileSystem.CheckBoxes = True
        Me.TreeViewFileSystem.ImageIndex = -1
        Me.TreeViewFileSystem.Location = New System.Drawing.Point(24, 24)
        Me.TreeViewFileSystem.Name = "TreeViewFileSystem"
        Me.TreeViewFileSystem.SelectedImageIndex = -1
        Me.TreeViewFileSystem.Size = New System.Drawing.Size(216, 232)
        Me.TreeViewFileSystem.Sorted = True
        Me.TreeViewFileSystem.TabIndex = 10
        '
        'ButtonAddFilePattern
        '
        Me.ButtonAddFilePattern.Location = New System.Drawing.Point(168, 32)
        Me.ButtonAddFilePattern.Name = "ButtonAddFilePattern"
        Me.ButtonAddFilePattern.Size = New System.Drawing.Size(72, 23)
        Me.ButtonAddFilePattern.TabIndex = 12
        Me.ButtonAddFilePattern.Text = "Add"
        '
        'ListBoxFilePattern
        '
        Me.ListBoxFilePattern.Location = New System.Drawing.Point(16, 32)
        Me.ListBoxFilePattern.Name = "ListBoxFilePattern"
        Me.ListBoxFilePattern.Size = New System.Drawing.Size(136, 212)
        Me.ListBoxFilePattern.TabIndex = 11
        '
        'ButtonRemoveFilePattern
        '
        Me.ButtonRemoveFilePattern.Location = New System.Drawing.Point(168, 64)
        Me.ButtonRemoveFilePattern.Name = "ButtonRemoveFilePattern"
        Me.ButtonRemoveFilePattern.Size = New System.Drawing.Size(72, 23)
        Me.ButtonRemoveFilePattern.TabIndex = 13
        Me.ButtonRemoveFilePattern.Text = "Remove"
        '
        'chkIncludeSubFolders
        '
        Me.chkIncludeSubFolders.Location = New System.Drawing.Point(24, 264)
        Me.chkIncludeSubFolders.Name = "chkIncludeSubFolders"
        Me.chkIncludeSubFolders.Size = New System.Drawing.Size(176, 16)
        Me.chkIncludeSubFolders.TabIndex = 18
        Me.chkIncludeSubFolders.Text = "Include subfolders"
        '
        'chkSize
        '
        Me.chkSize.Location = New System.Drawing.Point(32, 152)
        Me.chkSize.Name = "chkSize"
        Me.chkSize.Size = New System.Drawing.Size(72, 24)
        Me.chkSize.TabIndex = 7
        Me.chkSize.Text = "Size"
        '
        'chkSecuritySettings
        '
        Me.chkSecuritySettings.Location = New System.Drawing.Point(32, 200)
        Me.chkSecuritySettings.Name = "chkSecuritySettings"
        Me.chkSecuritySettings.Size = New System.Drawing.Size(112, 24)
        Me.chkSecuritySettings.TabIndex = 6
        Me.chkSecuritySettings.Text = "Security settings"
        '
        'chkLastWrite
        '
        Me.chkLastWrite.Location = New System.Drawing.Point(32, 104)
        Me.chkLastWrite.Name = "chkLastWrite"
        Me.chkLastWrite.Size = New System.Drawing.Size(72, 24)
        Me.chkLastWrite.TabIndex = 5
        Me.chkLastWrite.Text = "Last write"
        '
        'chkLastAccess
        '
        Me.chkLastAccess.Location = New System.Drawing.Point(32, 128)
        Me.chkLastAccess.Name = "chkLastAccess"
        Me.chkLastAccess.Size = New System.Drawing.Size(88, 24)
        Me.chkLastAccess.TabIndex = 4
        Me.chkLastAccess.Text = "Last access"
        '
        'chkFileName
        '
        Me.chkFileName.Location = New System.Drawing.Point(32, 32)
        Me.chkFileName.Name = "chkFileName"
        Me.chkFileName.Size = New System.Drawing.Size(80, 24)
        Me.chkFileName.TabIndex = 3
        Me.chkFileName.Text = "File name"
        '
        'chkFolderName
        '
        Me.chkFolderName.Location = New System.Drawing.Point(32, 56)
        Me.chkFolderName.Name = "chkFolderName"
        Me.chkFolderName.Size = New System.Drawing.Size(88, 24)
        Me.chkFolderName.TabIndex = 2
        Me.chkFolderName.Text = "Folder name"
        '
        'chkCreationTime
        '
        Me.chkCreationTime.Location = New System.Drawing.Point(32, 80)
        Me.chkCreationTime.Name = "chkCreationTime"
        Me.chkCreationTime.Size = New System.Drawing.Size(96, 24)
        Me.chkCreationTime.TabIndex = 1
        Me.chkCreationTime.Text = "Creation time"
        '
        'chkAttributes
        '
        Me.chkAttributes.Location = New System.Drawing.Point(32, 176)
        Me.chkAttributes.Name = "chkAttributes"
        Me.chkAttributes.Size = New System.Drawing.Size(72, 24)
        Me.chkAttributes.TabIndex = 0
        Me.chkAttributes.Text = "Attributes"
        '
        'ButtonRemoveAllFilePattern
        '
        Me.ButtonRemoveAllFilePattern.Location = New System.Drawing.Point(168, 96)
        Me.ButtonRemoveAllFilePattern.Name = "ButtonRemoveAllFilePattern"
        Me.ButtonRemoveAllFilePattern.Size = New System.Drawing.Size(72, 23)
        Me.ButtonRemoveAllFilePattern.TabIndex = 14
        Me.ButtonRemoveAllFilePattern.Text = "Remove All"
        '
        'CheckBox1
        '
        Me.CheckBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CheckBox1.Location = New System.Drawing.Point(48, 424)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.TabIndex = 20
        Me.CheckBox1.Text = "Notify Enabled"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Location = New System.Drawing.Point(40, 88)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(264, 328)
        Me.TabControl1.TabIndex = 21
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.TreeViewFileSystem)
        Me.TabPage1.Controls.Add(Me.chkIncludeSubFolders)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(256, 302)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Select Folders"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.ListBoxFilePattern)
        Me.TabPage2.Controls.Add(Me.ButtonAddFilePattern)
        Me.TabPage2.Controls.Add(Me.ButtonRemoveAllFilePattern)
        Me.TabPage2.Controls.Add(Me.ButtonRemoveFilePattern)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(256, 302)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "File Patterns"
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.chkAttributes)
        Me.TabPage3.Controls.Add(Me.chkCreationTime)
        Me.TabPage3.Controls.Add(Me.chkFolderName)
        Me.TabPage3.Controls.Add(Me.chkFileName)
        Me.TabPage3.Controls.Add(Me.chkLastAccess)
        Me.TabPage3.Controls.Add(Me.chkLastWrite)
        Me.TabPage3.Controls.Add(Me.chkSecuritySettings)
        Me.TabPage3.Controls.Add(Me.chkSize)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(256, 302)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Tracked Changes"
        '
        'chkSMSNotify
        '
        Me.chkSMSNotify.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkSMSNotify.Location = New System.Drawing.Point(48, 496)
        Me.chkSMSNotify.Name = "chkSMSNotify"
        Me.chkSMSNotify.Size = New System.Drawing.Size(128, 24)
        Me.chkSMSNotify.TabIndex = 22
        Me.chkSMSNotify.Text = "SMS Notify Enabled"
        '
        'FrmConfigure
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(352, 525)
        Me.Controls.Add(Me.chkSMSNotify)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.CheckBox1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.chkLoggingEnabled)
        Me.Controls.Add(Me.chkEnabled)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FrmConfigure"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Check FolderChanges Configuration"
        Me.GroupBox1.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
