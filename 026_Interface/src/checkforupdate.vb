' Checks a remote service for a newer release and keeps the update checker's proxy settings in the
' registry and in XML. Check calls ParseResult. ParseResult calls GetPage, which builds a query
' from the running release, the OS product name and a hashed machine ID, and sends it through the
' optional proxy. ParseResult then cuts the XML out of the returned page. The private fields are
' the shared state: ReadParameters, ImportParameters and LoadDefaultParameters fill them, and
' GetPage, WriteParameters, Export and ConfigureProxy read them. ActualRelease must hold a numeric
' version string before Check runs, or the comparison throws.
Imports System.Xml
Public Class CheckForUpdate
    Private _Enabled As Boolean = True
    Private _ActualRelease As String = ""
    Private _ProxyAuthenticated As Boolean = False
    Private _ProxyAddress As String = ""
    Private _ProxyPort As String = ""
    Private _ProxyUser As String = ""
    Private _ProxyPassword As String = ""

    ''' <summary>
    ''' Any failure ends in the Catch and a message box, including a version string on either side
    ''' that CDec cannot read. AlwaysShowMessage only decides whether the "already updated" message
    ''' appears.
    ''' </summary>
    Public Sub Check(Optional ByVal AlwaysShowMessage As Boolean = True)
        Dim Details As String
        Dim Url As String
        Dim VersionNumber As String
        Dim LocalDecimalSeparator As String
        Try
            If ParseResult(VersionNumber, Details, Url) Then
                ' ParseResult's failure paths also set "0", but they return False and never reach
                ' this line. Here a "0" comes from the service itself, and the check ends
                ' silently.
                If VersionNumber = "0" Then
                    Exit Sub
                End If
                ' Versions are compared as single decimal numbers in the current culture. With a
                ' comma separator, "2.3" becomes "2,3" and CDec reads 2.3, so a local release
                ' equal to or above the server's counts as current.
                LocalDecimalSeparator = System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator
                If CDec(_ActualRelease.Replace(".", LocalDecimalSeparator)) >= CDec(VersionNumber.Replace(".", LocalDecimalSeparator)) Then
                    If AlwaysShowMessage Then MsgBox("Your version is already updated", MsgBoxStyle.Information, "PelveNia")
                Else
                    ' The form is shown first and then filled, and the number is appended to
                    ' whatever text the Version label already holds.
                    Dim FrmInfo As New VersionInfo
                    FrmInfo.Show()
                    FrmInfo.TextBox1.Text = Details
                    FrmInfo.LinkLabel1.Text = Url
                    FrmInfo.Version.Text = FrmInfo.Version.Text & VersionNumber
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "PelveNia")
        End Try
    End Sub

    ''' <summary>
    ''' Prefills the proxy dialog with the current fields and shows it modally; nothing in this
    ''' method copies the dialog's values back into the fields.
    ''' </summary>
    Public Sub ConfigureProxy()
        Dim ProxyCfg As New ProxyCfg
        ProxyCfg.Address.Text = _ProxyAddress
        ProxyCfg.Port.Text = _ProxyPort
        ProxyCfg.Username.Text = _ProxyUser
        ProxyCfg.Password.Text = _ProxyPassword
        ProxyCfg.CheckBox1.Checked = _ProxyAuthenticated
        ProxyCfg.ShowDialog()
    End Sub

    ''' <summary>
    ''' Resets every field to its initializer value: checking enabled, no release and no proxy.
    ''' </summary>
    Public Sub LoadDefaultParameters()
        _Enabled = True
        _ActualRelease = ""
        _ProxyAuthenticated = False
        _ProxyAddress = ""
        _ProxyPort = ""
        _ProxyUser = ""
        _ProxyPassword = ""
    End Sub

    ''' <summary>
    ''' Reads all six keys even after a failure, and returns False if any read failed. The two
    ''' Booleans travel as text: TextValue is seeded with the current value ("True" or "False"), so
    ''' if ReadValue leaves it untouched, CBool restores that value.
    ''' </summary>
    Public Function ReadParameters() As Boolean

        ReadParameters = True

        Dim ProxyKEY As String = "HKLM\SOFTWARE\PelveNia\CheckForUpdate\Enabled"
        Dim TextValue As String = _Enabled
        If Not ReadValue(ProxyKEY, TextValue) Then ReadParameters = False
        _Enabled = CBool(TextValue)

        ProxyKEY = "HKLM\SOFTWARE\PelveNia\CheckForUpdate\ProxyAuthenticated"
        TextValue = _ProxyAuthenticated
        If Not ReadValue(ProxyKEY, TextValue) Then ReadParameters = False
        _ProxyAuthenticated = CBool(TextValue)
        If Not ReadValue("HKLM\SOFTWARE\PelveNia\CheckForUpdate\ProxyAddress", _ProxyAddress) Then ReadParameters = False
        If Not ReadValue("HKLM\SOFTWARE\PelveNia\CheckForUpdate\ProxyPort", _ProxyPort) Then ReadParameters = False
        If Not ReadValue("HKLM\SOFTWARE\PelveNia\CheckForUpdate\ProxyUser", _ProxyUser) Then ReadParameters = False
        If Not ReadValue("HKLM\SOFTWARE\PelveNia\CheckForUpdate\ProxyPassword", _ProxyPassword) Then ReadParameters = False

    End Function

    ''' <summary>
    ''' Stops at the first failed write and returns False, so the keys after it keep their earlier
    ''' registry values.
    ''' </summary>
    Public Function WriteParameters() As Boolean

        If Not WriteStringValue("HKLM\SOFTWARE\PelveNia\CheckForUpdate\Enabled", _Enabled) Then Return False
        If Not WriteStringValue("HKLM\SOFTWARE\PelveNia\CheckForUpdate\ProxyAddress", _ProxyAddress) Then Return False
        If Not WriteStringValue("HKLM\SOFTWARE\PelveNia\CheckForUpdate\ProxyPort", _ProxyPort) Then Return False
        If Not WriteStringValue("HKLM\SOFTWARE\PelveNia\CheckForUpdate\ProxyUser", _ProxyUser) Then Return False
        If Not WriteStringValue("HKLM\SOFTWARE\PelveNia\CheckForUpdate\ProxyPassword", _ProxyPassword) Then Return False
        If Not WriteStringValue("HKLM\SOFTWARE\PelveNia\CheckForUpdate\ProxyAuthenticated", _ProxyAuthenticated) Then Return False
        Return True
    End Function

#Region "Properties"
    Public Property Enabled() As Boolean
        Get
            Enabled = _Enabled
        End Get
        Set(ByVal Value As Boolean)
            _Enabled = Value
        End Set
    End Property

    Public Property ActualRelease() As String
        Get
            ActualRelease = _ActualRelease
        End Get
        Set(ByVal Value As String)
            _ActualRelease = Value
        End Set
    End Property

    Public ReadOnly Property ProxyAuthenticated() As Boolean
        Get
            ProxyAuthenticated = _ProxyAuthenticated
        End Get
    End Property

    Public ReadOnly Property ProxyAddress() As String
        Get
            ProxyAddress = _ProxyAddress
        End Get
    End Property

    Public ReadOnly Property ProxyPort() As String
        Get
            ProxyPort = _ProxyPort
        End Get
    End Property

    Public ReadOnly Property ProxyUser() As String
        Get
            ProxyUser = _ProxyUser
        End Get
    End Property

    Public ReadOnly Property ProxyPassword() As String
        Get
            ProxyPassword = _ProxyPassword
        End Get
    End Property
#End Region

#Region "XML export/import"
    ''' <summary>
    ''' With Simulate True, only validates the file and leaves the fields and registry alone. A
    ''' real, valid import also persists the values through WriteParameters, whose result is
    ''' ignored, so the return value reflects the file check only.
    ''' </summary>
    Public Function ImportParameters(ByVal FileName As String, Optional ByVal Simulate As Boolean = False) As Boolean
        Dim Ret As Boolean = Import(FileName, Simulate)
        If Not Simulate And Ret Then
            WriteParameters()
        End If
        ImportParameters = Ret
    End Function
    Public Function ExportParameters() As XmlElement
        Return Export()
    End Function

