Imports System
Imports System.Net.Sockets
Imports Microsoft.Win32
Imports System.ServiceProcess
Imports System.Security.Cryptography
Imports System.Configuration
Imports System.io
Imports System.Threading
Imports Janus.Windows.UI.Dock

Imports System.IO.Ports
Imports System.IO.Ports.SerialPort
Imports System.Management

Imports System.Data.Odbc

Imports System.Data.OleDb
Imports System.Data.SqlClient

Imports [Interface].Classes
Imports System.Resources
Imports Janus.Windows.GridEX

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'NOTE: the following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(MainForm))
        Me.UiPanelManager1 = New Janus.Windows.UI.Dock.UIPanelManager(Me.components)
        Me.smallimageList = New System.Windows.Forms.ImageList(Me.components)
        Me.largeImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.uipNavigator = New Janus.Windows.UI.Dock.UIPanelGroup()
        Me.uipGeneral = New Janus.Windows.UI.Dock.UIPanel()
        Me.uipMailContainer = New Janus.Windows.UI.Dock.UIPanelInnerContainer()
        Me.tvGeneral = New System.Windows.Forms.TreeView()
        Me.uipNotification = New Janus.Windows.UI.Dock.UIPanel()
        Me.uipContactsContainer = New Janus.Windows.UI.Dock.UIPanelInnerContainer()
        Me.tvNotification = New System.Windows.Forms.TreeView()
        Me.uipCheckPlugins = New Janus.Windows.UI.Dock.UIPanel()
        Me.uipCalendarContainer = New Janus.Windows.UI.Dock.UIPanelInnerContainer()
        Me.tvPlugin = New System.Windows.Forms.TreeView()
        Me.PluginImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.uiAddOn = New Janus.Windows.UI.Dock.UIPanel()
        Me.uiAddOnContainer = New Janus.Windows.UI.Dock.UIPanelInnerContainer()
        Me.tvAddOn = New System.Windows.Forms.TreeView()
        Me.uipContent = New Janus.Windows.UI.Dock.UIPanel()
        Me.uipContentContainer = New Janus.Windows.UI.Dock.UIPanelInnerContainer()
        Me.TabControl1 = New Janus.Windows.UI.Tab.UITab()
        Me.Startup = New Janus.Windows.UI.Tab.UITabPage()
        Me.GroupBox14 = New Janus.Windows.EditControls.UIGroupBox()
        Me.StartUPCheckBox = New Janus.Windows.EditControls.UICheckBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.TabSoftware = New Janus.Windows.UI.Tab.UITabPage()
        Me.UiGroupBox20 = New Janus.Windows.EditControls.UIGroupBox()
        Me.lblSoftwareWail = New System.Windows.Forms.Label()
        Me.dgSoftware = New Janus.Windows.GridEX.GridEX()
        Me.SMS = New Janus.Windows.UI.Tab.UITabPage()
        Me.UiGroupBox3 = New Janus.Windows.EditControls.UIGroupBox()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.btnRegisterToClickatell = New Janus.Windows.EditControls.UIButton()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.SMSNotificationUserName = New Janus.Windows.GridEX.EditControls.EditBox()
        Me.SMSNotificationAPIID = New Janus.Windows.GridEX.EditControls.EditBox()
        Me.SMSNotificationPassword = New Janus.Windows.GridEX.EditControls.EditBox()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.SMSNotificationEnabled = New Janus.Windows.EditControls.UICheckBox()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.Button3 = New Janus.Windows.EditControls.UIButton()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.SMSNotificationReceiver = New Janus.Windows.GridEX.EditControls.EditBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.DatabaseLogging = New Janus.Windows.UI.Tab.UITabPage()
        Me.UiGroupBox5 = New Janus.Windows.EditControls.UIGroupBox()
        Me.PictureBox6 = New System.Windows.Forms.PictureBox()
        Me.ConfigureDBMS = New Janus.Windows.EditControls.UIButton()
        Me.NoneCheckBox = New Janus.Windows.EditControls.UIRadioButton()
        Me.MySQLCheckBox = New Janus.Windows.EditControls.UIRadioButton()
        Me.MSSQLCheckBox = New Janus.Windows.EditControls.UIRadioButton()
        Me.Script = New Janus.Windows.UI.Tab.UITabPage()
        Me.UiGroupBox6 = New Janus.Windows.EditControls.UIGroupBox()
        Me.ScriptNotificationEnabled = New Janus.Windows.EditControls.UICheckBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.PictureBox4 = New System.Windows.Forms.PictureBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TestScriptNotification = New Janus.Windows.EditControls.UIButton()
        Me.ScriptNotificationArguments = New Janus.Windows.GridEX.EditControls.EditBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.ScriptNotificationPath = New Janus.Windows.GridEX.EditControls.EditBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.NETSEND = New Janus.Windows.UI.Tab.UITabPage()
        Me.NETSEND1 = New Janus.Windows.EditControls.UIGroupBox()
        Me.PictureBox5 = New System.Windows.Forms.PictureBox()
        Me.NETSENDNotificationEnabled = New Janus.Windows.EditControls.UICheckBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Button2 = New Janus.Windows.EditControls.UIButton()
        Me.TextBox4 = New Janus.Windows.GridEX.EditControls.EditBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Email = New Janus.Windows.UI.Tab.UITabPage()
        Me.UiGroupBox1 = New Janus.Windows.EditControls.UIGroupBox()
        Me.EMailNotificationEnabled = New Janus.Windows.EditControls.UICheckBox()
        Me.SMTPAuthentication = New Janus.Windows.EditControls.UICheckBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.Button1 = New Janus.Windows.EditControls.UIButton()
        Me.TxtSMTPServer = New Janus.Windows.GridEX.EditControls.EditBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TxtTo = New Janus.Windows.GridEX.EditControls.EditBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TxtFromName = New Janus.Windows.GridEX.EditControls.EditBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TxtFrom = New Janus.Windows.GridEX.EditControls.EditBox()
        Me.lblUnitsOnOrder = New System.Windows.Forms.Label()
        Me.UiGroupBox4 = New Janus.Windows.EditControls.UIGroupBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.SMTPUsername = New Janus.Windows.GridEX.EditControls.EditBox()
        Me.SMTPPassword = New Janus.Windows.GridEX.EditControls.EditBox()
        Me.ImportExport = New Janus.Windows.UI.Tab.UITabPage()
        Me.UiGroupBox7 = New Janus.Windows.EditControls.UIGroupBox()
        Me.UiGroupBox19 = New Janus.Windows.EditControls.UIGroupBox()
        Me.ImpExp9 = New Janus.Windows.EditControls.UICheckBox()
        Me.ImpExp11 = New Janus.Windows.EditControls.UICheckBox()
        Me.ImpExp10 = New Janus.Windows.EditControls.UICheckBox()
        Me.UiGroupBox11 = New Janus.Windows.EditControls.UIGroupBox()
        Me.RadioButton1 = New Janus.Windows.EditControls.UIRadioButton()
        Me.RadioButton2 = New Janus.Windows.EditControls.UIRadioButton()
        Me.UiGroupBox10 = New Janus.Windows.EditControls.UIGroupBox()
        Me.tvImportExportPlugins = New System.Windows.Forms.TreeView()
        Me.UiGroupBox9 = New Janus.Windows.EditControls.UIGroupBox()
        Me.ImpExp8 = New Janus.Windows.EditControls.UICheckBox()
        Me.ImpExp7 = New Janus.Windows.EditControls.UICheckBox()
        Me.ImpExp6 = New Janus.Windows.EditControls.UICheckBox()
        Me.ImpExp5 = New Janus.Windows.EditControls.UICheckBox()
        Me.Button9 = New Janus.Windows.EditControls.UIButton()
        Me.UiGroupBox8 = New Janus.Windows.EditControls.UIGroupBox()
        Me.ImpExp4 = New Janus.Windows.EditControls.UICheckBox()
        Me.ImpExp3 = New Janus.Windows.EditControls.UICheckBox()
        Me.ImpExp2 = New Janus.Windows.EditControls.UICheckBox()
        Me.ImpExp1 = New Janus.Windows.EditControls.UICheckBox()
        Me.UiTabPage3 = New Janus.Windows.UI.Tab.UITabPage()
        Me.UiGroupBox12 = New Janus.Windows.EditControls.UIGroupBox()
        Me.ComboBox1 = New Janus.Windows.EditControls.UIComboBox()
        Me.SelectNotificationLogFile = New Janus.Windows.EditControls.UIButton()
        Me.LogFileNotification = New Janus.Windows.GridEX.EditControls.EditBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label151 = New System.Windows.Forms.Label()
        Me.RadioButton45 = New Janus.Windows.EditControls.UIRadioButton()
        Me.RadioButton44 = New Janus.Windows.EditControls.UIRadioButton()
        Me.RadioButton43 = New Janus.Windows.EditControls.UIRadioButton()
        Me.UiTabPage10 = New Janus.Windows.UI.Tab.UITabPage()
        Me.GroupBox2 = New Janus.Windows.EditControls.UIGroupBox()
        Me.lblCheckDetails = New Janus.Windows.GridEX.EditControls.EditBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label611 = New System.Windows.Forms.Label()
        Me.Button6 = New Janus.Windows.EditControls.UIButton()
        Me.Button5 = New Janus.Windows.EditControls.UIButton()
        Me.Button7 = New Janus.Windows.EditControls.UIButton()
        Me.Button4 = New Janus.Windows.EditControls.UIButton()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.UiTabPage4 = New Janus.Windows.UI.Tab.UITabPage()
        Me.UiGroupBox13 = New Janus.Windows.EditControls.UIGroupBox()
        Me.Button8 = New Janus.Windows.EditControls.UIButton()
        Me.SetProxyBtn = New Janus.Windows.EditControls.UIButton()
        Me.CheckBox2 = New Janus.Windows.EditControls.UICheckBox()
        Me.CheckForUpdateLabel = New System.Windows.Forms.Label()
        Me.UiVNC = New Janus.Windows.UI.Tab.UITabPage()
        Me.UiGroupBox2 = New Janus.Windows.EditControls.UIGroupBox()
        Me.UiGroupBox14 = New Janus.Windows.EditControls.UIGroupBox()
        Me.btnStopVNCServer = New Janus.Windows.EditControls.UIButton()
        Me.btnStartVNCServer = New Janus.Windows.EditControls.UIButton()
        Me.btnSetVNCPassword = New Janus.Windows.EditControls.UIButton()
        Me.PictureBox7 = New System.Windows.Forms.PictureBox()
        Me.chkStartupVNC = New Janus.Windows.EditControls.UICheckBox()
        Me.txtVNCPassword = New Janus.Windows.GridEX.EditControls.EditBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.UiTabPage2 = New Janus.Windows.UI.Tab.UITabPage()
        Me.PictureBox9 = New System.Windows.Forms.PictureBox()
        Me.UiGroupBox17 = New Janus.Windows.EditControls.UIGroupBox()
        Me.btnRemovePlugin = New Janus.Windows.EditControls.UIButton()
        Me.tvRemovePlugin = New System.Windows.Forms.TreeView()
        Me.UiGroupBox16 = New Janus.Windows.EditControls.UIGroupBox()
        Me.cmbPluginCategory = New Janus.Windows.EditControls.UIComboBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.btnAddPlugin = New Janus.Windows.EditControls.UIButton()
        Me.btnBrowsePluginDLL = New Janus.Windows.EditControls.UIButton()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.txtPluginDLL = New Janus.Windows.GridEX.EditControls.EditBox()
        Me.txtPluginName = New Janus.Windows.GridEX.EditControls.EditBox()
        Me.UiTabPage5 = New Janus.Windows.UI.Tab.UITabPage()
        Me.grpPluginView = New Janus.Windows.EditControls.UIGroupBox()
        Me.tvViewPlugin = New System.Windows.Forms.TreeView()
        Me.UiTabPage6 = New Janus.Windows.UI.Tab.UITabPage()
        Me.UiGroupBox15 = New Janus.Windows.EditControls.UIGroupBox()
        Me.chkImportConfig = New Janus.Windows.EditControls.UICheckBox()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.txtConfigurationName = New Janus.Windows.GridEX.EditControls.EditBox()
        Me.btnImportNow = New Janus.Windows.EditControls.UIButton()
        Me.PictureBox10 = New System.Windows.Forms.PictureBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.txtCheckMinutes = New Janus.Windows.GridEX.EditControls.EditBox()
        Me.chkForceImportAtStartup = New Janus.Windows.EditControls.UICheckBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.UiTabPage7 = New Janus.Windows.UI.Tab.UITabPage()
        Me.UiGroupBox18 = New Janus.Windows.EditControls.UIGroupBox()
        Me.UiGroupBox27 = New Janus.Windows.EditControls.UIGroupBox()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.txtProcessesCheckMinutes = New Janus.Windows.GridEX.EditControls.EditBox()
        Me.chkProcesses = New Janus.Windows.EditControls.UICheckBox()
        Me.UiGroupBox26 = New Janus.Windows.EditControls.UIGroupBox()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.chkMediumValue = New Janus.Windows.EditControls.UICheckBox()
        Me.txtMdValCheckMinutes = New Janus.Windows.GridEX.EditControls.EditBox()
        Me.UiGroupBox25 = New Janus.Windows.EditControls.UIGroupBox()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.txtServicesCheckMinutes = New Janus.Windows.GridEX.EditControls.EditBox()
        Me.chkServices = New Janus.Windows.EditControls.UICheckBox()
        Me.UiGroupBox24 = New Janus.Windows.EditControls.UIGroupBox()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.txtSoftwareCheckMinutes = New Janus.Windows.GridEX.EditControls.EditBox()
        Me.chkSoftware = New Janus.Windows.EditControls.UICheckBox()
        Me.UiGroupBox22 = New Janus.Windows.EditControls.UIGroupBox()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.chkHardware = New Janus.Windows.EditControls.UICheckBox()
        Me.txtHardwareCheckMinutes = New Janus.Windows.GridEX.EditControls.EditBox()
        Me.PictureBox8 = New System.Windows.Forms.PictureBox()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.chkEnableAll = New Janus.Windows.EditControls.UICheckBox()
        Me.TabHardware = New Janus.Windows.UI.Tab.UITabPage()
        Me.UiGroupBox21 = New Janus.Windows.EditControls.UIGroupBox()
        Me.lblHardwareWait = New System.Windows.Forms.Label()
        Me.dgHardware = New Janus.Windows.GridEX.GridEX()
        Me.TabWebService = New Janus.Windows.UI.Tab.UITabPage()
        Me.UiGroupBox23 = New Janus.Windows.EditControls.UIGroupBox()
        Me.UiGroupBox31 = New Janus.Windows.EditControls.UIGroupBox()
        Me.Label52 = New System.Windows.Forms.Label()
        Me.Label50 = New System.Windows.Forms.Label()
        Me.Label53 = New System.Windows.Forms.Label()
        Me.txtCompNamePrefix = New Janus.Windows.GridEX.EditControls.EditBox()
        Me.Label54 = New System.Windows.Forms.Label()
        Me.txtCompNameAlias = New Janus.Windows.GridEX.EditControls.EditBox()
        Me.btnWebServiceSaveConfiguration = New Janus.Windows.EditControls.UIButton()
        Me.btnWebServiceSetProxy = New Janus.Windows.EditControls.UIButton()
        Me.btnTestWebService = New Janus.Windows.EditControls.UIButton()
        Me.PictureBox11 = New System.Windows.Forms.PictureBox()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.txtServerName = New Janus.Windows.GridEX.EditControls.EditBox()
        Me.TabRegistration = New Janus.Windows.UI.Tab.UITabPage()
        Me.UiGroupBox28 = New Janus.Windows.EditControls.UIGroupBox()
        Me.grpEULA = New Janus.Windows.EditControls.UIGroupBox()
        Me.txtEULA = New Janus.Windows.GridEX.EditControls.EditBox()
        Me.btnIAgree = New Janus.Windows.EditControls.UIButton()
        Me.btnIDonotAgree = New Janus.Windows.EditControls.UIButton()
        Me.Label47 = New System.Windows.Forms.Label()
        Me.lnkEULA = New System.Windows.Forms.LinkLabel()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.btnRegistrationGetKey2 = New Janus.Windows.EditControls.UIButton()
        Me.txtRegistrationKey2 = New Janus.Windows.GridEX.EditControls.EditBox()
        Me.txtRegistrationKey1 = New Janus.Windows.GridEX.EditControls.EditBox()
        Me.txtRegistrationEmail = New Janus.Windows.GridEX.EditControls.EditBox()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.btnRegistrationSubmit = New Janus.Windows.EditControls.UIButton()
        Me.txtRegistrationCompanyName = New Janus.Windows.GridEX.EditControls.EditBox()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.lblRegistrationStatus = New System.Windows.Forms.Label()
        Me.UiTabPage8 = New Janus.Windows.UI.Tab.UITabPage()
        Me.UiGroupBox29 = New Janus.Windows.EditControls.UIGroupBox()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.txtTroubleTicketNote = New Janus.Windows.GridEX.EditControls.EditBox()
        Me.btnTroubleTicketSend = New Janus.Windows.EditControls.UIButton()
        Me.Label51 = New System.Windows.Forms.Label()
        Me.UiTabPage9 = New Janus.Windows.UI.Tab.UITabPage()
        Me.UiGroupBox30 = New Janus.Windows.EditControls.UIGroupBox()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.Label48 = New System.Windows.Forms.Label()
        Me.lnkPelveNiaWeb = New System.Windows.Forms.LinkLabel()
        Me.uipExtraContainer = New Janus.Windows.UI.Dock.UIPanelInnerContainer()
        Me.UiTabPage1 = New Janus.Windows.UI.Tab.UITabPage()
        Me.jsgProducts = New Janus.Windows.GridEX.GridEX()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.SaveFileDialog2 = New System.Windows.Forms.SaveFileDialog()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.lblRegistrationMessage = New System.Windows.Forms.Label()
        Me.Label55 = New System.Windows.Forms.Label()
        CType(Me.UiPanelManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.uipNavigator, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.uipNavigator.SuspendLayout()
        CType(Me.uipGeneral, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.uipGeneral.SuspendLayout()
        Me.uipMailContainer.SuspendLayout()
        CType(Me.uipNotification, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.uipNotification.SuspendLayout()
        Me.uipContactsContainer.SuspendLayout()
        CType(Me.uipCheckPlugins, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.uipCheckPlugins.SuspendLayout()
        Me.uipCalendarContainer.SuspendLayout()
        CType(Me.uiAddOn, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.uiAddOn.SuspendLayout()
        Me.uiAddOnContainer.SuspendLayout()
        CType(Me.uipContent, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.uipContent.SuspendLayout()
        Me.uipContentContainer.SuspendLayout()
        CType(Me.TabControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.Startup.SuspendLayout()
        CType(Me.GroupBox14, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox14.SuspendLayout()
        Me.TabSoftware.SuspendLayout()
        CType(Me.UiGroupBox20, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UiGroupBox20.SuspendLayout()
        CType(Me.dgSoftware, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SMS.SuspendLayout()
        CType(Me.UiGroupBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UiGroupBox3.SuspendLayout()
        Me.DatabaseLogging.SuspendLayout()
        CType(Me.UiGroupBox5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UiGroupBox5.SuspendLayout()
        Me.Script.SuspendLayout()
        CType(Me.UiGroupBox6, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UiGroupBox6.SuspendLayout()
        Me.NETSEND.SuspendLayout()
        CType(Me.NETSEND1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.NETSEND1.SuspendLayout()
        Me.Email.SuspendLayout()
        CType(Me.UiGroupBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UiGroupBox1.SuspendLayout()
        CType(Me.UiGroupBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UiGroupBox4.SuspendLayout()
        Me.ImportExport.SuspendLayout()
        CType(Me.UiGroupBox7, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UiGroupBox7.SuspendLayout()
        CType(Me.UiGroupBox19, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UiGroupBox19.SuspendLayout()
        CType(Me.UiGroupBox11, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UiGroupBox11.SuspendLayout()
        CType(Me.UiGroupBox10, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UiGroupBox10.SuspendLayout()
        CType(Me.UiGroupBox9, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UiGroupBox9.SuspendLayout()
        CType(Me.UiGroupBox8, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UiGroupBox8.SuspendLayout()
        Me.UiTabPage3.SuspendLayout()
        CType(Me.UiGroupBox12, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UiGroupBox12.SuspendLayout()
        Me.UiTabPage10.SuspendLayout()
        CType(Me.GroupBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.UiTabPage4.SuspendLayout()
        CType(Me.UiGroupBox13, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UiGroupBox13.SuspendLayout()
        Me.UiVNC.SuspendLayout()
        CType(Me.UiGroupBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UiGroupBox2.SuspendLayout()
        CType(Me.UiGroupBox14, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UiGroupBox14.SuspendLayout()
        Me.UiTabPage2.SuspendLayout()
        CType(Me.UiGroupBox17, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UiGroupBox17.SuspendLayout()
        CType(Me.UiGroupBox16, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UiGroupBox16.SuspendLayout()
        Me.UiTabPage5.SuspendLayout()
        CType(Me.grpPluginView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpPluginView.SuspendLayout()
        Me.UiTabPage6.SuspendLayout()
        CType(Me.UiGroupBox15, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UiGroupBox15.SuspendLayout()
        Me.UiTabPage7.SuspendLayout()
        CType(Me.UiGroupBox18, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UiGroupBox18.SuspendLayout()
        CType(Me.UiGroupBox27, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UiGroupBox27.SuspendLayout()
        CType(Me.UiGroupBox26, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UiGroupBox26.SuspendLayout()
        CType(Me.UiGroupBox25, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UiGroupBox25.SuspendLayout()
        CType(Me.UiGroupBox24, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UiGroupBox24.SuspendLayout()
        CType(Me.UiGroupBox22, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UiGroupBox22.SuspendLayout()
        Me.TabHardware.SuspendLayout()
        CType(Me.UiGroupBox21, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UiGroupBox21.SuspendLayout()
        CType(Me.dgHardware, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabWebService.SuspendLayout()
        CType(Me.UiGroupBox23, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UiGroupBox23.SuspendLayout()
        CType(Me.UiGroupBox31, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UiGroupBox31.SuspendLayout()
        Me.TabRegistration.SuspendLayout()
        CType(Me.UiGroupBox28, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UiGroupBox28.SuspendLayout()
        CType(Me.grpEULA, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpEULA.SuspendLayout()
        Me.UiTabPage8.SuspendLayout()
        CType(Me.UiGroupBox29, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UiGroupBox29.SuspendLayout()
        Me.UiTabPage9.SuspendLayout()
        CType(Me.UiGroupBox30, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UiGroupBox30.SuspendLayout()
        CType(Me.jsgProducts, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'UiPanelManager1
        '
        Me.UiPanelManager1.ContainerControl = Me
        Me.UiPanelManager1.DefaultPanelSettings.InnerAreaStyle = Janus.Windows.UI.Dock.PanelInnerAreaStyle.UseFormatStyle
        Me.UiPanelManager1.DefaultPanelSettings.TabStateStyles.FormatStyle.FontBold = Janus.Windows.UI.TriState.True
        Me.UiPanelManager1.ImageList = Me.smallimageList
        Me.UiPanelManager1.LargeImageList = Me.largeImageList
        Me.uipNavigator.Id = New System.Guid("c64f93e0-1ed1-4c4d-aceb-d1b0f0d73621")
        Me.uipGeneral.Id = New System.Guid("4a4884f8-b39a-45df-a4e9-3bf63c4dc3f4")
        Me.uipNavigator.Panels.Add(Me.uipGeneral)
        Me.uipNotification.Id = New System.Guid("c9dc631c-6361-4382-a5f4-519a18cfa241")
        Me.uipNavigator.Panels.Add(Me.uipNotification)
        Me.uipCheckPlugins.Id = New System.Guid("bb799814-b296-4ef1-8720-474228f2ba2f")
        Me.uipNavigator.Panels.Add(Me.uipCheckPlugins)
        Me.uiAddOn.Id = New System.Guid("a85bd134-f606-41ca-91e7-7024479dccd8")
        Me.uipNavigator.Panels.Add(Me.uiAddOn)
        Me.UiPanelManager1.Panels.Add(Me.uipNavigator)
        Me.uipContent.Id = New System.Guid("96effdb8-b984-44a6-bb25-21a2dab84428")
        Me.UiPanelManager1.Panels.Add(Me.uipContent)
        UiPanelManager1.BeginPanelInfo()
        UiPanelManager1.AddDockPanelInfo(New System.Guid("c64f93e0-1ed1-4c4d-aceb-d1b0f0d73621"), Janus.Windows.UI.Dock.PanelGroupStyle.OutlookNavigator, Janus.Windows.UI.Dock.PanelDockStyle.Left, True, New System.Drawing.Size(200, 371), True)
        UiPanelManager1.AddDockPanelInfo(New System.Guid("4a4884f8-b39a-45df-a4e9-3bf63c4dc3f4"), New System.Guid("c64f93e0-1ed1-4c4d-aceb-d1b0f0d73621"), 49, True)
        UiPanelManager1.AddDockPanelInfo(New System.Guid("c9dc631c-6361-4382-a5f4-519a18cfa241"), New System.Guid("c64f93e0-1ed1-4c4d-aceb-d1b0f0d73621"), 49, True)
        UiPanelManager1.AddDockPanelInfo(New System.Guid("bb799814-b296-4ef1-8720-474228f2ba2f"), New System.Guid("c64f93e0-1ed1-4c4d-aceb-d1b0f0d73621"), 49, True)
        UiPanelManager1.AddDockPanelInfo(New System.Guid("a85bd134-f606-41ca-91e7-7024479dccd8"), New System.Guid("c64f93e0-1ed1-4c4d-aceb-d1b0f0d73621"), 49, True)
        UiPanelManager1.AddDockPanelInfo(New System.Guid("96effdb8-b984-44a6-bb25-21a2dab84428"), Janus.Windows.UI.Dock.PanelDockStyle.Fill, New System.Drawing.Size(474, 371), True)
        UiPanelManager1.EndPanelInfo()
        '
        'smallimageList
        '
        Me.smallimageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.smallimageList.ImageSize = New System.Drawing.Size(16, 16)
        Me.smallimageList.ImageStream = CType(resources.GetObject("smallimageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.smallimageList.TransparentColor = System.Drawing.Color.Transparent
        '
        'largeImageList
        '
        Me.largeImageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.largeImageList.ImageSize = New System.Drawing.Size(24, 24)
        Me.largeImageList.ImageStream = CType(resources.GetObject("largeImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.largeImageList.TransparentColor = System.Drawing.Color.Transparent
        '
        'uipNavigator
        '
        Me.uipNavigator.CloseButtonVisible = Janus.Windows.UI.InheritableBoolean.False
        Me.uipNavigator.Cursor = System.Windows.Forms.Cursors.VSplit
        Me.uipNavigator.GroupStyle = Janus.Windows.UI.Dock.PanelGroupStyle.OutlookNavigator
        Me.uipNavigator.ImageIndex = 9
        Me.uipNavigator.Location = New System.Drawing.Point(3, 3)
        Me.uipNavigator.Name = "uipNavigator"
        Me.uipNavigator.ShowOutlookNavigatorConfigureMenu = False
        Me.uipNavigator.Size = New System.Drawing.Size(200, 371)
        Me.uipNavigator.StaticGroup = True
        Me.uipNavigator.TabIndex = 18
        Me.uipNavigator.Text = "Outlook Navigator"
        '
        'uipGeneral
        '
        Me.uipGeneral.CaptionDisplayMode = Janus.Windows.UI.Dock.PanelCaptionDisplayMode.TextOnly
        Me.uipGeneral.ImageIndex = 21
        Me.uipGeneral.InnerContainer = Me.uipMailContainer
        Me.uipGeneral.LargeImageIndex = 1
        Me.uipGeneral.Location = New System.Drawing.Point(0, 0)
        Me.uipGeneral.Name = "uipGeneral"
        Me.uipGeneral.Size = New System.Drawing.Size(196, 205)
        Me.uipGeneral.TabIndex = 0
        Me.uipGeneral.Text = "General"
        '
        'uipMailContainer
        '
        Me.uipMailContainer.Controls.Add(Me.tvGeneral)
        Me.uipMailContainer.Location = New System.Drawing.Point(1, 23)
        Me.uipMailContainer.Name = "uipMailContainer"
        Me.uipMailContainer.Size = New System.Drawing.Size(194, 182)
        Me.uipMailContainer.TabIndex = 0
        '
        'tvGeneral
        '
        Me.tvGeneral.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tvGeneral.Cursor = System.Windows.Forms.Cursors.Hand
        Me.tvGeneral.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvGeneral.HideSelection = False
        Me.tvGeneral.ImageList = Me.smallimageList
        Me.tvGeneral.ItemHeight = 24
        Me.tvGeneral.Location = New System.Drawing.Point(0, 0)
        Me.tvGeneral.Name = "tvGeneral"
        Me.tvGeneral.Nodes.AddRange(New System.Windows.Forms.TreeNode() {New System.Windows.Forms.TreeNode("Startup Options", 19, 19), New System.Windows.Forms.TreeNode("Notification Rules", 9, 9), New System.Windows.Forms.TreeNode("Check for update", 6, 6), New System.Windows.Forms.TreeNode("Import/Export", 0, 0), New System.Windows.Forms.TreeNode("Database Logging", 1, 1), New System.Windows.Forms.TreeNode("Add/Remove Plugin", 17, 17), New System.Windows.Forms.TreeNode("Web Service", 22, 22), New System.Windows.Forms.TreeNode("Registration", 21, 21)})
        Me.tvGeneral.ShowLines = False
        Me.tvGeneral.Size = New System.Drawing.Size(194, 182)
        Me.tvGeneral.TabIndex = 2
        '
        'uipNotification
        '
        Me.uipNotification.ImageIndex = 21
        Me.uipNotification.InnerContainer = Me.uipContactsContainer
        Me.uipNotification.LargeImageIndex = 0
        Me.uipNotification.Location = New System.Drawing.Point(0, 0)
        Me.uipNotification.Name = "uipNotification"
        Me.uipNotification.Size = New System.Drawing.Size(196, 205)
        Me.uipNotification.TabIndex = 2
        Me.uipNotification.Text = "Notification Methods"
        '
        'uipContactsContainer
        '
        Me.uipContactsContainer.AutoScroll = True
        Me.uipContactsContainer.Controls.Add(Me.tvNotification)
        Me.uipContactsContainer.Location = New System.Drawing.Point(1, 23)
        Me.uipContactsContainer.Name = "uipContactsContainer"
        Me.uipContactsContainer.Size = New System.Drawing.Size(194, 182)
        Me.uipContactsContainer.TabIndex = 0
        '
        'tvNotification
        '
        Me.tvNotification.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tvNotification.Cursor = System.Windows.Forms.Cursors.Hand
        Me.tvNotification.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvNotification.HideSelection = False
        Me.tvNotification.ImageList = Me.smallimageList
        Me.tvNotification.ItemHeight = 24
        Me.tvNotification.Location = New System.Drawing.Point(0, 0)
        Me.tvNotification.Name = "tvNotification"
        Me.tvNotification.Nodes.AddRange(New System.Windows.Forms.TreeNode() {New System.Windows.Forms.TreeNode("E-Mail", 2, 2), New System.Windows.Forms.TreeNode("SMS", 5, 5), New System.Windows.Forms.TreeNode("NET SEND", 3, 3), New System.Windows.Forms.TreeNode("Script", 4, 4)})
        Me.tvNotification.ShowLines = False
        Me.tvNotification.Size = New System.Drawing.Size(194, 182)
        Me.tvNotification.TabIndex = 3
        '
        'uipCheckPlugins
        '
        Me.uipCheckPlugins.ImageIndex = 21
        Me.uipCheckPlugins.InnerContainer = Me.uipCalendarContainer
        Me.uipCheckPlugins.LargeImageIndex = 2
        Me.uipCheckPlugins.Location = New System.Drawing.Point(0, 0)
        Me.uipCheckPlugins.Name = "uipCheckPlugins"
        Me.uipCheckPlugins.Size = New System.Drawing.Size(196, 205)
        Me.uipCheckPlugins.TabIndex = 1
        Me.uipCheckPlugins.Text = "Check Plugins"
        '
        'uipCalendarContainer
        '
        Me.uipCalendarContainer.AutoScroll = True
        Me.uipCalendarContainer.Controls.Add(Me.tvPlugin)
        Me.uipCalendarContainer.Location = New System.Drawing.Point(1, 23)
        Me.uipCalendarContainer.Name = "uipCalendarContainer"
        Me.uipCalendarContainer.Size = New System.Drawing.Size(194, 182)
        Me.uipCalendarContainer.TabIndex = 0
        '
        'tvPlugin
        '
        Me.tvPlugin.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tvPlugin.Cursor = System.Windows.Forms.Cursors.Hand
        Me.tvPlugin.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvPlugin.HideSelection = False
        Me.tvPlugin.ImageList = Me.PluginImageList
        Me.tvPlugin.ItemHeight = 24
        Me.tvPlugin.Location = New System.Drawing.Point(0, 0)
        Me.tvPlugin.Name = "tvPlugin"
        Me.tvPlugin.Nodes.AddRange(New System.Windows.Forms.TreeNode() {New System.Windows.Forms.TreeNode("Performance Plugis", 2, 2), New System.Windows.Forms.TreeNode("DB Plugins", 1, 1), New System.Windows.Forms.TreeNode("Mail Plugins", 5, 5), New System.Windows.Forms.TreeNode("Connectivity Plugins", 0, 0), New System.Windows.Forms.TreeNode("Security Plugins", 3, 3), New System.Windows.Forms.TreeNode("Other Plugins", 4, 4)})
        Me.tvPlugin.ShowLines = False
        Me.tvPlugin.Size = New System.Drawing.Size(194, 182)
        Me.tvPlugin.TabIndex = 3
        '
        'PluginImageList
        '
        Me.PluginImageList.ImageSize = New System.Drawing.Size(16, 16)
        Me.PluginImageList.ImageStream = CType(resources.GetObject("PluginImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.PluginImageList.TransparentColor = System.Drawing.Color.Transparent
        '
        'uiAddOn
        '
        Me.uiAddOn.ImageIndex = 21
        Me.uiAddOn.InnerContainer = Me.uiAddOnContainer
        Me.uiAddOn.LargeImageIndex = 3
        Me.uiAddOn.Location = New System.Drawing.Point(0, 0)
        Me.uiAddOn.Name = "uiAddOn"
        Me.uiAddOn.Size = New System.Drawing.Size(196, 205)
        Me.uiAddOn.TabIndex = 4
        Me.uiAddOn.Text = "AddOn"
        '
        'uiAddOnContainer
        '
        Me.uiAddOnContainer.Controls.Add(Me.tvAddOn)
        Me.uiAddOnContainer.Location = New System.Drawing.Point(1, 23)
        Me.uiAddOnContainer.Name = "uiAddOnContainer"
        Me.uiAddOnContainer.Size = New System.Drawing.Size(194, 182)
        Me.uiAddOnContainer.TabIndex = 0
        '
        'tvAddOn
        '
        Me.tvAddOn.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tvAddOn.Cursor = System.Windows.Forms.Cursors.Hand
        Me.tvAddOn.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvAddOn.HideSelection = False
        Me.tvAddOn.ImageList = Me.smallimageList
        Me.tvAddOn.ItemHeight = 24
        Me.tvAddOn.Location = New System.Drawing.Point(0, 0)
        Me.tvAddOn.Name = "tvAddOn"
        Me.tvAddOn.Nodes.AddRange(New System.Windows.Forms.TreeNode() {New System.Windows.Forms.TreeNode("VNC", 7, 7), New System.Windows.Forms.TreeNode("Asset MGMT", 16, 16), New System.Windows.Forms.TreeNode("Import Configurations", 18, 18), New System.Windows.Forms.TreeNode("Trouble Ticket", 9, 9)})
        Me.tvAddOn.ShowLines = False
        Me.tvAddOn.Size = New System.Drawing.Size(194, 182)
        Me.tvAddOn.TabIndex = 3
        '
        'uipContent
        '
        Me.uipContent.BorderPanel = Janus.Windows.UI.InheritableBoolean.False
        Me.uipContent.CaptionVisible = Janus.Windows.UI.InheritableBoolean.False
        Me.uipContent.InnerContainer = Me.uipContentContainer
        Me.uipContent.Location = New System.Drawing.Point(203, 3)
        Me.uipContent.Name = "uipContent"
        Me.uipContent.Size = New System.Drawing.Size(474, 371)
        Me.uipContent.TabIndex = 21
        '
        'uipContentContainer
        '
        Me.uipContentContainer.Controls.Add(Me.TabControl1)
        Me.uipContentContainer.Location = New System.Drawing.Point(0, 0)
        Me.uipContentContainer.Name = "uipContentContainer"
        Me.uipContentContainer.Size = New System.Drawing.Size(474, 371)
        Me.uipContentContainer.TabIndex = 0
        '
        'TabControl1
        '
        Me.TabControl1.BackColor = System.Drawing.Color.Transparent
        Me.TabControl1.Controls.Add(Me.Startup)
        Me.TabControl1.Controls.Add(Me.SMS)
        Me.TabControl1.Controls.Add(Me.DatabaseLogging)
        Me.TabControl1.Controls.Add(Me.Script)
        Me.TabControl1.Controls.Add(Me.NETSEND)
        Me.TabControl1.Controls.Add(Me.Email)
        Me.TabControl1.Controls.Add(Me.ImportExport)
        Me.TabControl1.Controls.Add(Me.UiTabPage3)
        Me.TabControl1.Controls.Add(Me.UiTabPage10)
        Me.TabControl1.Controls.Add(Me.UiTabPage4)
        Me.TabControl1.Controls.Add(Me.UiVNC)
        Me.TabControl1.Controls.Add(Me.UiTabPage2)
        Me.TabControl1.Controls.Add(Me.UiTabPage5)
        Me.TabControl1.Controls.Add(Me.UiTabPage6)
        Me.TabControl1.Controls.Add(Me.UiTabPage7)
        Me.TabControl1.Controls.Add(Me.TabSoftware)
        Me.TabControl1.Controls.Add(Me.TabHardware)
        Me.TabControl1.Controls.Add(Me.TabWebService)
        Me.TabControl1.Controls.Add(Me.TabRegistration)
        Me.TabControl1.Controls.Add(Me.UiTabPage8)
        Me.TabControl1.Controls.Add(Me.UiTabPage9)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.ImageList = Me.smallimageList
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 17
        Me.TabControl1.Size = New System.Drawing.Size(474, 371)
        Me.TabControl1.TabIndex = 29
        Me.TabControl1.TabPages.AddRange(New Janus.Windows.UI.Tab.UITabPage() {Me.Startup, Me.SMS, Me.DatabaseLogging, Me.Script, Me.NETSEND, Me.Email, Me.ImportExport, Me.UiTabPage3, Me.UiTabPage10, Me.UiTabPage4, Me.UiVNC, Me.UiTabPage2, Me.UiTabPage5, Me.UiTabPage6, Me.UiTabPage7, Me.TabSoftware, Me.TabHardware, Me.TabWebService, Me.TabRegistration, Me.UiTabPage8, Me.UiTabPage9})
        Me.TabControl1.VisualStyle = Janus.Windows.UI.Tab.TabVisualStyle.OneNote
        '
        'Startup
        '
        Me.Startup.Controls.Add(Me.GroupBox14)
        Me.Startup.Icon = CType(resources.GetObject("Startup.Icon"), System.Drawing.Icon)
        Me.Startup.Location = New System.Drawing.Point(1, 23)
        Me.Startup.Name = "Startup"
        Me.Startup.Size = New System.Drawing.Size(472, 347)
        Me.Startup.TabIndex = 0
        Me.Startup.Text = "Startup"
        '
        'GroupBox14
        '
        Me.GroupBox14.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox14.Controls.Add(Me.StartUPCheckBox)
        Me.GroupBox14.Controls.Add(Me.Label8)
        Me.GroupBox14.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox14.ImageList = Me.smallimageList
        Me.GroupBox14.Location = New System.Drawing.Point(48, 24)
        Me.GroupBox14.Name = "GroupBox14"
        Me.GroupBox14.Size = New System.Drawing.Size(384, 296)
        Me.GroupBox14.TabIndex = 0
        Me.GroupBox14.Text = "Interface Configuration"
        Me.GroupBox14.VisualStyle = Janus.Windows.UI.Dock.PanelVisualStyle.Office2003
        '
        'StartUPCheckBox
        '
        Me.StartUPCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.StartUPCheckBox.BackColor = System.Drawing.Color.Transparent
        Me.StartUPCheckBox.Checked = True
        Me.StartUPCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.StartUPCheckBox.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StartUPCheckBox.Location = New System.Drawing.Point(48, 200)
        Me.StartUPCheckBox.Name = "StartUPCheckBox"
        Me.StartUPCheckBox.Size = New System.Drawing.Size(248, 24)
        Me.StartUPCheckBox.TabIndex = 0
        Me.StartUPCheckBox.Text = "Run PelveNia Interface on StartUp"
        Me.StartUPCheckBox.VisualStyle = Janus.Windows.UI.VisualStyle.Office2003
        '
        'Label8
        '
        Me.Label8.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(48, 32)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(296, 160)
        Me.Label8.TabIndex = 0
        Me.Label8.Text = "This interface allow you to:"
        '
        'TabSoftware
        '
        Me.TabSoftware.Controls.Add(Me.UiGroupBox20)
        Me.TabSoftware.Icon = CType(resources.GetObject("TabSoftware.Icon"), System.Drawing.Icon)
        Me.TabSoftware.Location = New System.Drawing.Point(1, 23)
        Me.TabSoftware.Name = "TabSoftware"
        Me.TabSoftware.Size = New System.Drawing.Size(472, 347)
        Me.TabSoftware.TabIndex = 21
        Me.TabSoftware.Tag = "Software"
        Me.TabSoftware.Text = "Software"
        '
        'UiGroupBox20
        '
        Me.UiGroupBox20.BackColor = System.Drawing.Color.Transparent
        Me.UiGroupBox20.Controls.Add(Me.lblSoftwareWail)
        Me.UiGroupBox20.Controls.Add(Me.dgSoftware)
        Me.UiGroupBox20.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UiGroupBox20.ImageIndex = 3
        Me.UiGroupBox20.Location = New System.Drawing.Point(14, 10)
        Me.UiGroupBox20.Name = "UiGroupBox20"
        Me.UiGroupBox20.Size = New System.Drawing.Size(444, 328)
        Me.UiGroupBox20.TabIndex = 1
        Me.UiGroupBox20.Text = "Software"
        Me.UiGroupBox20.VisualStyle = Janus.Windows.UI.Dock.PanelVisualStyle.Office2003
        '
        'lblSoftwareWail
        '
        Me.lblSoftwareWail.BackColor = System.Drawing.Color.White
        Me.lblSoftwareWail.Location = New System.Drawing.Point(103, 157)
        Me.lblSoftwareWail.Name = "lblSoftwareWail"
        Me.lblSoftwareWail.Size = New System.Drawing.Size(238, 15)
        Me.lblSoftwareWail.TabIndex = 23
        Me.lblSoftwareWail.Text = "Please wait while list is being poulated..."
        Me.lblSoftwareWail.Visible = False
        '
        'dgSoftware
        '
        Me.dgSoftware.AllowEdit = Janus.Windows.GridEX.InheritableBoolean.False
        Me.dgSoftware.ColumnAutoResize = True
        Me.dgSoftware.ControlStyle.ButtonAppearance = Janus.Windows.GridEX.ButtonAppearance.Regular
        Me.dgSoftware.EditorsControlStyle.ButtonAppearance = Janus.Windows.GridEX.ButtonAppearance.Regular
        Me.dgSoftware.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgSoftware.GroupByBoxVisible = False
        Me.dgSoftware.Location = New System.Drawing.Point(8, 16)
        Me.dgSoftware.Name = "dgSoftware"
        Me.dgSoftware.Size = New System.Drawing.Size(428, 304)
        Me.dgSoftware.TabIndex = 1
        Me.dgSoftware.TotalRow = Janus.Windows.GridEX.InheritableBoolean.Default
        Me.dgSoftware.TreeLines = False
        Me.dgSoftware.VisualStyle = Janus.Windows.GridEX.VisualStyle.Office2003
        '
        'SMS
        '
        Me.SMS.Controls.Add(Me.UiGroupBox3)
        Me.SMS.Icon = CType(resources.GetObject("SMS.Icon"), System.Drawing.Icon)
        Me.SMS.Location = New System.Drawing.Point(1, 23)
        Me.SMS.Name = "SMS"
        Me.SMS.Size = New System.Drawing.Size(472, 347)
        Me.SMS.TabIndex = 9
        Me.SMS.Text = "SMS"
        '
        'UiGroupBox3
        '
        Me.UiGroupBox3.BackColor = System.Drawing.Color.Transparent
        Me.UiGroupBox3.Controls.Add(Me.Label39)
        Me.UiGroupBox3.Controls.Add(Me.btnRegisterToClickatell)
        Me.UiGroupBox3.Controls.Add(Me.Label20)
        Me.UiGroupBox3.Controls.Add(Me.SMSNotificationUserName)
        Me.InitializeComponentPart2()
        Me.InitializeComponentPart3()
        Me.InitializeComponentPart4()
        Me.InitializeComponentPart5()
        Me.InitializeComponentPart6()
    End Sub
#End Region

End Class
