Imports System.IO
Imports System.Net
Imports System.Web

''' <summary>
''' The running site (tools/peers.sh: nginx + fastcgi-mono-server4 on http://127.0.0.1/, over the SQL Server
''' stand-in). When the site has no database yet, one is made from its App_Data/hmscript.sql and named in its
''' AppConfig.Config, and the application is restarted so that it reads it.
''' </summary>
Friend Module Site
    Public Const Root As String = "http://127.0.0.1/"
    Public Const SiteDir As String = "/var/lib/pelvenia-site/www/"
    Private ReadOnly _db As New Lazy(Of String)(AddressOf Prepare)
    ''' <summary>The cookies a browser would keep (session, forms ticket) for every request.</summary>
    Public ReadOnly Cookies As New CookieContainer

    Public ReadOnly Property Db As String
        Get
            Return _db.Value
        End Get
    End Property

    Private Function Setting(ByVal doc As Xml.XmlDocument, ByVal key As String) As Xml.XmlElement
        Return CType(doc.SelectSingleNode("/appSettings/add[@key='" & key & "']"), Xml.XmlElement)
    End Function

    Private Function Prepare() As String
        Dim doc As New Xml.XmlDocument
        doc.Load(SiteDir & "AppConfig.Config")
        Dim conn As String = "Server=127.0.0.1;user id=sa;pwd=PelveNia-sa1"
        Dim name As String = Setting(doc, "DatabaseName").GetAttribute("value")
        If name <> "" Then
            conn = "Server=" & Setting(doc, "ServerName").GetAttribute("value") & ";initial catalog=" & name & _
                ";user id=" & Setting(doc, "DBUserName").GetAttribute("value") & ";pwd=" & Setting(doc, "DBPassword").GetAttribute("value")
            Try
                Using c As New SqlConnection(conn)
                    c.Open()
                    Run(c, "SELECT COUNT(*) FROM ClientConfig")
                End Using
                Return conn
            Catch ex As SqlException
            End Try
        End If
        name = "PelveNiaPages"
        Using c As New SqlConnection("Server=127.0.0.1;user id=sa;pwd=PelveNia-sa1")
            c.Open()
            Run(c, "DROP DATABASE IF EXISTS [" & name & "]")
            Run(c, "CREATE DATABASE [" & name & "]")
            c.ChangeDatabase(name)
            For Each batch As String In Regex.Split(File.ReadAllText(SiteDir & "App_Data/hmscript.sql"), "^\s*GO\s*$", RegexOptions.Multiline)
                If batch.Trim() <> "" Then Run(c, batch)
            Next
        End Using
        Setting(doc, "ServerName").SetAttribute("value", "127.0.0.1")
        Setting(doc, "DatabaseName").SetAttribute("value", name)
        Setting(doc, "DBUserName").SetAttribute("value", "sa")
        Setting(doc, "DBPassword").SetAttribute("value", "PelveNia-sa1")
        Setting(doc, "AuthenticationMode").SetAttribute("value", "1")
        doc.Save(SiteDir & "AppConfig.Config")
        File.SetLastWriteTime(SiteDir & "web.config", Now) ' the site reads its settings when it starts
        Threading.Thread.Sleep(3000)
        WaitForSite()
        Return "Server=127.0.0.1;initial catalog=" & name & ";user id=sa;pwd=PelveNia-sa1"
    End Function

    Public Sub Run(ByVal c As SqlConnection, ByVal sql As String)
        Using cmd As New SqlCommand(sql, c)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>Runs one statement on the site's database; @p0, @p1 ... take the values.</summary>
    Public Function Query(ByVal sql As String, ParamArray values As Object()) As DataTable
        Using c As New SqlConnection(Db), cmd As New SqlCommand(sql, c), a As New SqlDataAdapter(cmd)
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, values(i))
            Next
            Dim t As New DataTable
            a.Fill(t)
            Return t
        End Using
    End Function

    ''' <summary>The host's or template's stored settings of one plug-in, Parameter -> Value.</summary>
    Public Function Stored(ByVal table As String, ByVal owner As String, ByVal plugin As String) As Dictionary(Of String, String)
        Dim col As String = If(table = "ClientConfig", "HostName", "ConfigName")
        Dim d As New Dictionary(Of String, String)
        For Each r As DataRow In Query("SELECT Parameter, Value FROM " & table & " WHERE " & col & "=@p0 AND PlugName=@p1", owner, plugin).Rows
            d(CStr(r(0))) = CStr(r(1))
        Next
        Return d
    End Function

    ''' <summary>Removes what an earlier run left for these hosts and templates.</summary>
    Public Sub Forget(ParamArray names As String())
        For Each n As String In names
            Query("DELETE FROM ClientConfig WHERE HostName=@p0", n)
            Query("DELETE FROM ClientUpdate WHERE HostName=@p0", n)
            Query("DELETE FROM ConfigType WHERE ConfigName=@p0", n)
            Query("DELETE FROM ConfigGroup WHERE HostName=@p0", n)
            Query("DELETE FROM tblAction WHERE HostName=@p0", n)
        Next
    End Sub

    ''' <summary>Waits until the restarted site answers again (a request while it starts gets 502).</summary>
    Public Sub WaitForSite()
        For i As Integer = 1 To 60
            Try
                WebRequest.Create(Root & "HMLogger/Service.asmx").GetResponse().Close()
                Return
            Catch ex As WebException
                Threading.Thread.Sleep(500)
            End Try
        Next
    End Sub

    Public Function [Get](ByVal url As String) As String
        Dim ready As String = Site.Db ' the site has its database before it is asked
        Dim req As HttpWebRequest = CType(WebRequest.Create(Root & url), HttpWebRequest)
        req.CookieContainer = Cookies
        Using r As New StreamReader(req.GetResponse().GetResponseStream())
            Return r.ReadToEnd()
        End Using
    End Function
End Module

''' <summary>
''' A page's form as a browser holds it: GET fills the fields (text, hidden, ticked boxes and radios, chosen
''' options), Post sends them back with the button pressed.
''' </summary>
Friend Class PageForm
    Public ReadOnly Url As String
    Public ReadOnly Html As String
    Public ReadOnly Fields As New Dictionary(Of String, String)

    Public Sub New(ByVal url As String)
        Me.New(url, Site.Get(url))
    End Sub

    Private Sub New(ByVal url As String, ByVal html As String)
        Me.Url = url
        Me.Html = html
        For Each m As Match In Regex.Matches(html, "<input\b[^>]*>")
            Dim type As String = Attr(m.Value, "type"), name As String = Attr(m.Value, "name")
            If name Is Nothing OrElse type = "submit" OrElse type = "image" Then Continue For
            If (type = "checkbox" OrElse type = "radio") AndAlso Not m.Value.Contains("checked=") Then Continue For
            Fields(name) = If(Attr(m.Value, "value"), If(type = "checkbox", "on", ""))
        Next
        For Each m As Match In Regex.Matches(html, "<select\b[^>]*name=""([^""]+)""[^>]*>(.*?)</select>", RegexOptions.Singleline)
            Dim chosen As Match = Regex.Match(m.Groups(2).Value, "<option selected=""selected"" value=""([^""]*)""")
            If chosen.Success Then Fields(m.Groups(1).Value) = HttpUtility.HtmlDecode(chosen.Groups(1).Value)
        Next
    End Sub

    Private Shared Function Attr(ByVal tag As String, ByVal name As String) As String
        Dim m As Match = Regex.Match(tag, "\s" & name & "=""([^""]*)""", RegexOptions.IgnoreCase)
        Return If(m.Success, HttpUtility.HtmlDecode(m.Groups(1).Value), Nothing)
    End Function

    ''' <summary>The text of the element with this id (a label's span).</summary>
    Public Function Text(ByVal id As String) As String
        Return HttpUtility.HtmlDecode(Regex.Match(Html, "id=""" & id & """[^>]*>([^<]*)<").Groups(1).Value)
    End Function

    ''' <summary>Posts the form back as pressing the button (or, with eventTarget, a __doPostBack) would.</summary>
    Public Function Post(ByVal button As String, Optional ByVal eventTarget As String = "", Optional ByVal eventArgument As String = "") As PageForm
        Dim data As New List(Of String)
        Fields("__EVENTTARGET") = eventTarget
        Fields("__EVENTARGUMENT") = eventArgument
        For Each f As KeyValuePair(Of String, String) In Fields
            data.Add(HttpUtility.UrlEncode(f.Key) & "=" & HttpUtility.UrlEncode(f.Value))
        Next
        If button <> "" Then data.Add(HttpUtility.UrlEncode(button) & "=x")
        Dim req As HttpWebRequest = CType(WebRequest.Create(Site.Root & Url), HttpWebRequest)
        req.Method = "POST"
        req.CookieContainer = Site.Cookies
        req.ContentType = "application/x-www-form-urlencoded"
        Dim body As Byte() = System.Text.Encoding.UTF8.GetBytes(String.Join("&", data))
        req.GetRequestStream().Write(body, 0, body.Length)
        Using resp As HttpWebResponse = CType(req.GetResponse(), HttpWebResponse), r As New StreamReader(resp.GetResponseStream())
            Dim target As String = resp.ResponseUri.PathAndQuery.TrimStart("/"c)
            Return New PageForm(target, r.ReadToEnd())
        End Using
    End Function
End Class
