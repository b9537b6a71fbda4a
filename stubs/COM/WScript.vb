' Stand-ins for the COM objects "WScript.Shell" (registry part) and "WScript.Network", which
' CreateObject finds here by their ProgId. The registry is Microsoft.Win32.Registry (Mono keeps it on disk).
Imports Microsoft.Win32

<Runtime.InteropServices.ProgId("WScript.Shell")>
Public Class WshShell

    ''' <summary>Splits "HKLM\Key\Sub\Value" into the root key, the subkey path and the value name ("" for a key's default value).</summary>
    Friend Shared Function Split(ByVal path As String, ByRef subKey As String, ByRef valueName As String) As RegistryKey
        Dim i As Integer = path.IndexOf("\"c)
        If i < 0 Then Throw New ArgumentException("Invalid root in registry key """ & path & """.")
        Dim root As RegistryKey
        Select Case path.Substring(0, i).ToUpperInvariant()
            Case "HKLM", "HKEY_LOCAL_MACHINE" : root = Registry.LocalMachine
            Case "HKCU", "HKEY_CURRENT_USER" : root = Registry.CurrentUser
            Case "HKCR", "HKEY_CLASSES_ROOT" : root = Registry.ClassesRoot
            Case "HKU", "HKEY_USERS" : root = Registry.Users
            Case "HKCC", "HKEY_CURRENT_CONFIG" : root = Registry.CurrentConfig
            Case Else : Throw New ArgumentException("Invalid root in registry key """ & path & """.")
        End Select
        Dim last As Integer = path.LastIndexOf("\"c)
        subKey = path.Substring(i + 1, Math.Max(0, last - i - 1))
        valueName = path.Substring(last + 1)
        Return root
    End Function

    Public Function RegRead(ByVal Name As String) As Object
        Dim subKey As String = Nothing, valueName As String = Nothing
        Dim root As RegistryKey = Split(Name, subKey, valueName)
        Using key As RegistryKey = If(subKey = "", root, root.OpenSubKey(subKey))
            Dim value As Object = If(key Is Nothing, Nothing, key.GetValue(valueName))
            If value Is Nothing Then Throw New IO.IOException("Unable to open registry key """ & Name & """ for reading.")
            Return value
        End Using
    End Function

    Public Sub RegWrite(ByVal Name As String, ByVal Value As Object, Optional ByVal Type As String = "REG_SZ")
        Dim subKey As String = Nothing, valueName As String = Nothing
        Dim root As RegistryKey = Split(Name, subKey, valueName)
        Using key As RegistryKey = root.CreateSubKey(subKey)
            Select Case UCase(Type)
                Case "REG_DWORD" : key.SetValue(valueName, CInt(Value), RegistryValueKind.DWord)
                Case "REG_EXPAND_SZ" : key.SetValue(valueName, CStr(Value), RegistryValueKind.ExpandString)
                Case Else : key.SetValue(valueName, CStr(Value), RegistryValueKind.String)
            End Select
        End Using
    End Sub

    ''' <summary>A name ending in "\" deletes that key, any other name deletes the value.</summary>
    Public Sub RegDelete(ByVal Name As String)
        Dim subKey As String = Nothing, valueName As String = Nothing
        Dim root As RegistryKey = Split(Name, subKey, valueName)
        If valueName = "" Then
            root.DeleteSubKey(subKey)
        Else
            Using key As RegistryKey = root.OpenSubKey(subKey, True)
                If key Is Nothing Then Throw New IO.IOException("Unable to remove registry key """ & Name & """.")
                key.DeleteValue(valueName)
            End Using
        End If
    End Sub
End Class

<Runtime.InteropServices.ProgId("WScript.Network")>
Public Class WshNetwork
    Public ReadOnly Property ComputerName As String
        Get
            Return Environment.MachineName
        End Get
    End Property
End Class
