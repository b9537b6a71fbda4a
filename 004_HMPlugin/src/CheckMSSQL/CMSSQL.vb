Imports System.Data.SqlClient

Namespace CheckMSSQL

    ''' <summary>
    ''' Opens and closes one SqlClient connection to a server to tell whether it accepts logins.
    ''' </summary>
    Public Class CMSSQL

        Const CONNECT_OK As Integer = 0
        Const CONNECT_ERROR As Integer = 2

        ''' <summary>
        ''' Returns 0 when the login succeeds and 2 when it fails for any reason. Windows
        ''' authentication sends no user name or password.
        ''' </summary>
        Public Function Connect(ByVal Server As String, ByVal User As String, ByVal Password As String, ByVal Mode As AuthenticationMode, ByVal TimeoutSeconds As Integer) As Integer
            Dim Builder As New SqlConnectionStringBuilder
            Builder.DataSource = Server
            Builder.ConnectTimeout = TimeoutSeconds
            If Mode = AuthenticationMode.WindowAuthentication Then
                Builder.IntegratedSecurity = True
            Else
                Builder.UserID = User
                Builder.Password = Password
            End If
            Try
                Using Connection As New SqlConnection(Builder.ConnectionString)
                    Connection.Open()
                End Using
                Return CONNECT_OK
            Catch ex As Exception
                If _VerboseLogging Then Log(ex.Message)
                Return CONNECT_ERROR
            End Try
        End Function

    End Class

End Namespace
