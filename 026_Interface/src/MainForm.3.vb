Imports AssetMgmt.Common
Imports System.Windows.Forms
Imports Janus.Windows.GridEX
Imports System.ServiceProcess
Imports AssetMgmt.Common.Common
Imports System.Net.Mail
Imports System.Security
Imports System.Data.SqlClient
Imports System.Xml.Serialization
Imports PluginMGMT
Imports AssetMgmt.Importer.UI.ObjectCategory
Imports Microsoft.Win32
Imports PluginMGMT.DBLogging
Imports ImportConfiguration

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

End Class
