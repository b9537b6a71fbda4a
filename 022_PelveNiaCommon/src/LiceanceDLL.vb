' Decides which features are available and loads, checks and stores registration data.
' clsLiceance.Initialize first picks local or server verification from a registry value. In local
' mode it reads company name, e-mail and two keys from Config.xml in the application base
' directory. It checks them through the native functions declared in clsKeyVerification against
' the hard-disk serial number, then fills shared fields for expiry, license type and client count.
' Store runs the same checks on newly entered values and, when they pass, writes them to the same
' file. clsFeatureLockUnlock answers per-feature questions from its own edition field, which is
' separate from clsLiceance.HMVersion.
Imports System
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Globalization
Imports Microsoft.Win32
Imports XMLFunctions
Imports AddOn.AssetMgmt
Public Class clsFeatureLockUnlock

    ''' <summary>
    ''' Starts at Free, so until something sets HMVersion every feature lookup uses the Free table;
    ''' changing clsLiceance.HMVersion does not change this field.
    ''' </summary>
    Private Shared m_HMVersion As clsLiceance.Version = clsLiceance.Version.Free

    ''' <summary>
    ''' Write-only, so callers cannot read the edition back from this class; it must be pushed here
    ''' whenever the edition is decided elsewhere.
    ''' </summary>
    Public Shared WriteOnly Property HMVersion() As clsLiceance.Version
        Set(ByVal Value As clsLiceance.Version)
            m_HMVersion = Value
        End Set
    End Property

    ''' <summary>
    ''' Dispatches on the stored edition to one lookup table; an edition value outside Free, Lite
    ''' and Pro (for example an integer cast to the enum) falls to Case Else and denies the feature.
    ''' </summary>
    Public Shared Function CheckFeature(ByVal FeatureName As String) As Boolean
        Select Case m_HMVersion
            Case clsLiceance.Version.Free
                Return CheckFreeVersionFeature(FeatureName)
            Case clsLiceance.Version.Lite
                Return CheckLiteVersionFeature(FeatureName)
            Case clsLiceance.Version.Pro
                Return CheckProVersionFeature(FeatureName)
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Names are matched after upper-casing and trimming, so " checkping " becomes "CHECKPING" and
    ''' returns True here; a Nothing name throws NullReferenceException at the ToUpper call.
    ''' </summary>
    Private Shared Function CheckFreeVersionFeature(ByVal FeatureName As String) As Boolean
        Select Case FeatureName.ToUpper().Trim()
            Case "STARTUP OPTIONS"
                Return True
            Case "NOTIFICATION RULES"
                Return True
            Case "IMPORT/EXPORT"
                Return True
            Case "WEB SERVICE"
                Return True
            Case "REGISTRATION"
                Return True
            Case "E-MAIL"
                Return True
            Case "SMS"
                Return True
            Case "NET SEND"
                Return True
            Case "SCRIPT"
                Return False
            Case "ASSET MGMT"
                Return False
            Case "IMPORT CONFIGURATIONS"
                Return False
            Case "VNC"
                Return False
            Case "TROUBLE TICKET"
                Return False
            Case "CHECKFTP"
                Return False
            Case "CHECKHTTP"
                Return True
            Case "CHECKPING"
                Return True
            Case "CHECKMSSQL"
                Return False
            Case "CHECKMYSQL"
                Return False
            Case "CHECKORACLE"
                Return False
            Case "CHECKIMAP4"
                Return False
            Case "CHECKPOP3"
                Return False
            Case "CHECKSMTP"
                Return False
            Case "CHECKCPU"
                Return True
            Case "CHECKDISK"
                Return True
            Case "CHECKMEMORY"
                Return True
            Case "CHECKNETWORK"
                Return True
            Case "CHECKNUMOFPROCESSES"
                Return False
            Case "CHECKPAGEFAULTS"
                Return True
            Case "CHECKADMINGROUP"
                Return False
            Case "CHECKFOLDERCHANGES"
                Return False
            Case "CHECKMALWAREPROCESS"
                Return False
            Case "CHECKSQLSEC"
                Return False
            Case "CHECKEVENT"
                Return True
            Case "CHECKINSTALLEDSW"
                Return False
            Case "CHECKNTBACKUP"
                Return True
            Case "CHECKSCHEDTASKS"
                Return True
            Case "CHECKSCRIPT"
                Return True
            Case "CHECKSERVICES"
                Return True
        End Select
        ' Any name not listed in the Select, including misspellings, is treated as a locked
        ' feature.
        Return False
    End Function

    ''' <summary>
    ''' Same name set as the Free table, but only "IMPORT CONFIGURATIONS" and "TROUBLE TICKET" are
    ''' locked; for example "checkftp" is False under Free and True here.
    ''' </summary>
    Private Shared Function CheckLiteVersionFeature(ByVal FeatureName As String) As Boolean
        Select Case FeatureName.ToUpper().Trim()
            Case "STARTUP OPTIONS"
                Return True
            Case "NOTIFICATION RULES"
                Return True
            Case "IMPORT/EXPORT"
                Return True
            Case "WEB SERVICE"
                Return True
            Case "REGISTRATION"
                Return True
            Case "E-MAIL"
                Return True
            Case "SMS"
                Return True
            Case "NET SEND"
                Return True
            Case "SCRIPT"
                Return True
            Case "ASSET MGMT"
                Return True
            Case "IMPORT CONFIGURATIONS"
                Return False
            Case "VNC"
                Return True
            Case "TROUBLE TICKET"
                Return False
            Case "CHECKFTP"
                Return True
            Case "CHECKHTTP"
                Return True
            Case "CHECKPING"
                Return True
            Case "CHECKMSSQL"
                Return True
            Case "CHECKMYSQL"
                Return True
            Case "CHECKORACLE"
                Return True
            Case "CHECKIMAP4"
                Return True
            Case "CHECKPOP3"
                Return True
            Case "CHECKSMTP"
                Return True
            Case "CHECKCPU"
                Return True
            Case "CHECKDISK"
                Return True
            Case "CHECKMEMORY"
                Return True
            Case "CHECKNETWORK"
                Return True
            Case "CHECKNUMOFPROCESSES"
                Return True
            Case "CHECKPAGEFAULTS"
                Return True
            Case "CHECKADMINGROUP"
                Return True
            Case "CHECKFOLDERCHANGES"
                Return True
            Case "CHECKMALWAREPROCESS"
                Return True
            Case "CHECKSQLSEC"
                Return True
            Case "CHECKEVENT"
                Return True
            Case "CHECKINSTALLEDSW"
                Return True
            Case "CHECKNTBACKUP"
                Return True
            Case "CHECKSCHEDTASKS"
                Return True
            Case "CHECKSCRIPT"
                Return True
            Case "CHECKSERVICES"
                Return True
        End Select
        ' Unlisted names are locked in this edition too.
        Return False
    End Function

    ''' <summary>
    ''' Returns True for every input without looking at it, so unknown or misspelled names are also
    ''' allowed in Pro and a Nothing name does not throw here.
    ''' </summary>
    Private Shared Function CheckProVersionFeature(ByVal FeatureName As String) As Boolean
        Return True
    End Function

