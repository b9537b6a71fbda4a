' Stand-in for the SMS gateway's HTTP API (GET .../http/sendmsg?user&password&api_id&to&text). It checks the
' request against its account file (sms-accounts.txt beside the exe: user:password:api_id per line) and answers
' "ERR: <code>" as the callers' error tables read it, or accepts the message, records it in
' /var/lib/pelvenia-outside/sms-messages.txt (id, time, user, to, text; tab-separated) and answers "ID: <id>".
Imports System.Collections.Specialized

Public Class SmsGateway
    Private Shared ReadOnly Lock As New Object

    Public Shared Function Answer(ByVal query As NameValueCollection) As String
        Dim user As String = query("user"), password As String = query("password"), apiId As String = query("api_id")
        Dim receiver As String = If(query("to"), ""), text As String = If(query("text"), "")
        If String.IsNullOrEmpty(user) OrElse String.IsNullOrEmpty(password) Then Return "ERR: 101"
        Dim account() As String = Nothing
        For Each line As String In File.ReadAllLines(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "sms-accounts.txt"))
            Dim fields() As String = line.Split(":"c)
            If Not line.StartsWith("#") AndAlso fields.Length = 3 AndAlso fields(0) = user Then account = fields
        Next
        If account Is Nothing OrElse account(1) <> password Then Return "ERR: 001"
        If account(2) <> apiId Then Return "ERR: 108"
        receiver = receiver.Trim()
        If receiver = "" OrElse Not receiver.TrimStart("+"c).All(AddressOf Char.IsDigit) Then Return "ERR: 105"
        If text.Trim() = "" Then Return "ERR: 107"
        Dim id As String = Guid.NewGuid().ToString("N")
        SyncLock Lock
            File.AppendAllText(Path.Combine(Listener.DataDir, "sms-messages.txt"), _
                String.Join(vbTab, id, DateTime.Now.ToString("s"), user, receiver, text.Replace(vbCr, " ").Replace(vbLf, " ")) & vbLf)
        End SyncLock
        Return "ID: " & id
    End Function
End Class
