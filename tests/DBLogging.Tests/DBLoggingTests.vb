Imports Microsoft.Win32
Imports MySql.Data.MySqlClient

' DBLogging's dialogs as the console opens them; message boxes are answered with their first button, so
' "create it now ?" and "save parameters ?" get Yes. MariaDB on 127.0.0.1:3306 and the SQL Server stand-in on
' 127.0.0.1:1433 (tools/peers.sh), both with the login sa / PelveNia-sa1.
Public Class DBLoggingTests
    Private Const MariaDB As String = "Server=127.0.0.1;User Id=sa;Password=PelveNia-sa1"

    Private Shared Sub DropDatabase(name As String)
        Using conn As New MySqlConnection(MariaDB)
            conn.Open()
            Call New MySqlCommand("DROP DATABASE IF EXISTS `" & name & "`", conn).ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Opens the dialog on its own UI thread (display :99, tools/peers.sh), fills its boxes, clicks Test Connection
    ''' and closes it. A timer answers each message box with its first button (Yes/OK); returns their texts.
    ''' </summary>
    Private Shared Function RunDialog(Of T As {Form, New})(clicks As Integer, ParamArray boxes() As String) As List(Of String)
        If Environment.GetEnvironmentVariable("DISPLAY") Is Nothing Then Environment.SetEnvironmentVariable("DISPLAY", ":99")
        Dim shown As New List(Of String), failure As Exception = Nothing
        Dim hidden = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic
        Dim ui As New Threading.Thread(
            Sub()
                Try
                    Dim answer As New Timer With {.Interval = 100}
                    AddHandler answer.Tick,
                        Sub()
                            For Each box In Application.OpenForms.OfType(Of Form)().Where(Function(f) f.Visible AndAlso f.GetType().Name = "MessageBoxForm").ToList()
                                shown.Add(CStr(box.GetType().GetField("msgbox_text", hidden).GetValue(box)))
                                CType(box.GetType().GetField("buttons", hidden).GetValue(box), Button())(0).PerformClick()
                            Next
                        End Sub
                    answer.Start()
                    Using form As New T()
                        form.Show()
                        For i As Integer = 0 To boxes.Length - 1 Step 2
                            form.Controls.Find(boxes(i), True)(0).Text = boxes(i + 1)
                        Next
                        For i As Integer = 1 To clicks
                            CType(form.Controls.Find("ButtonTestConnect", True)(0), Button).PerformClick()
                        Next
                        form.Close()
                    End Using
                    answer.Stop()
                Catch ex As Exception
                    failure = ex
                End Try
            End Sub)
        ui.SetApartmentState(Threading.ApartmentState.STA)
        ui.Start()
        Assert.True(ui.Join(60000), "dialog still open after [" & String.Join(" | ", shown) & "]")
        If failure IsNot Nothing Then Throw New Exception(failure.ToString(), failure)
        Return shown
    End Function

    Private Shared Function Setting(key As String, name As String) As String
        Using k = Registry.LocalMachine.OpenSubKey("SOFTWARE\PelveNia\DBLogging" & key)
            Return CStr(k.GetValue(name))
        End Using
    End Function

    <Fact>
    Public Sub MySQLDialogCreatesTheDatabaseAndItsSettingsLogACheckRow()
        DropDatabase("DBLoggingTest")
        Dim shown = RunDialog(Of DBLogging.MySQLForm)(2, "TextBoxMySqlServerName", "127.0.0.1", "TextBoxDBName", "DBLoggingTest",
                                                     "TextBoxSqlLoginAccount", "sa", "TextBoxSqlLoginPassword", "PelveNia-sa1")
        Assert.Equal({"Database doesn't exist, do you want to create it now ?", "Database created succesfully !",
                      "Test connection completed succesfully", "Do you want to save parameters ?"}, shown)
        Assert.Equal("127.0.0.1", Setting("\MySQL", "ServerName"))
        Assert.Equal("MySQL", Setting("", "Type"))

        ' The saved settings as 016's Universal reads them: a check row lands in MariaDB (its table is created first).
        Dim universal As Object = Activator.CreateInstance(GetType(DBLogging.MySQLForm).Assembly.GetType("DBLogging.Universal"), True)
        universal.Log("host1", "DiskCheck", New String(,) {{"FreeSpace", "Number", "42"}})
        Using conn As New MySqlConnection(MariaDB & ";Database=DBLoggingTest")
            conn.Open()
            Dim cmd As New MySqlCommand("SELECT FreeSpace FROM DiskCheck WHERE HostName = @host AND AddedRemoved = 1", conn)
            cmd.Parameters.AddWithValue("@host", "host1")
            Assert.Equal(42, CInt(cmd.ExecuteScalar()))
        End Using
    End Sub

    <Fact>
    Public Sub MSSQLDialogCreatesTheDatabaseThroughTheSqlServerStandIn()
        DropDatabase("DBLoggingTestMS")
        Dim shown = RunDialog(Of DBLogging.MSSQLForm)(1, "TextBoxSqlServerName", "127.0.0.1", "TextBoxDBName", "DBLoggingTestMS",
                                                     "TextBoxSqlLoginAccount", "sa", "TextBoxSqlLoginPassword", "PelveNia-sa1")
        Assert.Equal({"Database doesn't exist, do you want to create it now ?", "Database created succesfully !", "Do you want to save parameters ?"}, shown)
        Assert.Equal("DBLoggingTestMS", Setting("\MSSQL", "Database"))
        Assert.Equal("MSSQL", Setting("", "Type"))
    End Sub

    ' Mono has no OleDb (the connection throws NotImplementedException), so the MDB dialog's test connection
    ' cannot run here; its settings are still stored.
    <Fact>
    Public Sub MDBDialogStoresItsSettings()
        Dim shown = RunDialog(Of DBLogging.MDBFrm)(0, "TextBoxMDBFileName", "/tmp/DBLoggingTest.mdb")
        Assert.Equal({"Do you want to save parameters ?"}, shown)
        Assert.Equal("/tmp/DBLoggingTest.mdb", Setting("\MDB", "FileName"))
        Assert.Equal("MDB", Setting("", "Type"))
    End Sub
End Class
