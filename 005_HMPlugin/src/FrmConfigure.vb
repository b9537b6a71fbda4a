' Edits the plugin's settings: on/off flags, a log folder, a list of search keywords and a check
' time given as hour and minute. On load, stored settings are read into shared values and then
' copied into the controls. On save, the controls are copied back into those shared values and
' written out. Writing happens only after RetrieveValues succeeds, so a blank log folder stops the
' save.
Imports System.Web
Imports PluginMGMT

Public Class FrmConfigure

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub FrmConfigure_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' ReadValues must run before SetValues, since SetValues shows whatever the shared values
        ' hold; a failure in either is logged and the form still opens.
        Try
            ReadValues()
            SetValues()
        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Sub

    Private Sub FrmConfigure_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim Resp As Integer
        Resp = MsgBox("Do you want to save parameters ?", MsgBoxStyle.YesNoCancel, "Pelvenia")
        ' MsgBox returns 6 for Yes, so only a Yes answer stores the settings.
        Select Case Resp
            Case 6 'SAVE PARAMETERS
                If RetrieveValues() = True Then WriteValues()
        End Select
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        If RetrieveValues() = True Then
            WriteValues()
            Me.Close()
        End If
    End Sub

    Private Sub AddItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        If txtSearch.Text.Trim <> "" Then
            ListBox1.Items.Add(txtSearch.Text.Trim)
            txtSearch.Text = ""
        End If
    End Sub

    Private Sub RemoveItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        ' The removed entry goes back into the text box so it can be edited and added again.
        If IsNothing(ListBox1.SelectedItem) = False Then
            txtSearch.Text = ListBox1.SelectedItem
            ListBox1.Items.Remove(ListBox1.SelectedItem)
        End If
    End Sub

    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        Dim Dialog As New OpenFileDialog

        With Dialog
            .Multiselect = False
            .CheckPathExists = True
            .InitialDirectory = Path
        End With
        If Dialog.ShowDialog() = DialogResult.OK Then
            ' RunCheck searches a folder for the newest *.log, so keep the folder of the chosen file.
            txtLogPath.Text = System.IO.Path.GetDirectoryName(Dialog.FileName)
        End If
    End Sub

    Private Sub HelpBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpBtn.Click
        Dim strMessage, strTitle As String

        strTitle = "Check NTBackup Help"
        strMessage = "NTBackup logs by default into c:\Documents and Settings\Administrator\Local Settings\Application Data\Microsoft\Windows NT\NTBackup\data a text file called backup*.log with a rotation of 10 files (see http://support.microsoft.com/kb/241162/)" & vbCrLf & vbCrLf
        strMessage &= "Insert here the log folder that contains NTBackup log files, the plugin will parse the log file to find Error Keywords."
        MsgBox(strMessage, MsgBoxStyle.MsgBoxHelp, strTitle)


    End Sub

#Region "Additional Subroutines for Configurations"

    Private Function RetrieveValues() As Boolean
        If txtLogPath.Text = "" Then
            MsgBox("Log path can not be blank", MsgBoxStyle.Critical, "CheckNTBackup")
            Return False
        End If

        Try
            CheckEnabled = CheckBox1.Checked
            LoggingEnabled = CheckBox2.Checked
            NotifyEnabled = CheckBox3.Checked
            SMSNotifyEnable = chkSMSNotify.Checked
            Path = txtLogPath.Text
            Dim Counter As Integer
            Counter = ListBox1.Items.Count
            ' ReDim to Counter - 1 gives an empty array when the list has no items, since the
            ' upper bound is -1.
            ReDim SearchArray(Counter - 1)
            ' Items are copied from last to first; with 3 items the indexes filled are 2, 1, then
            ' 0.
            Do While Counter > 0
                SearchArray(Counter - 1) = ListBox1.Items(Counter - 1)
                Counter -= 1
            Loop

            ' The hour list holds 1 to 24, so index 0 means hour 1; with no selection, index -1
            ' gives 0.
            CheckHour = ComboBox1.SelectedIndex + 1
            ' The minute list holds 0 to 59, so the index is the minute itself.
            CheckMinutes = ComboBox2.SelectedIndex

            Return True

        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Sub SetValues()
        Dim Index As Integer
        Try
            CheckBox1.Checked = CheckEnabled
            CheckBox2.Checked = LoggingEnabled
            CheckBox3.Checked = NotifyEnabled
            chkSMSNotify.Checked = SMSNotifyEnable
            txtHostName.Text = GetHostnameAlias()
            txtLogPath.Text = Path

            If IsNothing(SearchArray) = False Then
                For Index = 0 To SearchArray.Length - 1
                    ListBox1.Items.Add(SearchArray(Index))
                Next
            End If

            For Index = 1 To 24
                ComboBox1.Items.Add(Index)
            Next
            ' Stored hour 24 selects index 23. An hour outside 1 to 24 throws here and is logged,
            ' and the minute list is then left empty.
            ComboBox1.SelectedIndex = CheckHour - 1

            For Index = 0 To 59
                ComboBox2.Items.Add(Index)
            Next
            ComboBox2.SelectedIndex = CheckMinutes

        Catch ex As Exception
            Log(ex.ToString)
        End Try
    End Sub

#End Region


End Class
