Imports Microsoft.Win32

' PluginEngine reads HKLM\Software\PelveNia\Plugins\<Category>\<Name> = <dll path>.
Public Class PluginEngineTests
  Private Const Category As String = "TestCategory"

  Private Shared Sub Register(name As String, path As String)
    Using key = Registry.LocalMachine.CreateSubKey("Software\PelveNia\Plugins\" & Category)
      key.SetValue(name, path)
    End Using
  End Sub

  Private Shared Sub Unregister()
    Registry.LocalMachine.DeleteSubKeyTree("Software\PelveNia\Plugins\" & Category, False)
  End Sub

  <Fact>
  Public Sub PathThatDoesNotLoadRaisesPluginNotAddedAndLoadingGoesOn()
    Register("Broken", "/nonexistent/Broken.dll")
    Try
      Dim engine As New PluginEngine
      Dim notAdded As New List(Of String)
      AddHandler engine.pluginNotAdded, Sub(p, t) notAdded.Add(p)
      Assert.True(engine.LoadPlugins())
      Assert.Contains("/nonexistent/Broken.dll", notAdded)
      Assert.Equal(Category, engine.GetPluginCategory("Broken"), ignoreCase:=True) ' Mono keeps key names lower-case
      Assert.Equal("Other", engine.GetPluginCategory("NoSuchPlugin"))
    Finally
      Unregister()
    End Try
  End Sub
End Class
