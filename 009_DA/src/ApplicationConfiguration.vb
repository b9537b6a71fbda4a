' Holds the web application's settings in shared fields that are loaded from, and written back to,
' an XML file under the application root. The file's name comes from the AppConfig entry of the
' standard appSettings. OnApplicationStart must run first: it loads the file and passes it to
' LoadSettings, which fills most fields through ReadSetting, so until then the properties return
' type defaults or the field initializers. Pages change values through the shared properties and
' then call SaveSettings, which reloads the file, overwrites each existing value through
' SaveSetting and writes it back with SaveConfig. Neither path throws; failures are caught and
' their text is kept in ErrorMessage.
Imports Microsoft.VisualBasic
Imports System.Configuration
Imports System.Web
Imports System.Xml

Public Class ApplicationConfiguration

    Private Shared _CompanyName As String

    Private Shared _CompanyLogo As String

    ''' <summary>
    ''' Loaded from the PageSize key, or 20 when the key is missing; because it is a Short, a stored
    ''' value above 32767 makes the conversion in LoadSettings throw.
    ''' </summary>
    Private Shared _PageSize As Short

    ''' <summary>
    ''' Loaded from HomePagePageSize, or 10 when missing.
    ''' </summary>
    Private Shared _PageSizeHomePage As Short

    ''' <summary>
    ''' This field and the seven layout fields below are read as numbers and cast to DesignTemplate;
    ''' 0, the default, is Graph (shared by Chart) and 1 is Grid.
    ''' </summary>
    Private Shared _HomepageDesignTemplate As DesignTemplate

    Private Shared _Homepage_Notification_Layout As DesignTemplate

    Private Shared _Homepage_Services_Layout As DesignTemplate

    Private Shared _Homepage_Statistics_Layout As DesignTemplate

    Private Shared _Homepage_Processes_Layout As DesignTemplate

    Private Shared _Homepage_Software_Layout As DesignTemplate

    Private Shared _Homepage_Hardware_Layout As DesignTemplate

    Private Shared _Homepage_Plugins_Layout As DesignTemplate

    ''' <summary>
    ''' Holds the text of the last caught exception from loading or saving; it keeps that text until
    ''' a later failure overwrites it, so callers check it after start-up or after SaveSettings
    ''' returns False.
    ''' </summary>
    Private Shared _ErrorMessage As String

    Private Shared _ServerName As String

    Private Shared _DatabaseName As String

    Private Shared _DBUserName As String

    Private Shared _DBPassword As String

    ''' <summary>
    ''' Becomes 1, SQLServer, when the AuthenticationMode key is missing.
    ''' </summary>
    Private Shared _AuthMode As AuthenticationMode

    ''' <summary>
    ''' Comes from the ConfigFilePath entry of the standard appSettings rather than the XML file, so
    ''' SaveSettings never writes it and the property has no setter.
    ''' </summary>
    Private Shared _ConfigFilePath As String

    ''' <summary>
    ''' Initialized to LastMonth, then overwritten by LoadSettings, whose default of 0 is also
    ''' LastMonth.
    ''' </summary>
    Private Shared _LastRecords As ShowRecords = ShowRecords.LastMonth

    ''' <summary>
    ''' LoadSettings and SaveSettings touch neither this field, the client count nor the expiry
    ''' date, so all three keep their initial values (Trial, 0 and the DateTime default) until a
    ''' setter changes them.
    ''' </summary>
    Private Shared m_LiceanceType As Liceance = Liceance.Trial

    Private Shared m_NoofClientAllowed As Integer = 0

    Private Shared m_ExpiredDate As DateTime

    ''' <summary>
    ''' Registration details, kept apart from the display CompanyName above and stored under the
    ''' RegCompanyName, EMail, Key1 and Key2 keys.
    ''' </summary>
    Private Shared m_CompanyName As String
    Private Shared m_Email As String
    Private Shared m_Key1 As String
    Private Shared m_Key2 As String
    ''' <summary>
    ''' Filled from clsUniqueNo.UniqueNo on each load instead of from the file, and not written by
    ''' SaveSettings.
    ''' </summary>
    Private Shared m_UniqueNo As String

    ''' <summary>
    ''' Proxy values are loaded and saved as plain text; the port stays a string, so no numeric
    ''' check happens here.
    ''' </summary>
    Private Shared m_ProxyServer As String
    Private Shared m_ProxyPort As String
    ''' <summary>
    ''' Read from the ProxyAuthenticated key through Convert.ToBoolean and saved back as True or
    ''' False.
    ''' </summary>
    Private Shared m_ProxyAuthenticated As Boolean
    Private Shared m_ProxyUserName As String
    Private Shared m_ProxyPassword As String