End Class

''' <summary>
''' Holds only external declarations; these functions are called from clsLiceance with the stored
''' keys and the hard-disk serial number.
''' </summary>
Public Class clsKeyVerification
#Region "Declarations"

#Region "Function Declarations"

    ''' <summary>
    ''' Declare statements without an Ansi or Unicode modifier marshal String arguments and results
    ''' as Ansi strings.
    ''' </summary>
    Public Declare Function gcu Lib "dnlib32.dll" (ByVal par1 As String, ByVal par2 As String, ByVal par3 As String, _
                               ByVal par4 As String, ByVal par5 As String) As String

    Public Declare Function gcd Lib "dnlib32.dll" (ByVal key1 As String, ByVal HDId As String) As String

    ''' <summary>
    ''' Called by ValidateParameters and SetExpirationParam with a field index from 1 to 5. The
    ''' result is compared with the company name, e-mail, client version, expiry date and client
    ''' count in that order.
    ''' </summary>
    Public Declare Function gpr Lib "dnlib32.dll" (ByVal key1 As String, ByVal HDId As String, ByVal key2 As String, ByVal parNum As Integer) As String

    Public Declare Function gpo Lib "dnlib32.dll" (ByVal key1 As String, ByVal parValue As String, ByVal parNum As Integer) As Integer

#End Region

#End Region

End Class

Public Class clsLiceance

#Region "Declarations for Liceance"

    ''' <summary>
    ''' A bare file name; every use combines it with the application base directory, so it does not
    ''' depend on the current working directory.
    ''' </summary>
    Private Shared m_ConfigFileName As String = "Config.xml"
    Private Shared m_IsRegistred As Boolean = False
    ''' <summary>
    ''' Starts as True and is set to False only after a successful validation in Initialize or a
    ''' successful Store.
    ''' </summary>
    Private Shared m_IsExpired As Boolean = True
    ''' <summary>
    ''' Holds the default DateTime until SetExpirationParam runs; it also reverts to that value for
    ''' keys with no expiry field.
    ''' </summary>
    Private Shared m_ExpiredDate As DateTime
    Private Shared m_LiceanceType As Liceance = Liceance.Trial
    Private Shared m_LiceanceVerificationAt As VerificationAt = VerificationAt.Local
    Private Shared m_HMVersion As Version = Version.Free
    Private Shared m_Key1 As String = ""
    Private Shared m_key2 As String = ""
    Private Shared m_ComapanyName As String = ""
    Private Shared m_Email As String = ""
    Private Shared m_ClientVersion As String = ""
    Private Shared m_NoofClient As Integer = 0
    ''' <summary>
    ''' Filled from the hard-disk serial number only on the local path of Initialize; Store and
    ''' SetExpirationParam validate against whatever is here at the time.
    ''' </summary>
    Private Shared m_UniqueNo As String = ""
    ''' <summary>
    ''' Overwritten by whichever check fails last, so it describes only the most recent failure.
    ''' </summary>
    Private Shared m_ErrorMessage As String = ""
    Private Shared m_LiceanceServer As String = ""

