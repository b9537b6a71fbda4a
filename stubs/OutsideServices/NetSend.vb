' Stand-in for the Windows command "net send <receiver> <message>" (the `net` command, stubs/OutsideServices/net):
' delivers the message to the named receiver by appending it to /var/lib/pelvenia-outside/netsend-messages.txt
' (time, receiver, message; tab-separated).
Public Class NetSend
    Public Shared Function Run(ByVal args() As String) As Integer
        If args.Length < 3 OrElse Not args(0).Equals("send", StringComparison.OrdinalIgnoreCase) Then
            Console.Error.WriteLine("The syntax of this command is:" & vbLf & "NET SEND {name | *} message")
            Return 1
        End If
        Dim message As String = String.Join(" ", args.Skip(2))
        File.AppendAllText(Path.Combine(Listener.DataDir, "netsend-messages.txt"), _
            String.Join(vbTab, DateTime.Now.ToString("s"), args(1), message.Replace(vbCr, " ").Replace(vbLf, " ")) & vbLf)
        Console.WriteLine("The message was successfully sent to " & args(1) & ".")
        Return 0
    End Function
End Class