#Region " General Settings"

    Public Shared Property CompanyName() As String
        Get
            Return _CompanyName
        End Get
        Set(ByVal Value As String)
            _CompanyName = Value
        End Set
    End Property

    Public Shared Property CompanyLogo() As String
        Get
            Return _CompanyLogo
        End Get
        Set(ByVal Value As String)
            _CompanyLogo = Value
        End Set
    End Property

    Public Shared Property PageSize() As Short
        Get
            Return _PageSize
        End Get
        Set(ByVal Value As Short)
            _PageSize = Value
        End Set
    End Property

    Public Shared Property LastRecords() As ShowRecords
        Get
            Return _LastRecords
        End Get
        Set(ByVal Value As ShowRecords)
            _LastRecords = Value
        End Set
    End Property

    Public Shared Property HomepagePageSize() As Short
        Get
            Return _PageSizeHomePage
        End Get
        Set(ByVal Value As Short)
            _PageSizeHomePage = Value
        End Set
    End Property

#End Region

#Region " Homepage Summarizer "

    Public Shared Property HomepageDesignTemplate() As DesignTemplate
        Get
            Return _HomepageDesignTemplate
        End Get
        Set(ByVal Value As DesignTemplate)
            _HomepageDesignTemplate = Value
        End Set
    End Property

    Public Shared Property HomepageNotificationLayout() As DesignTemplate
        Get
            Return _Homepage_Notification_Layout
        End Get
        Set(ByVal Value As DesignTemplate)
            _Homepage_Notification_Layout = Value
        End Set
    End Property

    Public Shared Property HomepageServicesLayout() As DesignTemplate
        Get
            Return _Homepage_Services_Layout
        End Get
        Set(ByVal Value As DesignTemplate)
            _Homepage_Services_Layout = Value
        End Set
    End Property

    Public Shared Property HomepageStatisticsLayout() As DesignTemplate
        Get
            Return _Homepage_Statistics_Layout
        End Get
        Set(ByVal Value As DesignTemplate)
            _Homepage_Statistics_Layout = Value
        End Set
    End Property

    Public Shared Property HomepageProcessesLayout() As DesignTemplate
        Get
            Return _Homepage_Processes_Layout
        End Get
        Set(ByVal Value As DesignTemplate)
            _Homepage_Processes_Layout = Value
        End Set
    End Property

    Public Shared Property HomepageSoftwareLayout() As DesignTemplate
        Get
            Return _Homepage_Software_Layout
        End Get
        Set(ByVal Value As DesignTemplate)
            _Homepage_Software_Layout = Value
        End Set
    End Property

    Public Shared Property HomepageHardwareLayout() As DesignTemplate
        Get
            Return _Homepage_Hardware_Layout
        End Get
        Set(ByVal Value As DesignTemplate)
            _Homepage_Hardware_Layout = Value
        End Set
    End Property

    Public Shared Property HomepagePluginsLayout() As DesignTemplate
        Get
            Return _Homepage_Plugins_Layout
        End Get
        Set(ByVal Value As DesignTemplate)
            _Homepage_Plugins_Layout = Value
        End Set
    End Property

#End Region