#End Region

    Public Shared Property IsRegistred() As Boolean
        Get
            Return m_IsRegistred
        End Get
        Set(ByVal Value As Boolean)
            m_IsRegistred = Value
        End Set
    End Property

    Public Shared Property IsExpired() As Boolean
        Get
            Return m_IsExpired
        End Get
        Set(ByVal Value As Boolean)
            m_IsExpired = Value
        End Set
    End Property

    Public Shared Property ComapanyName() As String
        Get
            Return m_ComapanyName
        End Get
        Set(ByVal Value As String)
            m_ComapanyName = Value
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

    Public Shared Property ClientVersion() As String
        Get
            Return m_ClientVersion
        End Get
        Set(ByVal Value As String)
            m_ClientVersion = Value
        End Set
    End Property

    Public Shared Property ExpiredDate() As DateTime
        Get
            Return m_ExpiredDate
        End Get
        Set(ByVal Value As DateTime)
            m_ExpiredDate = Value
        End Set
    End Property

    Public Shared Property NoofClient() As Integer
        Get
            Return m_NoofClient
        End Get
        Set(ByVal Value As Integer)
            m_NoofClient = Value
        End Set
    End Property

    Public Shared Property UniqueNo() As String
        Get
            Return m_UniqueNo
        End Get
        Set(ByVal Value As String)
            m_UniqueNo = Value
        End Set
    End Property

    ''' <summary>
    ''' Key1, Key2, LiceanceServer and LiceanceVerificationAt are read-only because they are filled
    ''' only by Initialize, Save and CheckVerificationType.
    ''' </summary>
    Public Shared ReadOnly Property Key1() As String
        Get
            Return m_Key1
        End Get
    End Property

    Public Shared ReadOnly Property Key2() As String
        Get
            Return m_key2
        End Get
    End Property

    Public Shared ReadOnly Property LiceanceVerificationAt() As VerificationAt
        Get
            Return m_LiceanceVerificationAt
        End Get
    End Property

    Public Shared Property LiceanceType() As Liceance
        Get
            Return m_LiceanceType
        End Get
        Set(ByVal Value As Liceance)
            m_LiceanceType = Value
        End Set
    End Property

    Public Shared Property ErrorMessage() As String
        Get
            Return m_ErrorMessage
        End Get
        Set(ByVal Value As String)
            m_ErrorMessage = Value
        End Set
    End Property

    Public Shared ReadOnly Property LiceanceServer() As String
        Get
            Return m_LiceanceServer
        End Get
    End Property

    Public Shared Property HMVersion() As Version
        Get
            Return m_HMVersion
        End Get
        Set(ByVal Value As Version)
            m_HMVersion = Value
        End Set
    End Property

