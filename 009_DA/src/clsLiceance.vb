' Checks whether this installation holds a valid license and records the result in IsRegistred,
' IsExpired and ErrorMessage. The constructor loads the company name, email, two keys and a unique
' number from ApplicationConfiguration, creating the unique number when none is stored. It then
' runs ValidateParameters and, on success, SetExpirationParam. Store takes new values from the
' caller, validates them against the current unique number and hands them to Save, which writes
' them back to ApplicationConfiguration and calls SaveSettings. Each check reads a field with
' clsKeyVerification.gpr at index 1 to 5 and compares it with the given values, the version,
' today's date or the live client count.
Imports System.Web
Imports System.Globalization

Public Class clsLiceance
    ''' <summary>
    ''' Registration starts false and expiry starts true, so an instance reports unlicensed unless
    ''' validation reaches a success branch.
    ''' </summary>
    Private m_IsRegistred As Boolean = False
    Private m_IsExpired As Boolean = True

    ''' <summary>
    ''' Holds the message of the most recent failed check; nothing shown resets it, so a later
    ''' success leaves an older message in place.
    ''' </summary>
    Private m_ErrorMessage As String = ""

    Private m_Key1 As String = ""
    Private m_key2 As String = ""
    Private m_ComapanyName As String = ""
    Private m_Email As String = ""
    Private m_UniqueNo As String = ""

    ''' <summary>
    ''' Must equal the value gpr returns at index 3, or ValidateParameters fails with the version
    ''' message.
    ''' </summary>
    Private m_Version As String = "4.0"

    Public Sub New()
        ComapanyName = ApplicationConfiguration.RegCompanyName
        Email = ApplicationConfiguration.Email
        Key1 = ApplicationConfiguration.Key1
        Key2 = ApplicationConfiguration.Key2
        UniqueID = ApplicationConfiguration.UniqueNo

        ' An empty stored unique number is replaced by clsUniqueNo.UniqueNo and written back to
        ' ApplicationConfiguration, so Store later validates with the same number the constructor
        ' used.
        If m_UniqueNo = "" Then
            m_UniqueNo = clsUniqueNo.UniqueNo
            ApplicationConfiguration.UniqueNo = m_UniqueNo
        End If
        ' If generation also produced an empty number, nothing can be validated and the instance
        ' stays unregistered with an error message.
        If m_UniqueNo <> "" Then
            ' All four stored values must be non-empty; if any is empty, the instance is marked
            ' unregistered with the not-found message.
            If m_ComapanyName <> "" And m_Email <> "" And m_Key1 <> "" And m_key2 <> "" Then
                If ValidateParameters(m_ComapanyName, m_Email, m_Key1, m_key2, m_UniqueNo) = False Then
                    Me.IsRegistred = False
                Else
                    ' IsExpired is cleared only on this path; a failed validation leaves it true,
                    ' and ValidateParameters also sets it true for a lapsed trial.
                    Me.IsExpired = False
                    Me.IsRegistred = True
                    'Check for expiration data and no. of allow client
                    SetExpirationParam(m_ComapanyName, m_Email, m_Key1, m_key2)
                End If
            Else
                m_ErrorMessage = "Licence Parameter was not found on this server !! "
                Me.IsRegistred = False
            End If
        Else
            m_ErrorMessage = "Can not get the Unique No. Please contact PelveNia  !!"
            Me.IsRegistred = False
        End If
    End Sub

    Public Property IsRegistred() As Boolean
        Get
            Return m_IsRegistred
        End Get
        Set(ByVal Value As Boolean)
            m_IsRegistred = Value
        End Set
    End Property


    Public Property IsExpired() As Boolean
        Get
            Return m_IsExpired
        End Get
        Set(ByVal Value As Boolean)
            m_IsExpired = Value
        End Set
    End Property

    Public Property ComapanyName() As String
        Get
            Return m_ComapanyName
        End Get
        Set(ByVal Value As String)
            m_ComapanyName = Value
        End Set
    End Property

    Public Property Email() As String
        Get
            Return m_Email
        End Get
        Set(ByVal Value As String)
            m_Email = Value
        End Set
    End Property

    Public Property UniqueID() As String
        Get
            Return m_UniqueNo
        End Get
        Set(ByVal Value As String)
            m_UniqueNo = Value
        End Set
    End Property
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return m_ErrorMessage
        End Get
    End Property
    Public Property Key1() As String
        Get
            Return m_Key1
        End Get
        Set(ByVal Value As String)
            m_Key1 = Value
        End Set
    End Property
    Public Property Key2() As String
        Get
            Return m_key2
        End Get
        Set(ByVal Value As String)
            m_key2 = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns true only when the keys validate and Save succeeds. On a validation failure
    ''' IsRegistred and IsExpired are left as they were, and ErrorMessage holds the reason.
    ''' </summary>
    Public Function Store(ByVal strCompanyName As String, ByVal strEMail As String, _
                            ByVal strKey1 As String, ByVal strKey2 As String) As Boolean
        Dim bRet As Boolean = False

        ' Passes this instance's unique number to gpr, the same number the constructor loaded or
        ' generated.
        If (ValidateParameters(strCompanyName, strEMail, strKey1, strKey2, UniqueID) = True) Then
            If Save(strCompanyName, strEMail, strKey1, strKey2) = False Then
                Me.IsRegistred = False
                bRet = False
            Else
                Me.IsRegistred = True
                Me.IsExpired = False
                bRet = True
            End If
        End If

        Return bRet
    End Function

    ''' <summary>
    ''' Updates the in-memory fields first, then copies them into ApplicationConfiguration and sets
    ''' the expiry and client limit. Only after that does it call SaveSettings, so SaveSettings sees
    ''' every new value.
    ''' </summary>
    Private Function Save(ByVal paramCompanyName As String, ByVal paramEMail As String, _
                          ByVal paramKey1 As String, ByVal paramKey2 As String) As Boolean
        'Save Data to the Registry
        Dim bRet As Boolean = False

        Try
            bRet = False

            ' These fields change even when SaveSettings later fails, so the instance can hold
            ' values that SaveSettings did not report as saved.
            m_ComapanyName = paramCompanyName
            m_Email = paramEMail
            m_Key1 = paramKey1
            m_key2 = paramKey2

            ''Save Registration data info registry
            ApplicationConfiguration.RegCompanyName = paramCompanyName
            ApplicationConfiguration.Email = paramEMail
            ApplicationConfiguration.Key1 = paramKey1
            ApplicationConfiguration.Key2 = paramKey2

            'Check for expiration data and no. of allow client
            SetExpirationParam(paramCompanyName, paramEMail, paramKey1, paramKey2)

            ' A false result copies ApplicationConfiguration's error text into ErrorMessage. An
            ' exception anywhere above is caught and its message stored, and Save returns false.
            bRet = ApplicationConfiguration.SaveSettings

            If bRet = False Then
                m_ErrorMessage = ApplicationConfiguration.ErrorMessage
            End If
        Catch ex As Exception
            m_ErrorMessage = ex.Message.ToString
        End Try

        Return bRet
    End Function

    ''' <summary>
    ''' Derives the license type and limits from the keys. A non-empty index-4 value is parsed as a
    ''' date and makes the license Trial with that expiry. An empty one makes it Purchase, with
    ''' DateTime.MinValue as the expiry.
    ''' </summary>
    Private Sub SetExpirationParam(ByVal paramCompanyName As String, ByVal paramEMail As String, ByVal paramKey1 As String, ByVal paramKey2 As String)

        Dim strTemp As String
        Dim dateTemp As DateTime
        ' A fixed en-US culture makes the date text parse the same way regardless of the server's
        ' regional settings.
        Dim format As DateTimeFormatInfo = New CultureInfo("en-US", False).DateTimeFormat

        strTemp = clsKeyVerification.gpr(paramKey1, m_UniqueNo, paramKey2, 4) 'Expired date
        If (strTemp <> "") Then
            dateTemp = DateTime.Parse(strTemp, format).Date
            'Store expiration date registry
            ApplicationConfiguration.ExpiredDate = dateTemp
            ApplicationConfiguration.LiceanceType = ApplicationConfiguration.Liceance.Trial
        Else
            'Store expiration date registry
            ApplicationConfiguration.ExpiredDate = DateTime.MinValue
            ApplicationConfiguration.LiceanceType = ApplicationConfiguration.Liceance.Purchase
        End If

        Dim strNoOfAllwoedClient As String
        ' An empty index-5 value stores zero allowed clients. A non-numeric value makes
        ' Integer.Parse throw, which Save's Try catches but the constructor's call does not.
        strNoOfAllwoedClient = clsKeyVerification.gpr(paramKey1, Me.UniqueID, paramKey2, 5) 'No of allow client

        If (strNoOfAllwoedClient <> "") Then
            ApplicationConfiguration.NoOfAllowedClient = Integer.Parse(strNoOfAllwoedClient)
        Else
            ApplicationConfiguration.NoOfAllowedClient = 0
        End If
    End Sub

    ''' <summary>
    ''' Runs the checks in a fixed order and stops at the first failure, setting ErrorMessage. The
    ''' order is company name, email, version, expiry date, minimum client limit, then the live
    ''' client count.
    ''' </summary>
    Private Function ValidateParameters(ByVal paramCompanyName As String, ByVal paramEMail As String, _
                                        ByVal paramKey1 As String, ByVal paramKey2 As String, ByVal pramUniqueNo As String) As Boolean
        Dim strTemp As String
        Dim dateTemp As DateTime
        Dim FormatProvider As IFormatProvider

        ' Company name and email lose hyphens and are lower-cased before comparison, so "Ab-Cd"
        ' matches a key field of "abcd". The key fields themselves are compared exactly as gpr
        ' returns them.
        paramCompanyName = SiteUtility.ReplaceSpecialChar(paramCompanyName).ToLower.ToString
        paramEMail = SiteUtility.ReplaceSpecialChar(paramEMail).ToLower.ToString

        If clsKeyVerification.gpr(paramKey1, pramUniqueNo, paramKey2, 1) <> paramCompanyName Then
            m_ErrorMessage = "InValid Key 2 company name parameter does not match !!"
            Return False
        ElseIf clsKeyVerification.gpr(paramKey1, pramUniqueNo, paramKey2, 2) <> paramEMail Then
            m_ErrorMessage = "InValid Key 2 email parameter does not match !!"
            Return False
        ElseIf clsKeyVerification.gpr(paramKey1, pramUniqueNo, paramKey2, 3) <> m_Version Then
            m_ErrorMessage = "InValid Key 2 client version parameter does not match !!"
            Return False
        End If

        FormatProvider = New CultureInfo("en-US", False).DateTimeFormat
        strTemp = clsKeyVerification.gpr(paramKey1, pramUniqueNo, paramKey2, 4) 'Expired date
        ' An empty expiry field skips the date check. Otherwise an expiry equal to today already
        ' fails and sets IsExpired, because the comparison is less-than-or-equal against today's
        ' date with the time dropped.
        If (strTemp <> "") Then
            dateTemp = DateTime.Parse(strTemp, FormatProvider).Date
            Dim dateTempForCheck As DateTime = Now.Date
            If dateTemp <= dateTempForCheck Then
                m_ErrorMessage = "Your trial period has expired !!"
                Me.IsExpired = True
                Return False
            End If
        End If

        Dim intTemp As Integer = 0
        ' CInt throws on an empty or non-numeric field, so such a key ends in an exception here
        ' rather than a false result with a message.
        intTemp = CInt(clsKeyVerification.gpr(paramKey1, pramUniqueNo, paramKey2, 5)) 'No of allow client
        ' Limits below five are rejected: a limit of 4 fails here, while 5 moves on to the client
        ' count check.
        If intTemp < 5 Then
            m_ErrorMessage = "This License is not valid for Pro version. Please contact PelveNia !!"
            Return False
        End If

        'Check No of allowed Client
        If CheckNofClient(intTemp) = False Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Passes when Client.GetClientCount is at most the allowed limit; with a limit of 10, a count
    ''' of 10 passes and 11 fails. Any exception while counting becomes a false result, with its
    ''' message stored.
    ''' </summary>
    Private Function CheckNofClient(ByVal AllowedClient As Integer) As Boolean
        Try
            Dim intTemp As Integer = 0

            intTemp = Client.GetClientCount
            If intTemp > AllowedClient Then
                m_ErrorMessage = "Your current client count [" & intTemp & "] is exceed the allowed client limit [" & AllowedClient & "] !!"
                Return False
            End If
            Return True
        Catch ex As Exception
            m_ErrorMessage = ex.Message
            Return False
        End Try
    End Function
End Class
