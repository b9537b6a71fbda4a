''' <summary>
''' Installs and uninstalls plugin DLLs. Each plugin is recorded as a registry value under
''' Plugins\category\name, holding the path of its DLL in the Checks folder beside the executable.
''' Both methods report the outcome through the ByRef Status text as well as the Boolean result.
''' </summary>
Public Class clsAddRemovePlugin
    Private SoftwarePath As String = "HKEY_LOCAL_MACHINE\SOFTWARE\PelveNia\Plugins"
    Private PluginFolder As String = "Checks"

    Public Function AddPlugin(ByVal PluginName As String, ByVal PluginCategory As String, ByVal PluginDLL As String, ByRef Status As String) As Boolean
        Dim IsENtryExist As Boolean
        Dim DestDLLPath As String
        Dim DestEntryPath As String
        AddPlugin = False
        DestDLLPath = System.Windows.Forms.Application.StartupPath & "\" & PluginFolder & "\" & System.IO.Path.GetFileName(PluginDLL)
        ' An existing registry entry blocks the add, so a name is registered only once per
        ' category.
        IsENtryExist = RegFunctions.ExistValue("SOFTWARE\\PelveNia\\Plugins\\" & PluginCategory, PluginName)
        If Not IsENtryExist Then
            'Copy DLL to check folder if not exist overwrite
            If System.IO.File.Exists(DestDLLPath) Then
                ' File.Copy without overwrite throws when the target exists, so a same-named file
                ' is deleted first. Copy errors are not caught here and reach the caller.
                System.IO.File.Delete(DestDLLPath)
            End If
            System.IO.File.Copy(PluginDLL, DestDLLPath)
            DestEntryPath = SoftwarePath & "\" & PluginCategory & "\" & PluginName
            Call WriteStringValue(DestEntryPath, DestDLLPath)
            Status = "Plugin " & PluginName & " added successfully"
            AddPlugin = True
        Else
            Status = "Plugin " & PluginName & " already exist in PelveNia"
        End If
    End Function

    Public Function RemovePlugin(ByVal PluginName As String, ByVal PluginCategory As String, ByRef Status As String) As Boolean
        Dim DLLPath As String
        Dim KeyToDelete As String
        RemovePlugin = False
        Call ReadValue(SoftwarePath & "\" & PluginCategory & "\" & PluginName, DLLPath)
        ' The registry value is removed only while the DLL it points to still exists, and the DLL
        ' file itself stays in place.
        If System.IO.File.Exists(DLLPath) Then
            KeyToDelete = SoftwarePath & "\" & PluginCategory & "\" & PluginName
            If deleteValue(KeyToDelete) Then
                RemovePlugin = True
                Status = "Plugin " & PluginName & " removed successfully from the System"
            Else
                Status = "Error while trying to remove plugin & " & PluginName
            End If
        Else
            Status = "Plugin DLL does not exist in Check folder"
        End If
    End Function
End Class
