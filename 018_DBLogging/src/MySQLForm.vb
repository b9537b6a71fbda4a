' Edits the MySQL logging settings kept in shared Priv_ variables. On load, MySQLReadValues fills
' those variables and SetValues copies them into the controls. RetrieveValues copies the controls
' back, rejecting an empty server name and defaulting the database name. On closing with valid
' values, choosing Yes sets the type and enabled flag, then calls MySQLWriteValues. The test
' button shows MySQLTestConnection's reply unless it is one of two status strings.
Partial Public Class MySQLForm
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

#End Region

    Private Sub MySQLForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim answer As Microsoft.VisualBasic.MsgBoxResult


        ' Invalid values skip the prompt, so nothing is written.
        If RetrieveValues() = True Then


            answer = MsgBox("Do you want to save parameters ?", MsgBoxStyle.YesNoCancel, "PelveNia")
            If answer = MsgBoxResult.Cancel Then
                Exit Sub
            End If
            If answer = MsgBoxResult.Yes Then
                Priv_Type = "MySQL"
                Priv_Enabled = True
                MySQLWriteValues()
            End If
        End If
    End Sub

    Private Sub MSSQLForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Must run before SetValues, which copies the just-read variables into the controls.
            MySQLReadValues()
            SetValues()
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    Private Function RetrieveValues() As Boolean
        'retrieves values from form to static variables for working
        Try
            Priv_MySQLServerName = TextBoxMySqlServerName.Text
            ' Returns False, but the variable already holds the empty text.
            If Priv_MySQLServerName = "" Then
                MsgBox("MySQL Server Name is empty...")
                Return False
            End If
          
            Priv_MySQLDatabase = TextBoxDBName.Text
            ' An empty name becomes "PelveNia" in both the variable and the text box, so
            ' validation still passes.
            If Priv_MySQLDatabase = "" Then
                MsgBox("Database Name is empty, it will be set to PelveNia")
                Priv_MySQLDatabase = "PelveNia"
                TextBoxDBName.Text = "PelveNia"
            End If

           

            Priv_MySQLLogin = TextBoxSqlLoginAccount.Text

            Priv_MySQLPassword = TextBoxSqlLoginPassword.Text

            Priv_MySQLStayConnected = CheckBox2.Checked


            Return True
        Catch ex As Exception
            ' Any exception reports False like a failed check, with no message.
            Return False
        End Try

    End Function

    Private Sub SetValues()
        'sets form values from static variables

        Try

            TextBoxMySqlServerName.Text = Priv_MySQLServerName
            TextBoxDBName.Text = Priv_MySQLDatabase

            TextBoxSqlLoginAccount.Text = Priv_MySQLLogin

            TextBoxSqlLoginPassword.Text = Priv_MySQLPassword

            CheckBox2.Checked = Priv_MySQLStayConnected

        Catch ex As Exception
            ' Errors here go to the text log instead of a message box.
            TextFileLogging(ex.ToString)
        End Try

    End Sub

    Private Sub ButtonTestConnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonTestConnect.Click
        If RetrieveValues() Then

            Dim response As String

            response = MySQLTestConnection()

            ' "DB Missing" and "DB Created" produce no message box.
            If response = "DB Missing" Or response = "DB Created" Then

                
            Else
                MsgBox(response, MsgBoxStyle.OKOnly + MsgBoxStyle.Information, "PelveNia")
            End If

        End If
    End Sub

End Class
