Public Class ZzDialogs
    <Theory>
    <InlineData("CheckMSSQL", "004_HMPlugin")>
    <InlineData("CheckPageFaults", "007_HMPlugin")>
    <InlineData("CheckSchedTasks", "010_HMPlugin")>
    <InlineData("CheckNetwork", "012_HMPlugin")>
    <InlineData("CheckSmtp", "017_HMPlugin")>
    <InlineData("CheckPing", "024_HMPlugin")>
    Public Sub Open(n As String, part As String)
        Dim p = Load(n, part)
        Dim seen As New List(Of String)
        Dim tm As New System.Windows.Forms.Timer With {.Interval = 2500}
        AddHandler tm.Tick, Sub()
                                Diagnostics.Process.Start("import", "-window root /tmp/dlg-" & n & seen.Count & ".png").WaitForExit()
                                For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                    seen.Add(f.Name & "/" & f.Text & "/" & f.Controls.Count & "/" & (f.Icon IsNot Nothing))
                                    If f.Name <> "" Or True Then f.Dispose()
                                Next
                            End Sub
        tm.Start()
        p.Configure()
        p.About()
        tm.Stop()
        IO.File.AppendAllText("/tmp/dialogs.txt", n & ": " & String.Join(" ; ", seen) & " icon=" & (p.Icon IsNot Nothing) & " details=" & p.LastStatusDetails & vbLf)
    End Sub
End Class
