''' <summary>
''' Under HKLM\Software\PelveNia\Plugins, each subkey is a category and each value maps a
''' plugin name to its assembly path.
''' </summary>
Public Class PluginEngine
#Region "pluginAdded"
  ''' <summary>
  ''' Both events carry the assembly file path and the type name that was requested.
  ''' </summary>
  Public Event pluginNotAdded(ByVal oPath As String, ByVal oType As String)
  Public Event pluginAdded(ByVal oPath As String, ByVal oType As String)
#End Region
  ''' <summary>
  ''' Only LoadPlugins fills this list, and nothing clears it, so calling LoadPlugins twice adds
  ''' each plugin again.
  ''' </summary>
  Dim cPicPlugins As New IPlugin_Collection
  Public ReadOnly Property plugins() As IPlugin_Collection
    Get
      Return cPicPlugins
    End Get
  End Property

  ''' <summary>
  ''' Walks each category subkey under the plugins registry key, where each value maps a plugin name
  ''' to an assembly path. It creates HM_Plugin.CheckPlugin from each path, names it and adds it. A
  ''' plugin that fails raises pluginNotAdded, and the loop goes on. False comes only from errors
  ''' outside the inner Try, such as a missing root key, whose Nothing throws at GetSubKeyNames. It
  ''' returns True even when every plugin failed.
  ''' </summary>
  Public Function LoadPlugins() As Boolean
    Dim sPath As String
    Dim sType As String
    Try

      sType = "HM_Plugin.CheckPlugin"
      Dim RKey As Microsoft.Win32.RegistryKey
      RKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\\PelveNia\\Plugins\\")
      Dim mySubKeys() As String = RKey.GetSubKeyNames()
      Dim c As Integer
      Dim PluginKeyName As String
      Dim Key As Microsoft.Win32.RegistryKey

      For c = 0 To mySubKeys.Length - 1

        Key = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\\PelveNia\\Plugins\\" & mySubKeys(c) & "\\")
        Dim myPlugins() As String = Key.GetValueNames()

        For Each PluginKeyName In myPlugins

          sPath = CType(Key.GetValue(PluginKeyName), String)

          Dim oHandle As System.Runtime.Remoting.ObjectHandle
          Dim oPlugin As Check_Plugin

          Try
            ' CreateInstanceFrom loads the assembly from the file path and returns a handle. If
            ' the created type does not implement Check_Plugin, the CType throws and the Catch
            ' below handles it.
            oHandle = System.Activator.CreateInstanceFrom(sPath, sType)
            oPlugin = CType(oHandle.Unwrap, Check_Plugin)
            ' The registry value name replaces whatever name the plugin set. Two values pointing
            ' at one DLL therefore give two instances with different names.
            oPlugin.Name = PluginKeyName
            cPicPlugins.add(oPlugin)
            RaiseEvent pluginAdded(sPath, sType)
          Catch ex As System.Exception
            RaiseEvent pluginNotAdded(sPath, sType)
          End Try
        Next
      Next
      Return True
    Catch ex As Exception
      Return False
    End Try
  End Function


  ''' <summary>
  ''' Unlike LoadPlugins, this reads values on the root key itself, not in the category subkeys. It
  ''' builds a fresh instance for the first matching name and returns its FieldsList. If nothing
  ''' matches, or the root key fails, control falls off the end and the function returns Nothing.
  ''' </summary>
  Public Function LoadPluginTableFields(ByVal pluginName As String) As String(,)
    Dim sPath As String
    Dim sType As String
    Try

      sType = "HM_Plugin.CheckPlugin"
      Dim RKey As Microsoft.Win32.RegistryKey
      RKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\\PelveNia\\Plugins\\")

      Dim myPluginValues() As String = RKey.GetValueNames()
      Dim PluginKeyName As String

        For Each PluginKeyName In myPluginValues

          If PluginKeyName = pluginName Then
            sPath = CType(RKey.GetValue(PluginKeyName), String)

            Dim oHandle As System.Runtime.Remoting.ObjectHandle
            Dim oPlugin As Check_Plugin


            Try
              oHandle = System.Activator.CreateInstanceFrom(sPath, sType)
              oPlugin = CType(oHandle.Unwrap, Check_Plugin)
              Return oPlugin.FieldsList
            Catch ex As System.Exception
              RaiseEvent pluginNotAdded(sPath, sType)
            End Try

          End If

        Next


    Catch ex As Exception

    End Try


  End Function

#Region "TextFileLogging"

  Public Function TextFileLogging(ByVal MessageString As String)
    Try

      Dim objFSO
      objFSO = CreateObject("Scripting.FileSystemObject")
      Dim TextFile
      ' FileSystemObject is late-bound through COM. Mode 8 appends, and True creates log.txt in
      ' the application base directory if it is missing.
      TextFile = objFSO.OpenTextFile(AppDomain.CurrentDomain.BaseDirectory & Chr(92) & "log.txt", 8, True)
      ' Each entry is the current time, a CRLF, the message, a CRLF and a dashed separator. Errors
      ' are swallowed, so a logging failure never reaches the caller.
      TextFile.writeline(Now & Chr(13) & Chr(10) & MessageString & Chr(13) & Chr(10) & "------------------------------------------------------------------------")
      TextFile.Close()
    Catch ex As Exception

    End Try
  End Function

#End Region

  ''' <summary>
  ''' Returns the name of the first category subkey holding a value named PluginName, or "Other" if
  ''' none does. There is no Try, so a missing root key throws to the caller.
  ''' </summary>
  Public Function GetPluginCategory(ByVal PluginName As String) As String

    GetPluginCategory = "Other"

    Dim RKey As Microsoft.Win32.RegistryKey
    Dim Key As Microsoft.Win32.RegistryKey
    RKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\\PelveNia\\Plugins\\")
    Dim mySubKeys() As String = RKey.GetSubKeyNames()
    Dim c As Integer
    Dim PluginKeyName As String

    For c = 0 To mySubKeys.Length - 1

      Key = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\\PelveNia\\Plugins\\" & mySubKeys(c) & "\\")
      Dim myPlugins() As String = Key.GetValueNames()

      For Each PluginKeyName In myPlugins
        If PluginKeyName = PluginName Then
          GetPluginCategory = mySubKeys(c).ToString
          Exit Function
        End If
      Next

    Next
  End Function

  ''' <summary>
  ''' Loads the same assembly file twice with Assembly.LoadFrom and creates two
  ''' HM_Plugin.CheckPlugin objects. LoadFrom with one path yields the same loaded assembly, so the
  ''' two instances share the type and its shared state.
  ''' </summary>
  Public Function LoadPluginsMultiInstance() As Boolean
    Dim CheckPluginAssembly(8) As System.Reflection.Assembly
    Dim CheckPluginObject(8) As Object
    Dim CheckPluginClass(8) As Check_Plugin
  Try

      Dim sPath As String
      Dim sType As String
      Dim i As Integer = 0

      sType = "HM_Plugin.CheckPlugin"
      Dim RKey As Microsoft.Win32.RegistryKey
      RKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\\PelveNia\\Plugins\\")

      Dim LoadAss As System.Reflection.Assembly
      Dim LoadAss2 As System.Reflection.Assembly
      Dim Obj As Object
      Dim Obj2 As Object
      Dim myCheckPlugin As Check_Plugin
      Dim myCheckPlugin2 As Check_Plugin
      LoadAss = System.Reflection.Assembly.LoadFrom("D:\PelveNia_3.0\Checks\CheckDisk\bin\CheckDisk.dll")
      Obj = LoadAss.CreateInstance("HM_Plugin.CheckPlugin")
      myCheckPlugin = CType(Obj, Check_Plugin)

      LoadAss2 = System.Reflection.Assembly.LoadFrom("D:\PelveNia_3.0\Checks\CheckDisk\bin\CheckDisk.dll")
      Obj2 = LoadAss2.CreateInstance("HM_Plugin.CheckPlugin")
      myCheckPlugin2 = CType(Obj2, Check_Plugin)
      ' Only the name sets the second instance apart; neither instance is added to plugins.
      myCheckPlugin2.Name = "222"
      RaiseEvent pluginAdded(sPath, sType)

      Return True

    Catch ex As Exception
      Return False
    End Try
  End Function

End Class
