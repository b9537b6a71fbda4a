' Backs a settings dialog that shows the shared monitoring settings, lets the user pick folders in
' a drive tree and edit a list of file patterns, and copies the choices back into the shared
' fields. On load, SetValues copies the shared fields into the controls and builds the drive tree.
' On close or save, RetrieveValues copies the controls back before WriteValues runs. The folder
' tree is built lazily two levels at a time, and CheckNode re-ticks any node whose path is in
' FoldersArray.
Imports System.IO
Imports System.ComponentModel
Imports System.Collections
Imports HM_Plugin.Module1

Partial Public Class FrmConfigure

#Region " Form events "

    ''' <summary>
    ''' SetValues reads the shared fields, so ReadValues has to run first. Any exception from either
    ''' call is logged and the form still opens.
    ''' </summary>
    Private Sub FrmConfigure_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ReadValues()
            SetValues()
        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Yes saves only if RetrieveValues reports success. Cancel keeps the form open. No closes it
    ''' without saving.
    ''' </summary>
    Private Sub FrmConfigure_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim MsgReturnValue As Integer
        MsgReturnValue = MsgBox("Do you want to save parameters ?", MsgBoxStyle.YesNoCancel, "Pelvenia")
        Select Case MsgReturnValue
            Case MsgBoxResult.Yes
                If RetrieveValues() = True Then
                    WriteValues()
                End If
            Case MsgBoxResult.Cancel
                e.Cancel = True
        End Select

    End Sub

    ''' <summary>
    ''' Copies the control values into the shared fields before WriteValues persists them, then
    ''' closes the form.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        RetrieveValues()
        WriteValues()
        Me.Close()
    End Sub

    Private Sub ButtonAddFilePattern_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonAddFilePattern.Click
        Dim NewPattern As String = ""

        ' InputBox returns an empty string when the user cancels, so a cancelled or blank entry
        ' adds nothing. Duplicates are not filtered.
        NewPattern = InputBox("Insert a file pattern to check. You can use DOS wildcards * and ?", "New file pattern")
        If NewPattern <> "" Then ListBoxFilePattern.Items.Add(NewPattern)
    End Sub

    ''' <summary>
    ''' Replaces the existing children with a fresh two-level scan, so the new children already have
    ''' their own children and show an expand mark. IO errors leave the node empty.
    ''' </summary>
    Private Sub TreeViewFileSystem_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TreeViewFileSystem.BeforeExpand
        Dim CurDir As DirectoryInfo

        Try
            CurDir = New DirectoryInfo(e.Node.FullPath)
            e.Node.Nodes.Clear()
            AddFolderNode(CurDir, e.Node, 2)
        Catch X As IOException
        End Try
    End Sub

    Private Sub ButtonRemoveFilePattern_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonRemoveFilePattern.Click
        Dim SelectedIndex As Integer

        SelectedIndex = ListBoxFilePattern.SelectedIndex
        If SelectedIndex <> -1 Then
            ListBoxFilePattern.Items.RemoveAt(SelectedIndex)
        End If
    End Sub

    Private Sub ButtonRemoveAllFilePattern_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonRemoveAllFilePattern.Click
        ListBoxFilePattern.Items.Clear()
    End Sub

#End Region

#Region " Methods "

    ''' <summary>
    ''' Adds a node for each subdirectory of f under parent and recurses while level is above zero.
    ''' Level 1 adds only direct children, and level 2 also adds grandchildren.
    ''' </summary>
    Public Sub AddFolderNode(ByVal f As DirectoryInfo, ByRef parent As TreeNode, ByVal level As Integer)
        Dim child As DirectoryInfo
        Dim childNode As TreeNode

        Try
            If level > 0 Then
                For Each child In f.GetDirectories ' Find child dirs
                    If child.Name <> "System Volume Information" Then
                        childNode = New TreeNode     ' Add a child node
                        childNode.Text = child.Name
                        parent.Nodes.Add(childNode)
                        ' Restores the check mark from the saved folder list as each node is
                        ' created.
                        CheckNode(childNode)
                        AddFolderNode(child, childNode, level - 1) ' Recurse
                    End If
                Next
            End If
        Catch X As UnauthorizedAccessException
            parent.Nodes.Remove(parent)
        End Try
    End Sub

    ''' <summary>
    ''' Array.BinarySearch only finds an entry if FoldersArray is sorted by the same
    ''' case-insensitive order. A non-negative result means the node's FullPath is in the list.
    ''' </summary>
    Private Sub CheckNode(ByRef node As TreeNode)
        Dim FolderComparer As New CaseInsensitiveComparer

        If FoldersArray.Length > 0 Then
            If Array.BinarySearch(FoldersArray, node.FullPath, FolderComparer) >= 0 Then
                node.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns False if any step throws, and the closing handler uses that to skip WriteValues.
    ''' </summary>
    Private Function RetrieveValues() As Boolean
        Dim FoldersString As String
        Dim NumFilePatterns As Integer
        Dim i As Integer

        Try
            CheckEnabled = chkEnabled.Checked
            LoggingEnabled = chkLoggingEnabled.Checked
            NotifyEnabled = CheckBox1.Checked
            SMSNotifyEnable = chkSMSNotify.Checked

            ' File System Folders
            FoldersString = ""
            NumFilePatterns = 0
            i = 0
            ' Array.Clear empties the old entries but keeps the array's length. If no folder is
            ' ticked, FoldersArray stays at that length with empty entries.
            Array.Clear(FoldersArray, 0, FoldersArray.Length)
            FoldersString = ExtractSelectedFolders(TreeViewFileSystem.Nodes)
            If FoldersString <> "" Then
                ' ExtractSelectedFolders ends every path with ";". Dropping the last one stops
                ' Split from making an empty final element: "C:\;D:\Data;" becomes two entries.
                FoldersString = FoldersString.Remove(FoldersString.Length - 1, 1)
                FoldersArray = FoldersString.Split(";")
            End If

            ' File patterns
            NumFilePatterns = ListBoxFilePattern.Items.Count
            If NumFilePatterns <> 0 Then
                ' Sized to the list count, so five patterns give indices 0 to 4.
                ReDim FilePatternsArray(NumFilePatterns - 1)
                For i = 0 To NumFilePatterns - 1
                    FilePatternsArray(i) = ListBoxFilePattern.Items.Item(i)
                Next i
            End If

            FileCheckAttributes = chkAttributes.Checked
            FileCheckCreationTime = chkCreationTime.Checked
            FileCheckDirectoryName = chkFolderName.Checked
            FileCheckFileName = chkFileName.Checked
            FileCheckLastAccess = chkLastAccess.Checked
            FileCheckLastWrite = chkLastWrite.Checked
            FileCheckSecurity = chkSecuritySettings.Checked
            FileCheckSize = chkSize.Checked
            FileCheckIncludeSubdirectories = chkIncludeSubFolders.Checked

            Return True

        Catch exc As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Builds the drive tree and fills the controls from the shared fields. Any exception outside
    ''' the per-drive loop is logged and stops the rest of the copy.
    ''' </summary>
    Private Sub SetValues()
        Dim logDrive As String
        Dim OneDir As DirectoryInfo
        Dim DrivesList As Object
        Dim DriveNode As TreeNode

        Try
            ' File system disks
            DrivesList = Environment.GetLogicalDrives
            For Each logDrive In DrivesList
                Try

                    ' Drive A:\ is left out of the tree.
                    If logDrive = "A:\" Then
                    Else
                        OneDir = New DirectoryInfo(logDrive)
                        DriveNode = New TreeNode
                        DriveNode.Text = logDrive
                        TreeViewFileSystem.Nodes.Add(DriveNode)
                        CheckNode(DriveNode)
                        ' Each drive node gets only its direct children at first, and expanding a
                        ' node loads deeper levels.
                        AddFolderNode(OneDir, DriveNode, 1)
                    End If

                Catch exc As IOException

                End Try
            Next

            ' File patterns list
            If FilePatternsArray.Length > 0 Then
                ListBoxFilePattern.Items.AddRange(FilePatternsArray)
            End If

            ' Which row elements will be checked?
            chkAttributes.Checked = FileCheckAttributes
            chkCreationTime.Checked = FileCheckCreationTime
            chkFolderName.Checked = FileCheckDirectoryName
            chkFileName.Checked = FileCheckFileName
            chkLastAccess.Checked = FileCheckLastAccess
            chkLastWrite.Checked = FileCheckLastWrite
            chkSecuritySettings.Checked = FileCheckSecurity
            chkSize.Checked = FileCheckSize
            chkIncludeSubFolders.Checked = FileCheckIncludeSubdirectories
            chkEnabled.Checked = CheckEnabled
            chkLoggingEnabled.Checked = LoggingEnabled
            CheckBox1.Checked = NotifyEnabled
            chkSMSNotify.Checked = SMSNotifyEnable

        Catch exc As Exception
            Log(exc.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Walks the tree depth-first. Each ticked node adds its FullPath and ";" and then its ticked
    ''' descendants. An unticked node adds only what its subtree yields. The result is in tree
    ''' order, and an empty string means nothing is ticked.
    ''' </summary>
    Private Function ExtractSelectedFolders(ByVal Nodes As TreeNodeCollection)
        Dim TmpString As String = ""
        Dim FoldersString As String = ""
        Dim Node As TreeNode

        For Each Node In Nodes
            If Node.Checked = True Then
                FoldersString &= Node.FullPath & ";" & ExtractSelectedFolders(Node.Nodes)
            Else
                TmpString = ExtractSelectedFolders(Node.Nodes)
                If TmpString <> "" Then
                    If FoldersString <> "" Then
                        FoldersString &= TmpString
                    Else
                        FoldersString = TmpString
                    End If
                End If
            End If
        Next

        Return FoldersString

    End Function

#End Region

End Class
