Imports Microsoft.Win32
Imports MySql.Data.MySqlClient

' DBLogging's dialogs as the console opens them (Ui: display :99, message boxes answered with their first
' button, so "create it now ?" and "save parameters ?" get Yes). MariaDB on 127.0.0.1:3306 and the SQL Server
' stand-in on 127.0.0.1:1433 (tools/peers.sh), both with the login sa / PelveNia-sa1.
Public Class DBLoggingTests
    Private Const MariaDB As String = "Server=127.0.0.1;User Id=sa;Password=PelveNia-sa1"

    Private Shared Sub DropDatabase(name As String)
        Using conn As New MySqlConnection(MariaDB)
            conn.Open()
            Call New MySqlCommand("DROP DATABASE IF EXISTS `" & name & "`", conn).ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>Opens the dialog, fills its boxes, clicks Test Connection and closes it; returns the messages shown.</summary>
    Private Shared Function RunDialog(Of T As {Form, New})(clicks As Integer, ParamArray boxes() As String) As List(Of String)
        Dim first As Integer
        SyncLock Ui.Messages
            first = Ui.Messages.Count
        End SyncLock
        Ui.Run(Sub()
                   Dim form As New T()
                   form.Show()
                   For i As Integer = 0 To boxes.Length - 1 Step 2
                       form.Controls.Find(boxes(i), True)(0).Text = boxes(i + 1)
                   Next
                   For i As Integer = 1 To clicks
                       CType(form.Controls.Find("ButtonTestConnect", True)(0), Button).PerformClick()
                   Next
                   form.Close()
               End Sub)
        SyncLock Ui.Messages
            Return Ui.Messages.Skip(first).ToList()
        End SyncLock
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

    <Fact>
    Public Sub MDBDialogReportsThatNoAccessDatabaseCanBeCreated()
        Dim shown = RunDialog(Of DBLogging.MDBFrm)(1, "TextBoxMDBFileName", "/tmp/DBLoggingTest.mdb")
        Assert.Equal("Database doesn't exist, do you want to create it now ?", shown(0))
        Assert.StartsWith("Create Database fail", shown(1))
        Assert.Equal("/tmp/DBLoggingTest.mdb", Setting("\MDB", "FileName"))
        Assert.Equal("MDB", Setting("", "Type"))
    End Sub
End Class
