' Stand-in for the vendor's and third parties' web hosts: one HTTP listener on 127.0.0.1 (port 3128, or the first
' argument) that the code reaches as its HTTP proxy (its own proxy settings). A request goes by its path, whatever
' host it names: /WebService/WebService.asmx (licence service), /http/sendmsg (SMS gateway),
' /cgi-bin/lastrelease.cgi (update server). "OutsideServices.exe net ARGS" is the `net` command (NetSend.vb).
' Records are kept in /var/lib/pelvenia-outside.
Imports System.Net
Imports System.Net.Sockets
Imports System.Collections.Specialized

Public Class Listener
    Public Const DataDir As String = "/var/lib/pelvenia-outside"

    Public Shared Function Main(ByVal args() As String) As Integer
        Directory.CreateDirectory(DataDir)
        If args.Length > 0 AndAlso args(0) = "net" Then Return NetSend.Run(args.Skip(1).ToArray())
        Dim server As New TcpListener(IPAddress.Loopback, If(args.Length > 0, CInt(args(0)), 3128))
        server.Start()
        Do
            Dim client As TcpClient = server.AcceptTcpClient()
            Threading.ThreadPool.QueueUserWorkItem(Sub() Serve(client))
        Loop
    End Function

    Private Shared Sub Serve(ByVal client As TcpClient)
        Try
            Using client
                Dim stream As NetworkStream = client.GetStream()
                Dim head As New StringBuilder
                Do Until head.ToString().EndsWith(vbCrLf & vbCrLf)
                    Dim b As Integer = stream.ReadByte()
                    If b < 0 Then Exit Sub
                    head.Append(ChrW(b))
                Loop
                Dim lines() As String = head.ToString().Split(New String() {vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
                Dim requestLine() As String = lines(0).Split(" "c)
                Dim headers As New NameValueCollection
                For Each line As String In lines.Skip(1)
                    Dim colon As Integer = line.IndexOf(":"c)
                    If colon > 0 Then headers(line.Substring(0, colon).Trim()) = line.Substring(colon + 1).Trim()
                Next
                If String.Equals(headers("Expect"), "100-continue", StringComparison.OrdinalIgnoreCase) Then
                    stream.Write(Encoding.ASCII.GetBytes("HTTP/1.1 100 Continue" & vbCrLf & vbCrLf), 0, 25)
                End If
                Dim body(CInt(If(headers("Content-Length"), "0")) - 1) As Byte
                Dim got As Integer = 0
                Do While got < body.Length
                    Dim n As Integer = stream.Read(body, got, body.Length - got)
                    If n = 0 Then Exit Do
                    got += n
                Loop
                Dim target As String = requestLine(1)
                Dim uri As New Uri(If(target.StartsWith("/"), "http://" & If(headers("Host"), "localhost") & target, target))
                Dim query As NameValueCollection = Web.HttpUtility.ParseQueryString(uri.Query)
                Dim status As Integer = 200, contentType As String = "text/plain", reply As String
                Select Case uri.AbsolutePath.ToLowerInvariant()
                    Case "/webservice/webservice.asmx"
                        reply = LicenceService.Answer(headers("SOAPAction"), status)
                        contentType = "text/xml; charset=utf-8"
                    Case "/http/sendmsg"
                        reply = SmsGateway.Answer(query)
                    Case "/cgi-bin/lastrelease.cgi"
                        reply = UpdateServer.Answer(status)
                        contentType = "text/html"
                    Case Else
                        status = 404
                        reply = "Not found: " & uri.AbsolutePath
                End Select
                Console.WriteLine("{0:s} {1} {2} -> {3}", DateTime.Now, requestLine(0), uri.GetLeftPart(UriPartial.Path), status)
                Dim content() As Byte = Encoding.UTF8.GetBytes(reply)
                Dim answer As String = "HTTP/1.0 " & status & If(status = 200, " OK", If(status = 404, " Not Found", " Internal Server Error")) & vbCrLf & _
                    "Content-Type: " & contentType & vbCrLf & "Content-Length: " & content.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf
                stream.Write(Encoding.ASCII.GetBytes(answer), 0, answer.Length)
                stream.Write(content, 0, content.Length)
            End Using
        Catch ex As Exception
            Console.WriteLine(ex.Message)
        End Try
    End Sub
End Class
