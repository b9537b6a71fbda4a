' Edits the MDB logging settings kept in shared MDB fields. Load reads the stored values and shows
' them. RetrieveValues copies the controls back into those fields before both the connection test
' and the save on close.
Imports System.IO
Imports System.Reflection


Partial Public Class MDBFrm

#Region "local data"

#End Region

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

#Region "form events"
    Private Sub MDBForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Validation runs first, so an empty file name skips the prompt and nothing is written.
        If RetrieveValues() = True Then
            ' Only a Yes answer falls through to the save. Cancel and No both leave without
            ' writing.
            Select Case MsgBox("Do you want to save parameters ?", MsgBoxStyle.YesNoCancel, "PelveNia")
                Case MsgBoxResult.Cancel
                    Exit Sub
                Case MsgBoxResult.Yes
                Case Else
                    Exit Sub
            End Select

            ' Marks MDB as the enabled private type before the values are written.
            Universal_Private.Priv_Type = "MDB"
            Universal_Private.Priv_Enabled = True

            MDB.MDBWriteValues()
        End If
    End Sub

    Private Sub MDBForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            ' The stored values must be read into MDB before SetValues copies them into the
            ' controls.
            MDB.MDBReadValues()
            SetValues()
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    'local
    Private Function RetrieveValues() As Boolean
        Try

            ' The shared field is overwritten before the empty check, so a blank entry replaces it
            ' even when False is returned.
            MDB.Priv_MDBFileName = TextBoxMDBFileName.Text

            If MDB.Priv_MDBFileName = "" Then
                MsgBox("MDB File Name is empty...")
                Return False
            End If

            MDB.Priv_MDBStayConnected = CheckBox2.Checked

            Return True

        Catch ex As Exception
            ' Any exception counts as invalid input, which blocks both saving and testing.
            Return False
        End Try
    End Function

    'local
    Private Sub SetValues()
        Try
            TextBoxMDBFileName.Text = MDB.Priv_MDBFileName

            CheckBox2.Checked = MDB.Priv_MDBStayConnected

        Catch ex As Exception
            Generic.TextFileLogging(ex.ToString)
        End Try
    End Sub
#End Region

#Region "buttons events"
    Private Sub ButtonTestConnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonTestConnect.Click
        If RetrieveValues() = True Then
            Dim Msgback As String
            Msgback = MDB.MDBTestConnection()
            ' The "DB Missing" and "DB Created" results show no box here. Any other text is shown.
            If Msgback <> "DB Missing" And Msgback <> "DB Created" Then
                MsgBox(Msgback, MsgBoxStyle.Information, "PelveNia")
            End If
        End If


    End Sub
#End Region

#Region "save file button"
    Private Sub SaveFileDialog1_FileOk(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles SaveFileDialog1.FileOk
        TextBoxMDBFileName.Text = SaveFileDialog1.FileName
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Starts in the running assembly's folder. FileOk then copies the chosen path into the
        ' text box.
        SaveFileDialog1.InitialDirectory = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location)

        SaveFileDialog1.ShowDialog()

    End Sub
#End Region


End Class