#End Region

#Region "Private functions"
    ''' <summary>
    ''' Returns the page text, or the literal "Connection failed" on any error; ParseResult tests
    ''' for that exact string. The proxy is used only when both address and port are non-blank. A
    ''' port that is not a whole number makes CInt throw and lands in the same failure path.
    ''' Credentials are attached only when ProxyAuthenticated is set.
    ''' </summary>
    Private Function GetPage() As String
        Dim sr As System.IO.StreamReader
        Dim wr As System.Net.WebRequest
        Dim wp As System.Net.WebResponse
        Dim Proxy As System.Net.WebProxy
        Dim NetworkCred As System.Net.NetworkCredential
        Dim url As String
        Try
            url = "http://updates.example/cgi-bin/lastrelease.cgi?version=" & Main.Release & "&OS=" & GetOSVersion() & "&ID=" & GetUniqueID()
            wr = System.Net.WebRequest.Create(url)
            If Trim(_ProxyAddress) <> "" And Trim(_ProxyPort) <> "" Then
                Proxy = New System.Net.WebProxy(_ProxyAddress, CInt(_ProxyPort))
                wr.Proxy = Proxy
                If _ProxyAuthenticated Then
                    NetworkCred = New System.Net.NetworkCredential(_ProxyUser, _ProxyPassword)
                    wr.Proxy.Credentials = NetworkCred
                End If
            End If
            wp = wr.GetResponse
            sr = New System.IO.StreamReader(wp.GetResponseStream, System.Text.Encoding.UTF8)
            GetPage = sr.ReadToEnd()
        Catch ex As Exception
            MsgBox("Failed to retrieve new version information, check your network connection...", MsgBoxStyle.Information, "PelveNia")
            Logging.TextFileLogging(ex.ToString() & vbCrLf & "URL: " & url)
            GetPage = "Connection failed"
        End Try
    End Function

    ''' <summary>
    ''' Joins the Windows install date and active computer name, hashes their ASCII bytes with SHA-1
    ''' and Base64-encodes the 20 hash bytes into 28 characters. The identifier is stable per
    ''' machine and its raw values never appear in the query.
    ''' </summary>
    Private Function GetUniqueID() As String
        Dim RecordString, ComputerName, InstallDate As String
        Dim ID As String
        Dim rs As XmlNodeList
        InstallDate = ""
        ComputerName = ""
        ID = ""
        ' Create a new SHA1 object.
        Dim shaM As New System.Security.Cryptography.SHA1Managed

        ReadValue("HKLM\SOFTWARE\Microsoft\Windows NT\CurrentVersion\InstallDate", InstallDate)
        ReadValue("HKLM\SYSTEM\CurrentControlSet\Control\ComputerName\ActiveComputerName\ComputerName", ComputerName)
        ID = InstallDate & ComputerName
        ID = Convert.ToBase64String(shaM.ComputeHash(System.Text.Encoding.ASCII.GetBytes(ID)))

        GetUniqueID = ID
    End Function

    ''' <summary>
    ''' Starts from "N/A" and lets ReadValue overwrite the result with the Windows product name; if
    ''' the read leaves it unchanged, "N/A" is sent.
    ''' </summary>
    Private Function GetOSVersion() As String
        GetOSVersion = "N/A"
        ReadValue("HKLM\SOFTWARE\Microsoft\Windows NT\CurrentVersion\ProductName", GetOSVersion)
    End Function

    ''' <summary>
    ''' Returns True with all three outputs set, or False with VersionNumber "0". After a failed
    ''' connection no message is shown here, because GetPage already told the user; parse errors are
    ''' reported here.
    ''' </summary>
    Private Function ParseResult(ByRef VersionNumber As String, ByRef Details As String, ByRef URL As String) As Boolean
        Dim Doc As New XmlDocument
        Dim ScriptResult As String
        Dim rs As XmlNode
        Try
            ScriptResult = GetPage()
            If ScriptResult = "Connection failed" Then
                VersionNumber = "0"
                ParseResult = False
                Exit Function
            End If
            ' Drops everything before "<?xml". With a 100-character page and the declaration at
            ' position 21, Right keeps 100 - 21 + 1 = 80 characters, starting at the declaration.
            ' If the declaration is absent, InStr gives 0 and the whole page is kept.
            ScriptResult = Right(ScriptResult, Len(ScriptResult) - (InStr(ScriptResult, "<?xml")) + 1)
            ' Cuts off the closing HTML tags. If they are missing, InStr gives 0 and Left gets -1,
            ' which throws into the Catch.
            ScriptResult = Left(ScriptResult, InStr(ScriptResult, "</BODY></HTML>") - 1)
            Doc.LoadXml(ScriptResult)
            ' A missing element makes SelectSingleNode return Nothing, and reading its InnerText
            ' then throws into the Catch.
            rs = Doc.SelectSingleNode("//ReleaseVersion")
            VersionNumber = rs.InnerText
            rs = Doc.SelectSingleNode("//Details")
            ' The service marks line breaks in the details text with "^".
            Details = rs.InnerText.Replace("^", vbCrLf)
            rs = Doc.SelectSingleNode("//URL")
            URL = rs.InnerText
            ParseResult = True
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "PelveNia")
            VersionNumber = "0"
            ParseResult = False
        End Try
    End Function

    ''' <summary>
    ''' Checks that all six settings are present before assigning any, using the "**Error**" marker
    ''' SearchParameter returns for a missing element. On an exception (an unreadable file, or text
    ''' CBool rejects) the error is shown and the function returns its default, False.
    ''' </summary>
    Private Function Import(ByVal FileName As String, Optional ByVal Simulate As Boolean = False) As Boolean
        Try
            Dim doc As New XmlDocument
            doc.Load(FileName)
            Dim InvalidParameter As Boolean = False
            Dim ValueToTest As String
            ValueToTest = XMLFunction.SearchParameter(doc, "CheckForUpdate/Enabled")
            If ValueToTest = "**Error**" Then InvalidParameter = True
            ValueToTest = XMLFunction.SearchParameter(doc, "CheckForUpdate/ProxyAuthenticated")
            If ValueToTest = "**Error**" Then InvalidParameter = True
            ValueToTest = XMLFunction.SearchParameter(doc, "CheckForUpdate/ProxyAddress")
            If ValueToTest = "**Error**" Then InvalidParameter = True
            ValueToTest = XMLFunction.SearchParameter(doc, "CheckForUpdate/ProxyPort")
            If ValueToTest = "**Error**" Then InvalidParameter = True
            ValueToTest = XMLFunction.SearchParameter(doc, "CheckForUpdate/ProxyUser")
            If ValueToTest = "**Error**" Then InvalidParameter = True
            ValueToTest = XMLFunction.SearchParameter(doc, "CheckForUpdate/ProxyPassword")
            If ValueToTest = "**Error**" Then InvalidParameter = True
            If Not Simulate And Not InvalidParameter Then
                ' Each value is searched a second time rather than kept from the checks above. The
                ' Booleans must be text CBool accepts, such as "True" or "False".
                _Enabled = CBool(XMLFunction.SearchParameter(doc, "CheckForUpdate/Enabled"))
                _ProxyAuthenticated = CBool(XMLFunction.SearchParameter(doc, "CheckForUpdate/ProxyAuthenticated"))
                _ProxyAddress = XMLFunction.SearchParameter(doc, "CheckForUpdate/ProxyAddress")
                _ProxyPort = XMLFunction.SearchParameter(doc, "CheckForUpdate/ProxyPort")
                _ProxyUser = XMLFunction.SearchParameter(doc, "CheckForUpdate/ProxyUser")
                _ProxyPassword = XMLFunction.SearchParameter(doc, "CheckForUpdate/ProxyPassword")
            End If
            Return Not InvalidParameter
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Builds the element in a new XmlDocument of its own, so a caller must use ImportNode before
    ''' appending it to another document. Booleans become "True"/"False" text through
    ''' CreateAppendElement's string parameter, matching what Import reads back with CBool. On error
    ''' the exception is shown and Nothing is returned.
    ''' </summary>
    Private Function Export() As System.Xml.XmlElement
        Dim CheckForUpdateElement As System.Xml.XmlElement
        Try
            Dim doc As New XmlDocument
            CheckForUpdateElement = doc.CreateElement("CheckForUpdate")

            XMLFunction.CreateAppendElement(CheckForUpdateElement, "Enabled", _Enabled)
            XMLFunction.CreateAppendElement(CheckForUpdateElement, "ProxyAuthenticated", _ProxyAuthenticated)
            XMLFunction.CreateAppendElement(CheckForUpdateElement, "ProxyAddress", _ProxyAddress)
            XMLFunction.CreateAppendElement(CheckForUpdateElement, "ProxyPort", _ProxyPort)
            XMLFunction.CreateAppendElement(CheckForUpdateElement, "ProxyUser", _ProxyUser)
            XMLFunction.CreateAppendElement(CheckForUpdateElement, "ProxyPassword", _ProxyPassword)

            Return CheckForUpdateElement
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Function
#End Region
End Class