#Region "Enumeration"

    Public Enum Liceance
        Trial = 0
        Purchase = 1
    End Enum

    Public Enum VerificationAt
        Local = 0
        Server = 1
    End Enum

    Public Enum Version
        Free = 0
        Lite = 1
        Pro = 2
    End Enum


#End Region

#Region "Public Functions"

    ''' <summary>
    ''' Call before Store, since it fills the unique number that key validation uses. In server mode
    ''' nothing past CheckVerificationType runs, so the registration flags keep their previous
    ''' values.
    ''' </summary>
    Public Shared Sub Initialize()
        Try

            CheckVerificationType()

            If LiceanceVerificationAt = VerificationAt.Local Then
                m_UniqueNo = AddOn.AssetMgmt.GetHDDSerialNo()
                ' A missing config file is an ordinary unregistered state with a message, not an
                ' exception.
                If File.Exists(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, m_ConfigFileName)) = True Then
                    Dim objConfig As New Config()
                    objConfig.Initialize(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, m_ConfigFileName))
                    m_ComapanyName = objConfig.GetOption("CompanyName")
                    m_Email = objConfig.GetOption("EMail")
                    m_Key1 = objConfig.GetOption("Key1")
                    m_key2 = objConfig.GetOption("Key2")
                    objConfig = Nothing
                    ' All four stored values must be non-empty before validation is attempted; any
                    ' blank one is reported as missing parameters.
                    If m_ComapanyName <> "" And m_Email <> "" And m_Key1 <> "" And m_key2 <> "" Then
                        ' On failure ValidateParameters has already set the message and shown it
                        ' in a message box, so only the flag is updated here.
                        If ValidateParameters(m_ComapanyName, m_Email, m_Key1, m_key2, m_UniqueNo) = False Then
                            m_IsRegistred = False
                        Else
                            m_IsExpired = False
                            m_IsRegistred = True
                            m_ErrorMessage = ""
                            ' Runs only after validation passed, so expiry date, license type and
                            ' client count are derived from keys already known to be consistent.
                            SetExpirationParam(m_ComapanyName, m_Email, m_Key1, m_key2)
                        End If
                    Else
                        m_ErrorMessage = " Licence Parameter was not found on this computer !!"
                        m_IsRegistred = False
                    End If
                Else
                    m_ErrorMessage = " Licence Parameter was not found on this computer !!" & vbCrLf & _
                        " Please enter registration information If you have purchased the Pro version then enter the server name in Web Service section"
                    m_IsRegistred = False
                End If
            End If
        Catch ex As Exception
            m_IsRegistred = False
            m_ErrorMessage = "Error retriving Licence information " & vbCrLf & ex.ToString()
        End Try
    End Sub

    ''' <summary>
    ''' Validates first and saves only on success. When validation fails it returns False without
    ''' touching IsRegistred, and exceptions from parsing are not caught here.
    ''' </summary>
    Public Shared Function Store(ByVal strCompanyName As String, _
                            ByVal strEMail As String, _
                            ByVal strKey1 As String, _
                            ByVal strKey2 As String) As Boolean

        Dim bRetVal As Boolean = False
        If ValidateParameters(strCompanyName, strEMail, strKey1, strKey2, m_UniqueNo) = True Then
            ' Save updates the in-memory fields before writing the file, so a failed write still
            ' leaves the new values in memory while IsRegistred is cleared.
            If Save(strCompanyName, strEMail, strKey1, strKey2) = False Then
                m_IsRegistred = False
                Return False
            Else
                m_IsRegistred = True
                m_IsExpired = False
                Return True
            End If
        End If
        Return bRetVal
    End Function

    ''' <summary>
    ''' Runs five checks in a fixed order and stops at the first mismatch, which sets ErrorMessage,
    ''' shows it in a message box and returns False. The company name and e-mail are cleaned and
    ''' lower-cased before comparison, so the values returned from the keys must be in that form.
    ''' </summary>
    Private Shared Function ValidateParameters(ByVal paramCompanyName As String, _
                                 ByVal paramEMail As String, _
                                 ByVal paramKey1 As String, _
                                 ByVal paramKey2 As String, _
                                 ByVal pramUniqueNo As String) As Boolean

        paramCompanyName = clsGeneric.ReplaceSpecialChar(paramCompanyName).ToLower().ToString()
        paramEMail = clsGeneric.ReplaceSpecialChar(paramEMail).ToLower().ToString()

        'Matching company name
        '
        If clsKeyVerification.gpr(paramKey1, pramUniqueNo, paramKey2, 1) <> paramCompanyName Then
            m_ErrorMessage = "InValid Key 2 company name parameter does not match !!"
            MsgBox(m_ErrorMessage)
            Return False
        End If

        'Matching email id
        '
        If clsKeyVerification.gpr(paramKey1, pramUniqueNo, paramKey2, 2) <> paramEMail Then
            m_ErrorMessage = "InValid Key 2 email parameter does not match !!"
            MsgBox(m_ErrorMessage)
            Return False
        End If

        'Matching client version
        '
        If clsKeyVerification.gpr(paramKey1, pramUniqueNo, paramKey2, 3) <> "4.0" Then
            m_ErrorMessage = "InValid Key 2 client version parameter does not match !!"
            MsgBox(m_ErrorMessage)
            Return False
        End If

        'Verifying expired date
        '
        Dim fmt As DateTimeFormatInfo
        Dim strExpDate As String
        ' The expiry field is parsed with fixed en-US date rules so the result does not depend on
        ' the machine's regional settings.
        Dim ss As New CultureInfo("en-US", False)
        fmt = ss.DateTimeFormat

        strExpDate = clsKeyVerification.gpr(paramKey1, pramUniqueNo, paramKey2, 4)
        ' An empty expiry field skips the date check entirely, which is how keys without an end
        ' date pass.
        If strExpDate <> "" Then
            Dim dtExpired As DateTime = DateTime.Parse(strExpDate, fmt).Date
            Dim dtCurrent As DateTime = Now.Date
            ' Compares dates only, with no time part, and uses >=, so the expiry day itself
            ' already counts as expired.
            If dtCurrent >= dtExpired Then
                m_ErrorMessage = "Your trial period has already expired on " & dtExpired.ToShortDateString
                MsgBox(m_ErrorMessage)
                m_IsExpired = True
                Return False
            End If
        End If

        'Verifying no of client
        '

        Dim noOfClient As Integer = 0
        ' CInt throws when the field is empty or not numeric, so such a key fails by exception
        ' rather than with a message; "5" passes, while "0" or a negative count is rejected below.
        noOfClient = CInt(clsKeyVerification.gpr(paramKey1, pramUniqueNo, paramKey2, 5))
        If noOfClient <= 0 Then
            m_ErrorMessage = "You are not allowed to use PelveNia on this client !!"
            MsgBox(m_ErrorMessage)
            Return False
        End If
        Return True

    End Function

    ''' <summary>
    ''' Derives license type and limits from the keys already validated. An empty expiry field means
    ''' Purchase with no end date, a present one means Trial with that date. It reads the unique
    ''' number from the shared field rather than a parameter.
    ''' </summary>
    Private Shared Sub SetExpirationParam(ByVal paramCompanyName As String, _
                                 ByVal paramEMail As String, _
                                 ByVal paramKey1 As String, _
                                 ByVal paramKey2 As String)

        'Verifying expired date
        '
        Dim fmt As DateTimeFormatInfo
        Dim strExpDate As String
        Dim ss As New CultureInfo("en-US", False)
        fmt = ss.DateTimeFormat

        strExpDate = clsKeyVerification.gpr(paramKey1, m_UniqueNo, paramKey2, 4)
        If strExpDate <> "" Then
            Dim dtExpired As DateTime = DateTime.Parse(strExpDate, fmt).Date
            m_ExpiredDate = dtExpired
            m_LiceanceType = Liceance.Trial
        Else
            m_ExpiredDate = Nothing
            m_LiceanceType = Liceance.Purchase
        End If

        'Verifying no of client
        '
        Dim strNoofClient As String
        strNoofClient = clsKeyVerification.gpr(paramKey1, m_UniqueNo, paramKey2, 5)
        ' Here an empty count becomes 0 instead of throwing, unlike the CInt call in
        ' ValidateParameters.
        If strNoofClient <> "" Then
            m_NoofClient = Int32.Parse(strNoofClient)
        Else
            m_NoofClient = 0
        End If
    End Sub

    ''' <summary>
    ''' The shared fields and expiry data are updated before the file is written, so the in-memory
    ''' registration reflects the new keys even if the write then fails.
    ''' </summary>
    Private Shared Function Save(ByVal paramCompanyName As String, _
                                ByVal paramEMail As String, _
                                ByVal paramKey1 As String, _
                                ByVal paramKey2 As String) As Boolean
        Try
            ' Assigning the function name sets the return value early, so any exception caught
            ' below returns False.
            Save = False
            m_ComapanyName = paramCompanyName
            m_Email = paramEMail
            m_Key1 = paramKey1
            m_key2 = paramKey2
            SetExpirationParam(paramCompanyName, paramEMail, paramKey1, paramKey2)
            Dim objConfig As New Config()
            objConfig.Initialize(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, m_ConfigFileName))
            objConfig.SetOption("CompanyName", paramCompanyName, False)
            objConfig.SetOption("EMail", paramEMail, False)
            objConfig.SetOption("Key1", paramKey1, False)
            objConfig.SetOption("Key2", paramKey2, False)
            ' The file is written only after all four options are set, so the stored values are
            ' written together in one Store call.
            objConfig.Store(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, m_ConfigFileName))
            Save = True
        Catch ex As Exception
            MsgBox(ex.ToString())
            m_ErrorMessage = "Error While saving registration info"
        End Try

    End Function

    ''' <summary>
    ''' A non-empty registry value switches to server mode and records the server name, and an empty
    ''' value forces local mode with the name cleared. If the value cannot be read, the mode becomes
    ''' local but any previously recorded server name is kept.
    ''' </summary>
    Private Shared Sub CheckVerificationType()
        Dim strServer As String = ""
        If RegistryFunctions.ReadValue("HKLM\SOFTWARE\PelveNia\AddOn\ImportConfiguration\ConfigServer", strServer) = True Then
            If strServer <> "" Then
                m_LiceanceVerificationAt = VerificationAt.Server
                m_LiceanceServer = strServer
            Else
                m_LiceanceServer = ""
                m_LiceanceVerificationAt = VerificationAt.Local
            End If
        Else
            m_LiceanceVerificationAt = VerificationAt.Local
        End If
    End Sub

#End Region

End Class