#Region " DB Config "

    Public Shared Property ServerName() As String
        Get
            Return _ServerName
        End Get
        Set(ByVal Value As String)
            _ServerName = Value
        End Set
    End Property

    Public Shared Property DatabaseName() As String
        Get
            Return _DatabaseName
        End Get
        Set(ByVal Value As String)
            _DatabaseName = Value
        End Set
    End Property

    Public Shared Property DatabaseUserName() As String
        Get
            Return _DBUserName
        End Get
        Set(ByVal Value As String)
            _DBUserName = Value
        End Set
    End Property

    Public Shared Property DatabasePassword() As String
        Get
            Return _DBPassword
        End Get
        Set(ByVal Value As String)
            _DBPassword = Value
        End Set
    End Property

    Public Shared Property AuthMode() As AuthenticationMode
        Get
            Return _AuthMode
        End Get
        Set(ByVal Value As AuthenticationMode)
            _AuthMode = Value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Read-only; its only value is the one assigned in LoadSettings.
    ''' </summary>
    Public Shared ReadOnly Property ClientConfigPath() As String
        Get
            Return _ConfigFilePath
        End Get
    End Property

    Public Shared Property LiceanceType() As Liceance
        Get
            Return m_LiceanceType
        End Get
        Set(ByVal value As Liceance)
            m_LiceanceType = value
        End Set
    End Property

    Public Shared Property NoOfAllowedClient() As Integer
        Get
            Return m_NoofClientAllowed
        End Get
        Set(ByVal value As Integer)
            m_NoofClientAllowed = value
        End Set
    End Property

    Public Shared Property ExpiredDate() As DateTime
        Get
            Return m_ExpiredDate
        End Get
        Set(ByVal value As DateTime)
            m_ExpiredDate = value
        End Set
    End Property

    Public Shared Property RegCompanyName() As String
        Get
            Return m_CompanyName
        End Get
        Set(ByVal Value As String)
            m_CompanyName = Value
        End Set
    End Property

    Public Shared Property Email() As String
        Get
            Return m_Email
        End Get
        Set(ByVal Value As String)
            m_Email = Value
        End Set
    End Property

    Public Shared Property Key1() As String
        Get
            Return m_Key1
        End Get
        Set(ByVal Value As String)
            m_Key1 = Value
        End Set
    End Property

    Public Shared Property Key2() As String
        Get
            Return m_Key2
        End Get
        Set(ByVal Value As String)
            m_Key2 = Value
        End Set
    End Property

    Public Shared Property UniqueNo() As String
        Get
            Return m_UniqueNo
        End Get
        Set(ByVal value As String)
            m_UniqueNo = value
        End Set
    End Property

    Public Shared ReadOnly Property ErrorMessage() As String
        Get
            Return _ErrorMessage
        End Get
    End Property

    Public Shared Property ProxyServer() As String
        Get
            Return m_ProxyServer
        End Get
        Set(ByVal value As String)
            m_ProxyServer = value
        End Set
    End Property

    Public Shared Property ProxyPort() As String
        Get
            Return m_ProxyPort
        End Get
        Set(ByVal value As String)
            m_ProxyPort = value
        End Set
    End Property

    Public Shared Property ProxyAuthenticated() As Boolean
        Get
            Return m_ProxyAuthenticated
        End Get
        Set(ByVal value As Boolean)
            m_ProxyAuthenticated = value
        End Set
    End Property

    Public Shared Property ProxyUserName() As String
        Get
            Return m_ProxyUserName
        End Get
        Set(ByVal value As String)
            m_ProxyUserName = value
        End Set
    End Property

    Public Shared Property ProxyPassword() As String
        Get
            Return m_ProxyPassword
        End Get
        Set(ByVal value As String)
            m_ProxyPassword = value
        End Set
    End Property

    ''' <summary>
    ''' Loads the settings file and applies it. Any failure, such as a missing AppConfig entry, an
    ''' unreadable file or a value that does not convert, is caught and its message stored in
    ''' ErrorMessage. Fields assigned before the failure keep their new values and later ones stay
    ''' untouched.
    ''' </summary>
    Public Shared Sub OnApplicationStart()
        Try
            Dim xAppSettingDoc As New Xml.XmlDocument
            ' HttpRuntime.AppDomainAppPath is the physical application root, so the AppConfig
            ' entry is taken relative to it; Path.Combine returns the entry unchanged when it is
            ' an absolute path.
            Dim sPath As String = HttpRuntime.AppDomainAppPath
            Dim sPathAndFilename As String = System.IO.Path.Combine(sPath, System.Configuration.ConfigurationManager.AppSettings("AppConfig"))
            xAppSettingDoc.Load(sPathAndFilename)
            LoadSettings(xAppSettingDoc)
            xAppSettingDoc = Nothing

        Catch ex As Exception
            _ErrorMessage = ex.Message
        End Try

    End Sub

    ''' <summary>
    ''' Assigns fields in the order shown and catches nothing, so the first failing conversion stops
    ''' it and OnApplicationStart records the error.
    ''' </summary>
    Private Shared Sub LoadSettings(ByVal xAppSettingDoc As XmlDocument)

#Region " General Settings"
        _CompanyName = ReadSetting(xAppSettingDoc, "CompanyName", "")
        _CompanyLogo = ReadSetting(xAppSettingDoc, "CompanyLogo", "")
        ' A numeric default passes through ReadSetting's String parameter as text, so a missing
        ' key returns "20" and CType turns it back into 20; non-numeric text in the file makes
        ' CType throw.
        _PageSize = CType(ReadSetting(xAppSettingDoc, "PageSize", 20), Short)
        _PageSizeHomePage = CType(ReadSetting(xAppSettingDoc, "HomePagePageSize", 10), Short)
        ' Any number converts without a check, so a stored 7 yields a ShowRecords value outside
        ' the named 0 to 3.
        _LastRecords = CType(ReadSetting(xAppSettingDoc, "ShowRecords", 0), ShowRecords)
#End Region

        ' Homepage(Dashboard)
        _HomepageDesignTemplate = CType(ReadSetting(xAppSettingDoc, "HomePageDesignTemplate", 0), DesignTemplate)
        _Homepage_Notification_Layout = CType(ReadSetting(xAppSettingDoc, "Homepage_Notification", 0), DesignTemplate)
        _Homepage_Services_Layout = CType(ReadSetting(xAppSettingDoc, "Homepage_Services", 0), DesignTemplate)
        _Homepage_Statistics_Layout = CType(ReadSetting(xAppSettingDoc, "Homepage_Statistics", 0), DesignTemplate)
        _Homepage_Processes_Layout = CType(ReadSetting(xAppSettingDoc, "Homepage_Processes", 0), DesignTemplate)
        _Homepage_Software_Layout = CType(ReadSetting(xAppSettingDoc, "Homepage_Software", 0), DesignTemplate)
        _Homepage_Hardware_Layout = CType(ReadSetting(xAppSettingDoc, "Homepage_Hardware", 0), DesignTemplate)
        _Homepage_Plugins_Layout = CType(ReadSetting(xAppSettingDoc, "Homepage_Plugins", 0), DesignTemplate)
#Region "Database Connection"

        _ServerName = ReadSetting(xAppSettingDoc, "ServerName", "")
        _DatabaseName = ReadSetting(xAppSettingDoc, "DatabaseName", "")
        _DBUserName = ReadSetting(xAppSettingDoc, "DBUserName", "")
        _DBPassword = ReadSetting(xAppSettingDoc, "DBPassword", "")
        ' The default 1 maps to SQLServer; a stored 0 would mean Windows.
        _AuthMode = CType(ReadSetting(xAppSettingDoc, "AuthenticationMode", 1), AuthenticationMode)

#End Region

        m_CompanyName = ReadSetting(xAppSettingDoc, "RegCompanyName", "")

        m_Email = ReadSetting(xAppSettingDoc, "EMail", "")
        m_Key1 = ReadSetting(xAppSettingDoc, "Key1", "")
        m_Key2 = ReadSetting(xAppSettingDoc, "Key2", "")
        m_UniqueNo = clsUniqueNo.UniqueNo()

        _ConfigFilePath = ConfigurationManager.AppSettings("ConfigFilePath")

        m_ProxyServer = ReadSetting(xAppSettingDoc, "ProxyServer", "")
        m_ProxyPort = ReadSetting(xAppSettingDoc, "ProxyPort", "")
        ' The "False" default applies only when the element or its value attribute is missing. An
        ' existing empty value returns "" and takes the Else branch. Any text other than True or
        ' False (in any letter case) makes Convert.ToBoolean throw.
        Dim sProxyAuthenticated As String = ReadSetting(xAppSettingDoc, "ProxyAuthenticated", "False")
        If sProxyAuthenticated <> "" Then
            m_ProxyAuthenticated = Convert.ToBoolean(sProxyAuthenticated)
        Else
            m_ProxyAuthenticated = False
        End If
        m_ProxyUserName = ReadSetting(xAppSettingDoc, "ProxyUserName", "")
        m_ProxyPassword = ReadSetting(xAppSettingDoc, "ProxyPassword", "")

    End Sub

    ''' <summary>
    ''' Looks up an add element under the root appSettings element by its key attribute and returns
    ''' the text of its value attribute; the default is returned when either the element or the
    ''' attribute is missing. If a key appears twice, the first element wins. The key is placed
    ''' inside single quotes in the XPath, so it must not contain an apostrophe; every key passed in
    ''' this class is a fixed name without one.
    ''' </summary>
    Private Shared Function ReadSetting(ByVal xDoc As XmlDocument, ByVal Key As String, ByVal DefaultValue As String) As String

        Dim xNode As Xml.XmlNode
        Dim xAttr As Xml.XmlNode
        xNode = xDoc.SelectSingleNode("appSettings/add[@key = '" & Key & "']")
        If xNode Is Nothing Then
            Return DefaultValue
        End If
        xAttr = xNode.Attributes.GetNamedItem("value")

        If Not xAttr Is Nothing Then
            Return xAttr.InnerXml.ToString
        End If

        Return DefaultValue

    End Function

    ''' <summary>
    ''' Writes the current shared values back to the same file and returns True on success, or False
    ''' with the reason in ErrorMessage. The file is reloaded rather than rebuilt, so elements and
    ''' keys this class does not handle stay as they are.
    ''' </summary>
    Public Shared Function SaveSettings() As Boolean

        Dim retVal As Boolean = True

        Try

            Dim xAppSettingDoc As New Xml.XmlDocument
            Dim sPath As String = HttpRuntime.AppDomainAppPath
            Dim sPathAndFilename As String = System.IO.Path.Combine(sPath, System.Configuration.ConfigurationManager.AppSettings("AppConfig"))
            ' Every key written below must already exist in the file: SaveSetting only updates
            ' existing elements, and a missing one throws before SaveConfig runs, so the file is
            ' left unchanged and False is returned.
            xAppSettingDoc.Load(sPathAndFilename)

#Region "General settings"
            SaveSetting(xAppSettingDoc, "CompanyName", _CompanyName)
            SaveSetting(xAppSettingDoc, "CompanyLogo", _CompanyLogo)

            ' Shorts and enum numbers become text through the String parameter; for example, a
            ' PageSize of 20 is written as "20", which LoadSettings reads back.
            SaveSetting(xAppSettingDoc, "PageSize", _PageSize)
            SaveSetting(xAppSettingDoc, "HomePagePageSize", _PageSizeHomePage)
            SaveSetting(xAppSettingDoc, "ShowRecords", CType(_LastRecords, Integer))
#End Region

            ' Homepage(Dashboard)
            SaveSetting(xAppSettingDoc, "HomePageDesignTemplate", CType(_HomepageDesignTemplate, Integer))
            SaveSetting(xAppSettingDoc, "Homepage_Notification", CType(_Homepage_Notification_Layout, Integer))
            SaveSetting(xAppSettingDoc, "Homepage_Services", CType(_Homepage_Services_Layout, Integer))
            SaveSetting(xAppSettingDoc, "Homepage_Statistics", CType(_Homepage_Statistics_Layout, Integer))

            SaveSetting(xAppSettingDoc, "Homepage_Processes", CType(_Homepage_Processes_Layout, Integer))
            SaveSetting(xAppSettingDoc, "Homepage_Software", CType(_Homepage_Software_Layout, Integer))
            SaveSetting(xAppSettingDoc, "Homepage_Hardware", CType(_Homepage_Hardware_Layout, Integer))
            SaveSetting(xAppSettingDoc, "Homepage_Plugins", CType(_Homepage_Plugins_Layout, Integer))

#Region "Database Connection"
            SaveSetting(xAppSettingDoc, "ServerName", _ServerName)
            SaveSetting(xAppSettingDoc, "DatabaseName", _DatabaseName)
            SaveSetting(xAppSettingDoc, "DBUserName", _DBUserName)
            SaveSetting(xAppSettingDoc, "DBPassword", _DBPassword)
            SaveSetting(xAppSettingDoc, "AuthenticationMode", CType(_AuthMode, Integer))
#End Region

            SaveSetting(xAppSettingDoc, "RegCompanyName", m_CompanyName)
            SaveSetting(xAppSettingDoc, "EMail", m_Email)
            SaveSetting(xAppSettingDoc, "Key1", m_Key1)
            SaveSetting(xAppSettingDoc, "Key2", m_Key2)
            SaveSetting(xAppSettingDoc, "ProxyServer", m_ProxyServer)
            SaveSetting(xAppSettingDoc, "ProxyPort", m_ProxyPort)
            ' Written as True or False so that Convert.ToBoolean in LoadSettings can read it back.
            SaveSetting(xAppSettingDoc, "ProxyAuthenticated", ProxyAuthenticated.ToString)
            SaveSetting(xAppSettingDoc, "ProxyUserName", m_ProxyUserName)
            SaveSetting(xAppSettingDoc, "ProxyPassword", m_ProxyPassword)

            ' Reached only when every SaveSetting call above succeeded.
            SaveConfig(xAppSettingDoc)

            xAppSettingDoc = Nothing

        Catch ex As UnauthorizedAccessException
            _ErrorMessage = "Access denied Exception while saving configuration information !! AppConfig.Config and HMLogger/Configuration should be written." & vbCrLf & " For more information visit www.vendor.example/faq.aspx "
            retVal = False
        Catch ex As Exception
            _ErrorMessage = ex.Message
            retVal = False
        Finally
        End Try
        Return retVal
    End Function

    ''' <summary>
    ''' Uses the same XPath as ReadSetting. When the element exists but lacks a value attribute,
    ''' nothing is written and no error is raised, so that key is skipped.
    ''' </summary>
    Private Shared Sub SaveSetting(ByRef xDoc As XmlDocument, ByVal Key As String, ByVal Value As String)

        Dim xNode As Xml.XmlNode
        Dim xAttr As Xml.XmlNode

        xNode = xDoc.SelectSingleNode("appSettings/add[@key = '" & Key & "']")
        xAttr = xNode.Attributes.GetNamedItem("value")

        If Not xAttr Is Nothing Then
            xAttr.InnerXml = Value
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the same path as OnApplicationStart and SaveSettings and overwrites the file with
    ''' the edited document.
    ''' </summary>
    Private Shared Sub SaveConfig(ByVal xAppSettingDoc As XmlDocument)

        Dim sPath As String = HttpRuntime.AppDomainAppPath
        Dim sPathAndFilename As String = System.IO.Path.Combine(sPath, System.Configuration.ConfigurationManager.AppSettings("AppConfig"))
        xAppSettingDoc.Save(sPathAndFilename)
    End Sub

#Region " Enumarations "

    ''' <summary>
    ''' Windows is 0 and SQLServer is 1; the file stores this number.
    ''' </summary>
    Public Enum AuthenticationMode As Integer
        Windows
        SQLServer
    End Enum

    Public Enum ShowRecords As Integer
        LastMonth = 0
        LastWeek = 1
        LastDay = 2
        LastHour = 3
    End Enum

    ''' <summary>
    ''' Chart shares Graph's value 0, so a layout set to Chart is saved as 0 and cannot be told
    ''' apart from Graph after a load.
    ''' </summary>
    Public Enum DesignTemplate As Integer
        Graph
        Grid
        Chart = Graph
    End Enum

    ''' <summary>
    ''' Trial is 0 and Purchase is 1; this type backs LiceanceType, which the load and save paths
    ''' leave alone.
    ''' </summary>
    Public Enum Liceance As Integer
        Trial
        Purchase
    End Enum

#End Region

End Class
