Imports System.Net
Imports System.Reflection
Imports System.Web
Imports System.Web.Configuration
Imports System.Web.Security

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The pages behind the site's login (clsBasePage), which the licence refuses here: the test signs its own forms
''' ticket with keys it gives the served site's web.config (the site ships none), as the site would after a login.
''' </summary>
Friend Module Pages
    Public Const P As String = "ctl00$ContentPlaceHolder1$"
    Private ReadOnly _ready As New Lazy(Of Boolean)(AddressOf Prepare)

    Public Function Open(ByVal url As String) As PageForm
        Dim ready As Boolean = _ready.Value
        Return New PageForm(url)
    End Function

    Private Function Prepare() As Boolean
        Dim db As String = Site.Db
        Site.Cookies.Add(New Cookie(".PELVENIAAUTH", Ticket("pages2-test"), "/", "127.0.0.1"))
        Return True
    End Function

    ''' <summary>FormsAuthentication.Encrypt as Mono's does it (MachineKeySectionUtils.EncryptSign), with the site's keys.</summary>
    Private Function Ticket(ByVal user As String) As String
        Dim doc As New Xml.XmlDocument
        doc.Load(Site.SiteDir & "web.config")
        Dim mk As Xml.XmlElement = CType(doc.SelectSingleNode("//machineKey"), Xml.XmlElement)
        If mk Is Nothing Then
            Dim rng As New System.Security.Cryptography.RNGCryptoServiceProvider
            Dim hex = Function(n As Integer) As String
                          Dim b(n - 1) As Byte
                          rng.GetBytes(b)
                          Return BitConverter.ToString(b).Replace("-", "")
                      End Function
            mk = doc.CreateElement("machineKey")
            mk.SetAttribute("validationKey", hex(64)) : mk.SetAttribute("decryptionKey", hex(32))
            mk.SetAttribute("validation", "HMACSHA256") : mk.SetAttribute("decryption", "AES")
            doc.SelectSingleNode("/configuration/system.web").AppendChild(mk)
            doc.Save(Site.SiteDir & "web.config")
            Threading.Thread.Sleep(3000) ' the site restarts with these keys
            Site.WaitForSite()
        End If
        Dim keys As New MachineKeySection
        keys.ValidationKey = mk.GetAttribute("validationKey")
        keys.DecryptionKey = mk.GetAttribute("decryptionKey")
        keys.Decryption = mk.GetAttribute("decryption")
        keys.Validation = CType([Enum].Parse(GetType(MachineKeyValidation), mk.GetAttribute("validation")), MachineKeyValidation)
        Dim t As New FormsAuthenticationTicket(user, False, 60)
        Dim bytes As Byte() = CType(GetType(FormsAuthenticationTicket).GetMethod("ToByteArray", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(t, Nothing), Byte())
        Dim utils As Type = GetType(MachineKeySection).Assembly.GetType("System.Web.Util.MachineKeySectionUtils")
        Return Convert.ToBase64String(CType(utils.GetMethod("EncryptSign").Invoke(Nothing, New Object() {keys, bytes}), Byte()))
    End Function

    ''' <summary>What the page's ajax manager sends for a tree node: tree, value, text and level.</summary>
    Public Function Ajax(ByVal page As PageForm, ByVal manager As String, ParamArray parts As String()) As PageForm
        Return page.Post("", P & manager, String.Join(vbLf, parts))
    End Function

    Public Function ClickImage(ByVal page As PageForm, ByVal name As String) As PageForm
        page.Fields(P & name & ".x") = "1"
        page.Fields(P & name & ".y") = "1"
        Return page.Post("")
    End Function

    ''' <summary>The postback target of the link with this text in the table row that shows rowText.</summary>
    Public Function RowLink(ByVal page As PageForm, ByVal rowText As String, ByVal linkText As String) As String
        For Each row As String In page.Html.Split(New String() {"<tr"}, StringSplitOptions.None)
            If rowText <> "" AndAlso Not row.Contains(">" & rowText & "<") Then Continue For
            Dim m As Match = Regex.Match(row, "__doPostBack\(&#39;([^&]+)&#39;,&#39;&#39;\)""[^>]*>" & Regex.Escape(linkText) & "<")
            If m.Success Then Return m.Groups(1).Value
        Next
        Throw New InvalidOperationException("no link " & linkText & " in a row of " & rowText)
    End Function

    ''' <summary>The name of the first input whose name ends in nameEnd in the table row that shows rowText.</summary>
    Public Function RowInput(ByVal page As PageForm, ByVal rowText As String, ByVal nameEnd As String) As String
        For Each row As String In page.Html.Split(New String() {"<tr"}, StringSplitOptions.None)
            If Not row.Contains(rowText) Then Continue For
            Dim m As Match = Regex.Match(row, "name=""([^""]*" & Regex.Escape(nameEnd) & ")""")
            If m.Success Then Return m.Groups(1).Value
        Next
        Throw New InvalidOperationException("no input " & nameEnd & " in a row of " & rowText)
    End Function

    Public Function Alert(ByVal page As PageForm) As String
        Return Regex.Match(page.Html, "alert\('([^']*)'\)").Groups(1).Value
    End Function

    ''' <summary>A check's result table as the site's MSSQL.CreateSchema makes it, for rows the test inserts.</summary>
    Public Sub CheckTable(ByVal name As String)
        Try
            Query("SELECT COUNT(*) FROM " & name)
        Catch ex As SqlException
            Query("CREATE TABLE [dbo].[" & name & "] ( [ID] [int] IDENTITY (1, 1) NOT NULL , [HostName] [nvarchar] (64) NOT NULL , [Result] [int] NOT NULL , [MessageString] [nvarchar] (255) NULL , [CheckDate] [datetime] NOT NULL , [Recovered] [bit] NOT NULL DEFAULT (0), [RecoveredDate] [datetime] NULL ) ON [PRIMARY]")
        End Try
    End Sub

    Public Function Rows(ByVal sql As String, ParamArray values As Object()) As DataRowCollection
        Return Query(sql, values).Rows
    End Function
End Module
