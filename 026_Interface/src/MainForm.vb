' Declares part of the main form's state: an array of Janus tab pages, a plugin identifier, import
' and export file names, and a logger service reference. None is given an initial value, so
' PluginID starts at zero and the rest at Nothing.
Imports [Interface].Mail
Imports PluginMGMT
Imports DBLogging
Imports [Interface].Common.CommandLine
Imports [Interface].Common
Imports AssetMgmt
Imports Notifications.NotifClasses

Partial Public Class MainForm

#Region "Varibales declarations"

    Private P() As Janus.Windows.UI.Tab.UITabPage
    Dim PluginID As Integer

    'Notification Objects


    'ImportConfiguration

    Private ImportFile, ExportFile As String

    Private objHMLogger As HMLogger.Service

#End Region

    'To check for liceance 
End Class
