Imports PelveNia.Common

''' <summary>
''' Applies a configuration file that the import add-on downloaded from the server: each settings
''' section it holds goes into its store, then its Actions run. Once the service has started
''' (DoReset), the running checks restart so the new settings take effect.
''' </summary>
Public Class Importer

    Public Shared Sub ImportConfiguration(ByVal FileName As String)
        Try
            Dim Doc As New Xml.XmlDocument
            Doc.XmlResolver = Nothing
            Doc.Load(FileName)

            If NotifProcEngObj.ImportParameters(Doc) Then NotifProcEngObj.SaveParameters()
            If EmailNotifObj.ImportParameters(Doc) Then EmailNotifObj.SaveParameters()
            If SMSNotifObj.ImportParameter(Doc) Then SMSNotifObj.SaveParameters()
            If NETSENDNotifObj.ImportParameters(Doc) Then NETSENDNotifObj.SaveParameters()
            If ScriptNotifObj.ImportParameters(Doc) Then ScriptNotifObj.SaveParameters()

            ' A plug-in or add-on whose section is missing keeps its settings.
            If Not PluginMgmtObj Is Nothing Then
                For id As Integer = 0 To PluginMgmtObj.Plugins.Count - 1
                    PluginMgmtObj.Plugins.Item(id).ImportParameters(FileName)
                Next
            End If
            If Not objAssetMgmt Is Nothing Then objAssetMgmt.ImportParameters(FileName)
            If Not objImportConfig Is Nothing Then objImportConfig.ImportParameters(FileName)
            Using objVNC As New clsVNC
                If objVNC.Import(FileName) Then objVNC.WriteParameters()
            End Using

            Dim act As New ActionManager
            act.ReadActions(Doc)
            act.PerformAction()

            If DoReset Then
                If Not PluginMgmtObj Is Nothing Then
                    For id As Integer = 0 To PluginMgmtObj.Plugins.Count - 1
                        PluginMgmtObj.Plugins.Item(id).StopCheck()
                        If clsFeatureLockUnlock.CheckFeature(PluginMgmtObj.Plugins.Item(id).Name) Then PluginMgmtObj.Plugins.Item(id).StartCheck()
                    Next
                End If
                If Not objAssetMgmt Is Nothing Then
                    objAssetMgmt.StopCheck()
                    objAssetMgmt.StartCheck()
                End If
                If Not objImportConfig Is Nothing Then
                    AddOn.ImportConfiguration.StopCheck()
                    AddOn.ImportConfiguration.StartCheck()
                End If
            End If
        Catch ex As Exception
            TextFileLogging("Importer: " & ex.ToString)
        End Try
    End Sub

End Class
