Imports System.Data.OleDb
Imports System.Drawing
Imports System.Environment
Imports Notifications
Imports DBLogging
Imports PluginMGMT
Imports PelveNia.Common

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region " Variables "
    #Region " NetServices Library BUGs "
    #End Region

#Region " Environment Variables"
    ''' <summary>
    ''' WithEvents lets handlers bind to this engine's events through Handles clauses. The other
    ''' engine objects below are plain fields, so their events cannot be handled that way.
    ''' </summary>
    Private WithEvents PluginMgmtObj As New PluginMGMT.PluginEngine
    Private NotifProcEngObj As New Notifications.NotifClasses.ProcessEngine
    Private EmailNotifObj As New Notifications.NotifClasses.EMail
    Private SMSNotifObj As New Notifications.NotifClasses.SMS
    Private NETSENDNotifObj As New Notifications.NotifClasses.NETSEND
    Private ScriptNotifObj As New Notifications.NotifClasses.Script
    Private ImportConfigurationsObj As New AddOn.ImportConfiguration
    Private AssetMgmtObj As New AddOn.AssetMgmt
    Dim cVNC As New PelveNia.Common.clsVNC
    ''' <summary>
    ''' Starts False, so a freshly opened form reports nothing to save.
    ''' </summary>
    Private NeedSaving As Boolean = False

    Private RunAfterCheck As Boolean = False

    ''' <summary>
    ''' Starts True. It has to be cleared once setup ends, or any code that checks it keeps treating
    ''' the form as still loading.
    ''' </summary>
    Private bLoading As Boolean = True
    Private IsLiceanceValid As Boolean = False


#End Region

#End Region

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' MyBase.New must run first. Instance field initializers run right after it and before
    ''' InitializeComponent, so the notification, plugin and add-on objects above already exist when
    ''' the controls are created.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Other managed objects are released only on an explicit Dispose. On the finalizer path
        ' they may already be gone.
        If disposing Then
            ' components stays Nothing when the designer added no disposable components, so the
            ' check avoids a NullReferenceException.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' Runs whether or not components exists, so the form's own window handle is always
        ' released.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer

#End Region

#Region " Tab 6. Notifications "
    #Region " 1. General "
#End Region

#Region " 2. SMS "
#End Region

#Region " 3. Database Logging "

#End Region

#Region " 4. Script "
#End Region

#End Region

End Class
