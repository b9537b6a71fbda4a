''' <summary>
''' Edits the SQL Server logging settings held in shared Priv_ fields. On load, the MSSQL module's
''' read call runs and SetValues copies those fields into the controls. RetrieveValues validates the
''' controls and writes them back into the fields. Closing the form and the test button both run
''' RetrieveValues first, so invalid input stops both a save and a test. A confirmed save marks the
''' type as MSSQL and enabled, then calls MSSQLWriteValues.
''' </summary>
Public Class MSSQLForm

    Private Sub MSSQLForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' If validation fails the form still closes, with no prompt and no save, because no path
        ' sets e.Cancel.
        If RetrieveValues() Then
            Select Case MsgBox("Do you want to save parameters ?", MsgBoxStyle.YesNoCancel, "PelveNia")
                ' Cancel and No both leave without saving, and neither one stops the close.
                Case MsgBoxResult.Cancel
                    Exit Sub
                Case MsgBoxResult.No
                    Exit Sub
            End Select

            Priv_Type = "MSSQL"
            Priv_Enabled = True
            MSSQL.MSSQLWriteValues()
        End If
    End Sub

    Private Sub MSSQLForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            MSSQL.MSSQLReadValues()
            SetValues()
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    Private Function RetrieveValues() As Boolean
        Try
            Priv_MSSQLServerName = Me.TextBoxSqlServerName.Text
            ' Fields are assigned as validation proceeds, so after a False return the earlier
            ' fields already hold the new text.
            If Priv_MSSQLServerName = "" Then
                MsgBox("SQL Server Name is empty...")
                RetrieveValues = False
                Exit Function
            End If

            Priv_MSSQLDatabase = Me.TextBoxDBName.Text
            If Priv_MSSQLDatabase = "" Then
                MsgBox("Database Name is empty, it will be set to PelveNia")
                Priv_MSSQLDatabase = "PelveNia"
                Me.TextBoxDBName.Text = "PelveNia"
            End If

            Priv_MSSQLLogin = Me.TextBoxSqlLoginAccount.Text
            Priv_MSSQLPassword = Me.TextBoxSqlLoginPassword.Text

            Priv_MSSQLUseIntegratedSecurity = CheckBox1.Checked
            ' A login is required only without integrated security, and the password is never
            ' checked.
            If Not Priv_MSSQLUseIntegratedSecurity And Priv_MSSQLLogin = "" Then
                MsgBox("SQL Login is empty...")
                RetrieveValues = False
                Exit Function
            End If

            Priv_MSSQLStayConnected = CheckBox2.Checked

            RetrieveValues = True
        Catch ex As Exception
            RetrieveValues = False
        End Try
    End Function

    Private Sub SetValues()
        Try
            Me.TextBoxSqlServerName.Text = Priv_MSSQLServerName
            Me.TextBoxDBName.Text = Priv_MSSQLDatabase
            Me.TextBoxSqlLoginAccount.Text = Priv_MSSQLLogin
            Me.TextBoxSqlLoginPassword.Text = Priv_MSSQLPassword

            ' Setting Checked here raises CheckBox1_CheckedChanged when the value changes, which
            ' enables or disables the login and password boxes to match.
            CheckBox1.Checked = Priv_MSSQLUseIntegratedSecurity
            CheckBox2.Checked = Priv_MSSQLStayConnected
        Catch ex As Exception
            TextFileLogging(ex.ToString)
        End Try
    End Sub


    Private Sub CheckBox1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        Me.TextBoxSqlLoginAccount.Enabled = Not CheckBox1.Checked
        Me.TextBoxSqlLoginPassword.Enabled = Not CheckBox1.Checked
    End Sub

    Private Sub ButtonTestConnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonTestConnect.Click
        Dim myResult As String

        If RetrieveValues() Then
            myResult = MSSQL.MSSQLTestConnection()
            ' The results "DB Missing" and "DB Created" show no message here, and any other result
            ' string is shown as information.
            If Not (myResult = "DB Missing" Or myResult = "DB Created") Then MsgBox(myResult, MsgBoxStyle.Information, "PelveNia")
        End If
    End Sub

End Class
