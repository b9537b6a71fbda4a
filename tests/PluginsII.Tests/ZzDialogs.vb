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
        Dim t As New Threading.Thread(Sub()
                                          For i = 1 To 2
                                              Threading.Thread.Sleep(2500)
                                              For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                                  seen.Add(f.Name & "/" & f.Text & "/" & f.Controls.Count & "/" & (f.Icon IsNot Nothing))
                                                  f.Invoke(Sub() f.Dispose())
                                              Next
                                          Next
                                      End Sub)
        t.Start()
        p.Configure()
        p.About()
        t.Join()
        IO.File.AppendAllText("/tmp/dialogs.txt", n & ": " & String.Join(" ; ", seen) & " icon=" & (p.Icon IsNot Nothing) & " details=" & p.LastStatusDetails & vbLf)
    End Sub
End Class
