' Builds a list of installed programs on a local or remote Windows machine by reading the
' registry's Uninstall key through the WMI StdRegProv provider. getList picks the host, connects,
' and passes the provider to listInstalledProgs. That method enumerates the Uninstall subkeys via
' getKeys and asks getProgNameAndVersion for one display string per subkey. The host name and
' provider object are kept in fields, so getHostString reports the host of the most recent getList
' call. FilterMicrosoftpatch must be set before getList to take effect.
Imports System.Text.RegularExpressions

Public Class SoftwareMeteringCLS
    ''' <summary>
    ''' Numeric handle of HKEY_LOCAL_MACHINE, in the form StdRegProv methods expect.
    ''' </summary>
    Private HKLM = &H80000002
    Private UNINSTALL_ROOT = _
      "Software\Microsoft\Windows\CurrentVersion\Uninstall"
    ''' <summary>
    ''' Registry type code for a plain string value; values of any other type are ignored.
    ''' </summary>
    Private REG_SZ = 1
    Private SUPRESS_HOTFIX_ENTRIES = True
    Private CLASS_NAME = "SoftwareMeteringCLS"
    Private VERSION = "1.0.3"
    Private oReg As Object
    Private sComputerName As Object
    Public Function getClassName()
        Return CLASS_NAME
    End Function
    Public Function getVersion()
        Return VERSION
    End Function
    Public Function getList(ByVal sHost)
        ' A non-string or empty host falls back to the local machine's name.
        If (TypeName(sHost) = "String") And (Not (sHost = "")) Then
            sComputerName = sHost
        Else
            sComputerName = CreateObject("WScript.Network").ComputerName
        End If
        oReg = GetObject("winmgmts:{impersonationLevel=impersonate}//" & sComputerName & "/root/default:StdRegProv")
        If Err.Number <> 0 Then
            getList = Nothing
            Exit Function
        End If
        Try
            getList = listInstalledProgs(oReg)
        Catch e As Exception
            MsgBox(e.Message)
        End Try
    End Function

    Public Function getHostString()
        Return sComputerName
    End Function

    Public Property FilterMicrosoftpatch() As Boolean
        Get
            Return CType(SUPRESS_HOTFIX_ENTRIES, Boolean)
        End Get
        Set(ByVal Value As Boolean)
            SUPRESS_HOTFIX_ENTRIES = Value
        End Set
    End Property

    Private Function listInstalledProgs(ByVal oReg)
        Dim arrSubKeys As Object

        Dim iCounter
        Dim sProgAndVersion
        ' The array starts with two slots. Entries are written at UBound-1, and the array grows by
        ' one only when that slot is already taken, so the last element stays Nothing. Zero
        ' entries give two Nothing slots; two entries give [e1, e2, Nothing]. Readers of the
        ' result should stop at the first Nothing.
        Dim arrProgAndVersion(1)
        arrSubKeys = getKeys(oReg, HKLM, UNINSTALL_ROOT)
        If SUPRESS_HOTFIX_ENTRIES Then
            ' Skips subkey names that contain Q or KB followed by one or more digit pairs,
            ' case-insensitively, e.g. "KB2345" or "q12". "KB123" also matches, through "KB12".
            Dim reHotFixFilter As New Regex("((Q|KB)(\d\d)+)", RegexOptions.IgnoreCase)
            For iCounter = 0 To UBound(arrSubKeys)
                If Not reHotFixFilter.IsMatch(CType(arrSubKeys(iCounter), String)) Then
                    sProgAndVersion = getProgNameAndVersion(oReg, HKLM, UNINSTALL_ROOT & "\" & _
                                                            arrSubKeys(iCounter))
                    If Not (IsNothing(sProgAndVersion) Or (sProgAndVersion = "")) Then
                        If (Not IsNothing(arrProgAndVersion(UBound(arrProgAndVersion) - 1))) Then
                            ReDim Preserve arrProgAndVersion(UBound(arrProgAndVersion) + 1)
                        End If
                        arrProgAndVersion(UBound(arrProgAndVersion) - 1) = sProgAndVersion
                    End If
                End If
            Next
        Else
            ' Same collection as the filtered branch, but over every subkey.
            For iCounter = 0 To UBound(arrSubKeys)
                sProgAndVersion = getProgNameAndVersion(oReg, HKLM, UNINSTALL_ROOT & "\" & _
                                                        arrSubKeys(iCounter))
                If Not (IsNothing(sProgAndVersion) Or (sProgAndVersion = "")) Then
                    If (Not IsNothing(arrProgAndVersion(UBound(arrProgAndVersion) - 1))) Then
                        ReDim Preserve arrProgAndVersion(UBound(arrProgAndVersion) + 1)
                    End If
                    arrProgAndVersion(UBound(arrProgAndVersion) - 1) = sProgAndVersion
                End If
            Next
        End If
        listInstalledProgs = arrProgAndVersion

    End Function


    Private Function getKeys(ByVal oReg, ByVal HIVE, ByVal sKeyRoot)
        Dim arrSubKeys
        ' EnumKey fills arrSubKeys through its output argument.
        oReg.EnumKey(HIVE, sKeyRoot, arrSubKeys)
        getKeys = arrSubKeys
    End Function

    Private Function getProgNameAndVersion(ByVal oReg, ByVal HIVE, ByVal sKeyRoot)
        Dim arrValueNames, arrValueTypes
        Dim sKeyValue, sDisplayValue, sDisplayVersion, iCounter
        ' EnumValues fills parallel arrays of value names and type codes. If no array comes back,
        ' the function returns Nothing.
        oReg.EnumValues(HIVE, sKeyRoot, arrValueNames, arrValueTypes)
        If (IsArray(arrValueNames)) Then
            For iCounter = 0 To UBound(arrValueNames)
                ' This is a case-insensitive substring test, so any value name containing
                ' DisplayName counts. A later non-empty match overwrites an earlier one until both
                ' parts are found.
                If InStr(1, arrValueNames(iCounter), "DisplayName", vbTextCompare) Then
                    If arrValueTypes(iCounter) = REG_SZ Then
                        oReg.GetStringValue(HIVE, sKeyRoot, arrValueNames(iCounter), sKeyValue)
                        If Not (sKeyValue = "") Then
                            sDisplayValue = sKeyValue
                            ' Square brackets become parentheses, e.g. "Foo [x64]" becomes "Foo
                            ' (x64)".
                            sDisplayValue = Replace(sDisplayValue, "[", "(")
                            sDisplayValue = Replace(sDisplayValue, "]", ")")
                        End If
                    End If
                ElseIf InStr(1, arrValueNames(iCounter), "DisplayVersion", vbTextCompare) Then
                    If arrValueTypes(iCounter) = REG_SZ Then
                        oReg.GetStringValue(HIVE, sKeyRoot, arrValueNames(iCounter), sKeyValue)
                        If Not (sKeyValue = "") Then
                            sDisplayVersion = sKeyValue
                        End If
                    End If
                End If
                ' Checked after every value, so the function returns as soon as both parts are
                ' known, e.g. "Foo (x64) ( Version: 2.0)".
                If Not (sDisplayValue = "") And Not (sDisplayVersion = "") Then
                    getProgNameAndVersion = sDisplayValue & " ( Version: " & sDisplayVersion & ")"
                    Exit Function
                End If
            Next
            ' A name without a version is returned alone. A version without a name gives Nothing,
            ' which listInstalledProgs skips.
            If Not (sDisplayValue = "") Then
                getProgNameAndVersion = sDisplayValue
            End If
        End If
    End Function
End Class
