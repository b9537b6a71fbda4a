' Stand-in for Visual Basic's GetObject with the monikers the code uses, which always throw under Mono:
' "winmgmts:..." (WMI, answered by the System.Management stand-in), "winmgmts:...:StdRegProv" (the
' registry) and "WinNT://host/Group" (the members of the local group of that name in /etc/group).
' Being a module member in the global namespace, it is found before Microsoft.VisualBasic's GetObject.
Imports System.Dynamic
Imports System.Management
Imports Microsoft.Win32

Public Module Monikers
    Public Function GetObject(Optional ByVal PathName As String = Nothing, Optional ByVal [Class] As String = Nothing) As Object
        If PathName IsNot Nothing AndAlso PathName.StartsWith("winmgmts:", StringComparison.OrdinalIgnoreCase) Then
            If PathName.EndsWith(":StdRegProv", StringComparison.OrdinalIgnoreCase) Then Return New StdRegProv
            Return New SWbemServices
        End If
        If PathName IsNot Nothing AndAlso PathName.StartsWith("WinNT://", StringComparison.OrdinalIgnoreCase) Then
            Return New WinNTGroup(PathName.Substring(8).Split("/"c).Last().Split(","c)(0))
        End If
        Return Interaction.GetObject(PathName, [Class])
    End Function
End Module

''' <summary>The WMI service object: ExecQuery and InstancesOf give objects whose properties are read late-bound.</summary>
Public Class SWbemServices
    Public Function ExecQuery(ByVal Query As String, Optional ByVal QueryLanguage As String = "WQL", Optional ByVal Flags As Integer = 0) As List(Of Object)
        Dim items As New List(Of Object)
        For Each o As ManagementObject In New ManagementObjectSearcher(Query).Get()
            items.Add(New SWbemObject(o))
        Next
        Return items
    End Function

    Public Function InstancesOf(ByVal [Class] As String) As List(Of Object)
        Return ExecQuery("SELECT * FROM " & [Class])
    End Function
End Class

Public Class SWbemObject
    Inherits DynamicObject
    Private ReadOnly mObject As ManagementObject
    Friend Sub New(ByVal o As ManagementObject)
        mObject = o
    End Sub
    Public Overrides Function TryGetMember(ByVal binder As GetMemberBinder, ByRef result As Object) As Boolean
        If Not mObject.Properties.Cast(Of PropertyData).Any(Function(p) String.Equals(p.Name, binder.Name, StringComparison.OrdinalIgnoreCase)) Then Return False
        result = mObject(binder.Name)
        Return True
    End Function
End Class

''' <summary>WMI's registry provider: EnumKey, EnumValues, GetStringValue; 0 on success, 2 when the key or value is missing.</summary>
Public Class StdRegProv
    Private Shared Function Open(ByVal hDefKey As Object, ByVal sSubKeyName As String) As RegistryKey
        Select Case CLng(hDefKey) And &HFFFFFFFFL
            Case &H80000000L : Return Registry.ClassesRoot.OpenSubKey(sSubKeyName)
            Case &H80000001L : Return Registry.CurrentUser.OpenSubKey(sSubKeyName)
            Case &H80000003L : Return Registry.Users.OpenSubKey(sSubKeyName)
            Case Else : Return Registry.LocalMachine.OpenSubKey(sSubKeyName)
        End Select
    End Function

    Public Function EnumKey(ByVal hDefKey As Object, ByVal sSubKeyName As String, ByRef sNames As Object) As Integer
        Using key As RegistryKey = Open(hDefKey, sSubKeyName)
            If key Is Nothing Then Return 2
            Dim names As String() = key.GetSubKeyNames()
            sNames = If(names.Length = 0, Nothing, names)
        End Using
        Return 0
    End Function

    ''' <summary>Types as WMI gives them: 1 REG_SZ, 2 REG_EXPAND_SZ, 3 REG_BINARY, 4 REG_DWORD, 7 REG_MULTI_SZ, 11 REG_QWORD.</summary>
    Public Function EnumValues(ByVal hDefKey As Object, ByVal sSubKeyName As String, ByRef sNames As Object, ByRef Types As Object) As Integer
        Using key As RegistryKey = Open(hDefKey, sSubKeyName)
            If key Is Nothing Then Return 2
            Dim names As String() = key.GetValueNames()
            If names.Length = 0 Then Return 0
            sNames = names
            Types = names.Select(Function(n) CInt(key.GetValueKind(n))).ToArray()
        End Using
        Return 0
    End Function

    Public Function GetStringValue(ByVal hDefKey As Object, ByVal sSubKeyName As String, ByVal sValueName As String, ByRef sValue As Object) As Integer
        Using key As RegistryKey = Open(hDefKey, sSubKeyName)
            Dim value As Object = If(key Is Nothing, Nothing, key.GetValue(sValueName))
            If value Is Nothing Then Return 2
            sValue = value.ToString()
        End Using
        Return 0
    End Function
End Class

''' <summary>An ADSI local group: its members from /etc/group (and the users whose primary group it is); Add and Remove run gpasswd.</summary>
Public Class WinNTGroup
    Private ReadOnly mName As String, mGid As String, mMembers As String

    Friend Sub New(ByVal name As String)
        For Each line As String In IO.File.ReadAllLines("/etc/group")
            Dim f As String() = line.Split(":"c)
            If f.Length >= 4 AndAlso String.Equals(f(0), name, StringComparison.OrdinalIgnoreCase) Then
                mName = f(0) : mGid = f(2) : mMembers = f(3)
                Exit Sub
            End If
        Next
        Throw New Runtime.InteropServices.COMException("The group name could not be found.", &H80070560)
    End Sub

    Public ReadOnly Property Name As String
        Get
            Return mName
        End Get
    End Property

    Public ReadOnly Property Members As List(Of WinNTUser)
        Get
            Dim names As New List(Of String)(mMembers.Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries))
            For Each line As String In IO.File.ReadAllLines("/etc/passwd")
                Dim f As String() = line.Split(":"c)
                If f.Length >= 4 AndAlso f(3) = mGid AndAlso Not names.Contains(f(0)) Then names.Add(f(0))
            Next
            Return names.Select(Function(n) New WinNTUser(n)).ToList()
        End Get
    End Property

    Public Sub Add(ByVal bstrNewItem As String)
        Gpasswd("-a", bstrNewItem)
    End Sub

    Public Sub Remove(ByVal bstrItemToBeRemoved As String)
        Gpasswd("-d", bstrItemToBeRemoved)
    End Sub

    ''' <summary>The user is the last part of a "WinNT://host/user" path.</summary>
    Private Sub Gpasswd(ByVal action As String, ByVal path As String)
        Dim user As String = path.TrimEnd("/"c).Split("/"c).Last()
        Dim psi As New Diagnostics.ProcessStartInfo("gpasswd", action & " " & user & " " & mName) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
        Using p As Diagnostics.Process = Diagnostics.Process.Start(psi)
            Dim err As String = p.StandardError.ReadToEnd()
            p.WaitForExit()
            If p.ExitCode <> 0 Then Throw New Runtime.InteropServices.COMException(err.Trim(), &H80004005)
        End Using
    End Sub
End Class

Public Class WinNTUser
    Public ReadOnly Property Name As String
    Friend Sub New(ByVal name As String)
        Me.Name = name
    End Sub
End Class
