Imports System.IO
Imports System.Net

''' <summary>
''' The running site (tools/peers.sh: nginx + fastcgi-mono-server4 on http://127.0.0.1/ over the SQL Server
''' stand-in). Once per run it creates a fresh database through the site's own Config/SiteConfiguration.aspx
''' (W1: create and save), restarts the site and points this process's ApplicationConfiguration at the same database.
''' </summary>
Public Class SiteFixture
    Public Const Root As String = "http://127.0.0.1/"
    Public Const SiteDir As String = "/var/lib/pelvenia-site/www/"
    Public Const DbName As String = "PelveNiaSiteT"
    Public Const Login As String = "Server=127.0.0.1;user id=sa;pwd=PelveNia-sa1"
    Public ReadOnly CreateStatus As HttpStatusCode
    Public ReadOnly CreateLocation As String

    Public Sub New()
        Try
            Fetch(Root & "HMLogger/Service.asmx", Nothing)
        Catch ex As WebException
            Dim repo As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../.."))
            Diagnostics.Process.Start(New Diagnostics.ProcessStartInfo("bash", "tools/peers.sh start") With {.WorkingDirectory = repo, .UseShellExecute = False}).WaitForExit()
        End Try
        Run(Login, "DROP DATABASE IF EXISTS [" & DbName & "]")
        Dim cookies As New CookieContainer
        Dim url As String = Root & "Config/SiteConfiguration.aspx?Type=DBConfig"
        Dim form As New Dictionary(Of String, String)
        For Each m As Match In Regex.Matches(Fetch(url, Nothing, cookies).Body, "<input type=""hidden"" name=""([^""]+)"" id=""[^""]*"" value=""([^""]*)""")
            form(m.Groups(1).Value) = WebUtility.HtmlDecode(m.Groups(2).Value)
        Next
        Dim p As String = "ctl00$ContentPlaceHolder1$"
        form(p & "txtServerName") = "127.0.0.1"
        form(p & "txtDatabaseName") = DbName
        form(p & "cmbAuthentication") = "1"
        form(p & "txtDatabaseUserName") = "sa"
        form(p & "txtDatabasePassword") = "PelveNia-sa1"
        form(p & "btnCreateDatabase") = "Create Database"
        Dim r = Fetch(url, form, cookies)
        CreateStatus = r.Status
        CreateLocation = r.Location
        ' restart the site: from here on it runs on the settings Application_Start loads from the file
        File.SetLastWriteTime(SiteDir & "web.config", Now)
        Threading.Thread.Sleep(3000)
        WaitForSite()
        ApplicationConfiguration.ServerName = "127.0.0.1"
        ApplicationConfiguration.DatabaseName = DbName
        ApplicationConfiguration.DatabaseUserName = "sa"
        ApplicationConfiguration.DatabasePassword = "PelveNia-sa1"
        ApplicationConfiguration.AuthMode = ApplicationConfiguration.AuthenticationMode.SQLServer
    End Sub

    ''' <summary>Waits until the restarted site answers again (a request while it starts gets 502).</summary>
    Public Shared Sub WaitForSite()
        For i As Integer = 1 To 60
            Try
                WebRequest.Create(Root & "HMLogger/Service.asmx").GetResponse().Close()
                Return
            Catch ex As WebException
                Threading.Thread.Sleep(500)
            End Try
        Next
    End Sub

    Public Class Reply
        Public Status As HttpStatusCode
        Public Location As String
        Public Body As String
    End Class

    ''' <summary>GET (form Nothing) or POST a form; redirects are not followed.</summary>
    Public Shared Function Fetch(ByVal url As String, ByVal form As Dictionary(Of String, String), Optional ByVal cookies As CookieContainer = Nothing) As Reply
        Dim req As HttpWebRequest = CType(WebRequest.Create(url), HttpWebRequest)
        req.AllowAutoRedirect = False
        req.Timeout = 600000
        req.CookieContainer = If(cookies, New CookieContainer)
        If form IsNot Nothing Then
            req.Method = "POST"
            req.ContentType = "application/x-www-form-urlencoded"
            Dim body As String = String.Join("&", form.Select(Function(kv) WebUtility.UrlEncode(kv.Key) & "=" & WebUtility.UrlEncode(kv.Value)))
            Using w As New StreamWriter(req.GetRequestStream())
                w.Write(body)
            End Using
        End If
        Using resp As HttpWebResponse = CType(req.GetResponse(), HttpWebResponse), rd As New StreamReader(resp.GetResponseStream())
            Return New Reply With {.Status = resp.StatusCode, .Location = resp.Headers("Location"), .Body = rd.ReadToEnd()}
        End Using
    End Function

    Public Shared Function Query(ByVal sql As String, ParamArray values() As Object) As DataTable
        Dim t As New DataTable
        Using c As New SqlConnection(Login & ";initial catalog=" & DbName), cmd As New SqlCommand(sql, c)
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, values(i))
            Next
            c.Open()
            t.Load(cmd.ExecuteReader())
        End Using
        Return t
    End Function

    Public Shared Sub Run(ByVal conn As String, ByVal sql As String)
        Using c As New SqlConnection(conn), cmd As New SqlCommand(sql, c)
            c.Open()
            cmd.ExecuteNonQuery()
        End Using
    End Sub
End Class

<CollectionDefinition("site")>
Public Class SiteCollection
    Implements ICollectionFixture(Of SiteFixture)
End Class
