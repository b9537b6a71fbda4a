' Example (job I6): opens each DBLogging dialog (MySQL, MSSQL, MDB) in turn and runs its test connection, as the
' console's Database Logging page would. Usage: mono DBLoggingExample.exe [server login password]
' The values given fill the MySQL and MSSQL dialogs; closing a dialog offers to save its settings to the registry.
Module Example
    Sub Main(ByVal args() As String)
        Dim boxes() As String = {"TextBoxMySqlServerName", "TextBoxSqlServerName", "TextBoxSqlLoginAccount", "TextBoxSqlLoginPassword"}
        Dim argFor() As Integer = {0, 0, 1, 2}
        For Each dialog As Form In New Form() {New DBLogging.MySQLForm(), New DBLogging.MSSQLForm(), New DBLogging.MDBFrm()}
            AddHandler dialog.Shown, Sub(sender As Object, e As EventArgs)
                                         For i As Integer = 0 To boxes.Length - 1
                                             Dim found() As Control = dialog.Controls.Find(boxes(i), True)
                                             If found.Length > 0 AndAlso args.Length > argFor(i) Then found(0).Text = args(argFor(i))
                                         Next
                                         CType(dialog.Controls.Find("ButtonTestConnect", True)(0), Button).PerformClick()
                                     End Sub
            dialog.ShowDialog()
        Next
    End Sub
End Module
