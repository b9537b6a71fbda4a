' Exports chosen settings sections to an XML file and imports them back, tracks unsaved edits,
' loads embedded bitmaps and swaps the visible tab pages for the main form. Export writes a
' Configuration root. It holds fixed sections written here, then sections written by other objects
' through WriteTo, then one block per ticked plugin under Checks. Import runs in two passes. A
' simulated pass only ticks the boxes and tree nodes for sections the file contains. A real pass
' applies the ticked sections, saves every settings object and calls the SET_ routines. Each tab
' swap re-attaches the NeedSaving handlers, and bLoading keeps the panel-change handler quiet
' while a single-page swap runs.
#Region "Imports"
Imports System
Imports System.IO
Imports System.IO.Directory
Imports System.Xml
Imports System.Xml.XPath
Imports System.Xml.Serialization
Imports System.Data.OleDb
Imports System.Web
Imports System.Text
Imports System.DirectoryServices

Imports System.Windows.Forms
Imports System.Drawing
Imports System.Runtime.InteropServices

Imports Microsoft.Win32
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileIO.FileSystem

Imports Janus.Windows.UI
Imports Janus.Windows.UI.Dock
Imports Janus.Windows.CalendarCombo
Imports Janus.Windows.CalendarCombo.ThemedCalendar

Imports Janus.Windows.Common
Imports Janus.Windows.EditControls
Imports Janus.Windows.GridEX

#End Region

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region "Private Subs/Function"

#Region "Import/Export Parameters"

    ''' <summary>
    ''' Writes one indented UTF-8 XML file holding only the sections whose ImpExp boxes or plugin
    ''' nodes are ticked; the element names written here are the exact paths the Import* functions
    ''' search for, so renaming on one side breaks the round trip.
    ''' </summary>
    Private Sub Export(ByVal fileName As String)

        Dim xmlWriter As New XmlTextWriter(fileName, System.Text.Encoding.UTF8)

        Try
            ' Indentation of two spaces (character code 32) only affects layout; the importers
            ' read by element path, so whitespace does not matter to them.
            xmlWriter.Formatting = Formatting.Indented
            xmlWriter.Indentation = 2
            xmlWriter.IndentChar = Convert.ToChar(32)
            ' True writes standalone="yes" into the XML declaration.
            xmlWriter.WriteStartDocument(True)
            ' The header comment carries Main.Release and the current time; the importers never
            ' read it.
            xmlWriter.WriteComment("Heathmonitor " & Main.Release & " - Export Parameters File (" & Now & ")")

            'Config
            xmlWriter.WriteStartElement("Configuration")

            'StartupOptions
            If ImpExp1.Checked = True Then
                xmlWriter.WriteStartElement("StartupOptions")
                ' The Boolean is written in its text form, e.g. True, and ImportStartupOptions
                ' turns that text back into a Boolean when assigning it to Checked.
                xmlWriter.WriteElementString("RunOnStartup", StartUPCheckBox.Checked)
                xmlWriter.WriteEndElement()
            End If

            'NotificationRules
            If ImpExp2.Checked = True Then
                xmlWriter.WriteStartElement("NotificationRules")
                xmlWriter.WriteElementString("Rule", NotifProcEngObj.Rule)
                xmlWriter.WriteElementString("TimeOut", NotifProcEngObj.TimeOut)
                xmlWriter.WriteElementString("LoggingFile", NotifProcEngObj.LoggingFile)
                xmlWriter.WriteEndElement()
            End If

            If ImpExp5.Checked = True Then
                xmlWriter.WriteStartElement("NotificationEMail")
                ' Every element of this section must keep being written, because
                ' ImportNotificationEMail rejects the whole section if any one is absent.
                xmlWriter.WriteElementString("Enabled", EmailNotifObj.Enabled)
                xmlWriter.WriteElementString("SenderAddress", EmailNotifObj.SenderAddress)
                xmlWriter.WriteElementString("SenderName", EmailNotifObj.SenderName)
                xmlWriter.WriteElementString("ReceiverAddress", EmailNotifObj.ReceiverAddress)
                xmlWriter.WriteElementString("SMTPServer", EmailNotifObj.SMTPServer)
                xmlWriter.WriteElementString("SMTPAuthenticated", EmailNotifObj.SMTPAuthenticated)
                xmlWriter.WriteElementString("AuthUsername", EmailNotifObj.AuthUsername)
                xmlWriter.WriteElementString("AuthPassword", EmailNotifObj.AuthPassword)
                xmlWriter.WriteEndElement()
            End If

            If ImpExp6.Checked = True Then
                xmlWriter.WriteStartElement("NotificationSMS")
                xmlWriter.WriteElementString("Enabled", SMSNotifObj.Enabled)
                xmlWriter.WriteElementString("SMSUserName", SMSNotifObj.SMSUsername)
                xmlWriter.WriteElementString("SMSPassword", SMSNotifObj.SMSPassword)
                xmlWriter.WriteElementString("SMSAPIID", SMSNotifObj.SMSAPIID)
                xmlWriter.WriteElementString("SMSReceiverNumber", SMSNotifObj.SMSReceiverNumber)
                xmlWriter.WriteEndElement()
            End If

            If ImpExp7.Checked = True Then
                xmlWriter.WriteStartElement("NotificationNETSEND")
                xmlWriter.WriteElementString("Enabled", NETSENDNotifObj.Enabled)
                xmlWriter.WriteElementString("ReceiverAddress", NETSENDNotifObj.ReceiverAddress)
                xmlWriter.WriteEndElement()
            End If

            If ImpExp8.Checked = True Then
                xmlWriter.WriteStartElement("NotificationScript")
                xmlWriter.WriteElementString("Enabled", ScriptNotifObj.Enabled)
                xmlWriter.WriteElementString("ScriptPath", ScriptNotifObj.ScriptPath)
                xmlWriter.WriteElementString("ScriptArguments", ScriptNotifObj.ScriptArguments)
                xmlWriter.WriteElementString("ScriptCRLFSymbol", ScriptNotifObj.ScriptCRLFSymbol)
                xmlWriter.WriteEndElement()
            End If

            'ImpExp3
            If (ImpExp3.Checked) Then
                ' These sections are written by their owning objects, so their layout is defined
                ' there and must match what each object's ImportParameters or Import looks for.
                Main.Check4Update.ExportParameters.WriteTo(xmlWriter)
            End If

            'VNC
            If ImpExp9.Checked = True Then
                cVNC.Export.WriteTo(xmlWriter)
            End If

            'AssetMgmt
            If ImpExp10.Checked = True Then
                AssetMgmtObj.ExportParameters.WriteTo(xmlWriter)
            End If

            'ImportConfigurations
            If ImpExp11.Checked = True Then
                ImportConfigurationsObj.ExportParameters.WriteTo(xmlWriter)
            End If

            'Sections
            xmlWriter.WriteStartElement("Checks")

            ' Only second-level nodes stand for plugins; top-level nodes just group them and write
            ' nothing. Each child's Tag is the key into PluginMgmtObj.plugins.
            Dim T As TreeNode, N As TreeNode
            For Each T In tvImportExportPlugins.Nodes
                For Each N In T.Nodes
                    If N.Checked = True Then
                        PluginMgmtObj.plugins(N.Tag).ExportParameters.WriteTo(xmlWriter)
                    End If
                Next
            Next

            ' Closes the open elements in reverse order of opening: Checks first, then
            ' Configuration.
            xmlWriter.WriteEndElement() 'Checks
            xmlWriter.WriteEndElement() 'Config
            xmlWriter.WriteEndDocument()
            xmlWriter.Close()

            MsgBox("Export complete", MsgBoxStyle.OKOnly + MsgBoxStyle.Information, "PelveNia")
        Catch e As Exception
            MsgBox(e.ToString())
            ' Closing here releases the file after a failure; whatever was written before the
            ' exception stays in it.
            xmlWriter.Close()
        End Try
    End Sub

    ''' <summary>
    ''' With Simulate True nothing changes: each section is only probed, and its box or node is
    ''' ticked when the file holds it, as a preview. With Simulate False, Not Checked is passed as
    ''' each reader's Simulate argument, so only ticked sections are applied.
    ''' </summary>
    Private Sub Import(ByVal fileName As String, ByVal Simulate As Boolean)

        Try
            ' RunAfterCheck is cleared for the duration of the import and set again at the end of
            ' the Try block.
            RunAfterCheck = False
            If Simulate = True Then
                ImpExp1.Checked = ImportStartupOptions(fileName, Simulate)
                ImpExp2.Checked = ImportNotificationRules(fileName, Simulate)
                ImpExp3.Checked = Main.Check4Update.ImportParameters(fileName, Simulate)

                Dim T As TreeNode, N As TreeNode
                For Each T In tvImportExportPlugins.Nodes
                    For Each N In T.Nodes
                        ' A node is ticked when its plugin finds its section in the file. An
                        ' unticked node is painted red so the user sees what the file lacks;
                        ' SET_ImportExportValues later clears that colour.
                        N.Checked = PluginMgmtObj.plugins(N.Tag).ImportParameters(fileName, Simulate)
                        If N.Checked = False Then N.BackColor = Color.Red
                    Next
                    ' The group node is ticked when at least one child is, e.g. children ticked,
                    ' unticked, unticked give a ticked parent. It is expanded when any child is
                    ' unticked, so red entries show, and collapsed when all are ticked or it has
                    ' no children.
                    If HasCheckedChildNodes(T) = True Then
                        T.Checked = True
                    Else
                        T.Checked = False
                    End If
                    If HasUnCheckedChildNodes(T) = True Then
                        T.Expand()
                    Else
                        T.Collapse()
                    End If
                Next

                ImpExp5.Checked = ImportNotificationEMail(fileName, Simulate)
                ImpExp6.Checked = ImportNotificationSMS(fileName, Simulate)
                ImpExp7.Checked = ImportNotificationNETSEND(fileName, Simulate)
                ImpExp8.Checked = ImportNotificationScript(fileName, Simulate)

                ImpExp9.Checked = cVNC.Import(fileName, Simulate)
                ImpExp10.Checked = AssetMgmtObj.ImportParameters(fileName, Simulate)
                ImpExp11.Checked = ImportConfigurationsObj.ImportParameters(fileName, Simulate)
            Else
                Dim b As Boolean
                ' VB's And does not short-circuit, so every reader below runs even after an
                ' earlier one returns False. An unticked section is still read, but with Simulate
                ' True, so nothing from it is applied.
                b = ImportStartupOptions(fileName, Not ImpExp1.Checked)
                b = b And ImportNotificationRules(fileName, Not ImpExp2.Checked)
                b = b And Main.Check4Update.ImportParameters(fileName, Not ImpExp3.Checked)

                Dim T As TreeNode, N As TreeNode
                For Each T In tvImportExportPlugins.Nodes
                    For Each N In T.Nodes
                        ' Plugins are decided per node: a ticked node means Simulate False for
                        ' that plugin only.
                        b = b And PluginMgmtObj.plugins(N.Tag).ImportParameters(fileName, Not N.Checked)
                    Next
                Next

                b = b And ImportNotificationEMail(fileName, Not ImpExp5.Checked)
                b = b And ImportNotificationSMS(fileName, Not ImpExp6.Checked)
                b = b And ImportNotificationNETSEND(fileName, Not ImpExp7.Checked)
                b = b And ImportNotificationScript(fileName, Not ImpExp8.Checked)

                b = b And cVNC.Import(fileName, Not ImpExp9.Checked)
                b = b And AssetMgmtObj.ImportParameters(fileName, Not ImpExp10.Checked)
                b = b And ImportConfigurationsObj.ImportParameters(fileName, Not ImpExp11.Checked)

                'Save Changes
                Write_StartupOptionsValues() 'Config.xml
                ' These saves, with Write_StartupOptionsValues above, run after every reader and
                ' whatever was ticked, so they write out imported values and untouched ones alike.
                Main.Check4Update.WriteParameters() 'Update.xml

                EmailNotifObj.SaveParameters() 'Notification-EMail.xml
                NETSENDNotifObj.SaveParameters() 'Notification-NETSEND.xml
                SMSNotifObj.SaveParameters() 'Notification-SMS.xml
                ScriptNotifObj.SaveParameters()
                NotifProcEngObj.SaveParameters() 'NotificationProc.xml

                'Set Changes to the internal Objects 

                SET_StartupOptionsValues()
                SET_NotificationRulesValues()
                SET_CheckForUpdateValues()
                SET_EMailNotificationValues()
                SET_NETSENDNotificationValues()
                SET_SMSNotificationValues()
                SET_ScriptNotificationValues()
                SET_VNCValues()
                SET_AssetMgmt()
                SET_ImportConfigurations()

                MsgBox("Import complete", MsgBoxStyle.OKOnly + MsgBoxStyle.Information, "PelveNia")

            End If
            RunAfterCheck = True
        Catch e As Exception
            ' An exception from any step lands here and skips the rest: the saves, the completion
            ' message and the reset of RunAfterCheck.
            MsgBox(e.ToString())
        End Try

    End Sub

    ''' <summary>
    ''' Returns True when the file has StartupOptions/RunOnStartup, judged by SearchParameter not
    ''' returning the "**Error**" marker. The value goes to StartUPCheckBox only when Simulate is
    ''' False and the element exists.
    ''' </summary>
    Private Function ImportStartupOptions(ByVal FileName As String, Optional ByVal Simulate As Boolean = False) As Boolean
        Try
            Dim doc As XmlDocument = New XmlDocument()
            ' Clearing XmlResolver stops the load from fetching external DTDs or entities; each
            ' Import* function loads the file on its own, so each sets this.
            doc.XmlResolver = Nothing
            doc.Load(FileName)

            Dim Error_ As Boolean = False
            Dim S As String

            S = XMLFunction.SearchParameter(doc, "StartupOptions/RunOnStartup")
            If S = "**Error**" Then
                Error_ = True
            End If

            If Simulate = False And Error_ = False Then
                ' The element is searched again rather than reusing S; both calls read the same
                ' loaded document.
                StartUPCheckBox.Checked = XMLFunction.SearchParameter(doc, "StartupOptions/RunOnStartup")
            End If

            Return Not Error_
        Catch e As Exception
            MsgBox(e.ToString())
        End Try
    End Function

    ''' <summary>
    ''' Same all-or-nothing pattern: all three elements must exist, otherwise nothing is assigned to
    ''' NotifProcEngObj and False is returned.
    ''' </summary>
    Private Function ImportNotificationRules(ByVal FileName As String, Optional ByVal Simulate As Boolean = False) As Boolean
        Try
            Dim doc As XmlDocument = New XmlDocument()
            doc.XmlResolver = Nothing
            doc.Load(FileName)

            Dim Error_ As Boolean = False
            Dim S As String

            S = XMLFunction.SearchParameter(doc, "NotificationRules/Rule")
            If S = "**Error**" Then
                Error_ = True
            End If
            S = XMLFunction.SearchParameter(doc, "NotificationRules/TimeOut")
            If S = "**Error**" Then
                Error_ = True
            End If
            S = XMLFunction.SearchParameter(doc, "NotificationRules/LoggingFile")
            If S = "**Error**" Then
                Error_ = True
            End If

            ' Assignment happens only after every lookup has succeeded, so a file lacking, say,
            ' TimeOut leaves Rule and LoggingFile unchanged too.
            If Simulate = False And Error_ = False Then
                NotifProcEngObj.Rule = XMLFunction.SearchParameter(doc, "NotificationRules/Rule")
                NotifProcEngObj.TimeOut = XMLFunction.SearchParameter(doc, "NotificationRules/TimeOut")
                NotifProcEngObj.LoggingFile = XMLFunction.SearchParameter(doc, "NotificationRules/LoggingFile")
            End If

            Return Not Error_
        Catch e As Exception
            MsgBox(e.ToString())
        End Try
    End Function

    ''' <summary>
    ''' Eight elements are checked, and one absent element rejects the whole e-mail section, leaving
    ''' EmailNotifObj as it was.
    ''' </summary>
    Private Function ImportNotificationEMail(ByVal FileName As String, Optional ByVal Simulate As Boolean = False) As Boolean
        Try
            Dim doc As XmlDocument = New XmlDocument()
            doc.XmlResolver = Nothing
            doc.Load(FileName)

            Dim Error_ As Boolean = False
            Dim S As String

            S = XMLFunction.SearchParameter(doc, "NotificationEMail/Enabled")
            If S = "**Error**" Then
                Error_ = True
            End If
            S = XMLFunction.SearchParameter(doc, "NotificationEMail/SenderAddress")
            If S = "**Error**" Then
                Error_ = True
            End If
            S = XMLFunction.SearchParameter(doc, "NotificationEMail/SenderName")
            If S = "**Error**" Then
                Error_ = True
            End If
            S = XMLFunction.SearchParameter(doc, "NotificationEMail/ReceiverAddress")
            If S = "**Error**" Then
                Error_ = True
            End If
            S = XMLFunction.SearchParameter(doc, "NotificationEMail/SMTPServer")
            If S = "**Error**" Then
                Error_ = True
            End If
            S = XMLFunction.SearchParameter(doc, "NotificationEMail/SMTPAuthenticated")
            If S = "**Error**" Then
                Error_ = True
            End If
            S = XMLFunction.SearchParameter(doc, "NotificationEMail/AuthUsername")
            If S = "**Error**" Then
                Error_ = True
            End If
            S = XMLFunction.SearchParameter(doc, "NotificationEMail/AuthPassword")
            If S = "**Error**" Then
                Error_ = True
            End If

            If Simulate = False And Error_ = False Then
                EmailNotifObj.Enabled = XMLFunction.SearchParameter(doc, "NotificationEMail/Enabled")
                EmailNotifObj.SenderAddress = XMLFunction.SearchParameter(doc, "NotificationEMail/SenderAddress")
                EmailNotifObj.SenderName = XMLFunction.SearchParameter(doc, "NotificationEMail/SenderName")
                EmailNotifObj.ReceiverAddress = XMLFunction.SearchParameter(doc, "NotificationEMail/ReceiverAddress")
                EmailNotifObj.SMTPServer = XMLFunction.SearchParameter(doc, "NotificationEMail/SMTPServer")
                EmailNotifObj.SMTPAuthenticated = XMLFunction.SearchParameter(doc, "NotificationEMail/SMTPAuthenticated")
                EmailNotifObj.AuthUsername = XMLFunction.SearchParameter(doc, "NotificationEMail/AuthUsername")
                EmailNotifObj.AuthPassword = XMLFunction.SearchParameter(doc, "NotificationEMail/AuthPassword")
            End If

            Return Not Error_
        Catch e As Exception
            MsgBox(e.ToString())
        End Try
    End Function

    ''' <summary>
    ''' The path spells SMSUserName exactly as Export writes it; XPath matching is case-sensitive,
    ''' so the two spellings must stay identical.
    ''' </summary>
    Private Function ImportNotificationSMS(ByVal FileName As String, Optional ByVal Simulate As Boolean = False) As Boolean
        Try
            Dim doc As XmlDocument = New XmlDocument()
            doc.XmlResolver = Nothing
            doc.Load(FileName)

            Dim Error_ As Boolean = False
            Dim S As String

            S = XMLFunction.SearchParameter(doc, "NotificationSMS/Enabled")
            If S = "**Error**" Then
                Error_ = True
            End If
            S = XMLFunction.SearchParameter(doc, "NotificationSMS/SMSUserName")
            If S = "**Error**" Then
                Error_ = True
            End If
            S = XMLFunction.SearchParameter(doc, "NotificationSMS/SMSPassword")
            If S = "**Error**" Then
                Error_ = True
            End If
            S = XMLFunction.SearchParameter(doc, "NotificationSMS/SMSAPIID")
            If S = "**Error**" Then
                Error_ = True
            End If
            S = XMLFunction.SearchParameter(doc, "NotificationSMS/SMSReceiverNumber")
            If S = "**Error**" Then
                Error_ = True
            End If

            If Simulate = False And Error_ = False Then
                SMSNotifObj.Enabled = XMLFunction.SearchParameter(doc, "NotificationSMS/Enabled")
                SMSNotifObj.SMSUsername = XMLFunction.SearchParameter(doc, "NotificationSMS/SMSUserName")
                SMSNotifObj.SMSPassword = XMLFunction.SearchParameter(doc, "NotificationSMS/SMSPassword")
                SMSNotifObj.SMSAPIID = XMLFunction.SearchParameter(doc, "NotificationSMS/SMSAPIID")
                SMSNotifObj.SMSReceiverNumber = XMLFunction.SearchParameter(doc, "NotificationSMS/SMSReceiverNumber")
            End If

            Return Not Error_
        Catch e As Exception
            MsgBox(e.ToString())
        End Try
    End Function

    ''' <summary>
    ''' Both Enabled and ReceiverAddress must be present before either is applied to
    ''' NETSENDNotifObj.
    ''' </summary>
    Private Function ImportNotificationNETSEND(ByVal FileName As String, Optional ByVal Simulate As Boolean = False) As Boolean
        Try
            Dim doc As XmlDocument = New XmlDocument()
            doc.XmlResolver = Nothing
            doc.Load(FileName)

            Dim Error_ As Boolean = False
            Dim S As String

            S = XMLFunction.SearchParameter(doc, "NotificationNETSEND/Enabled")
            If S = "**Error**" Then
                Error_ = True
            End If
            S = XMLFunction.SearchParameter(doc, "NotificationNETSEND/ReceiverAddress")
            If S = "**Error**" Then
                Error_ = True
            End If

            If Simulate = False And Error_ = False Then
                NETSENDNotifObj.Enabled = XMLFunction.SearchParameter(doc, "NotificationNETSEND/Enabled")
                NETSENDNotifObj.ReceiverAddress = XMLFunction.SearchParameter(doc, "NotificationNETSEND/ReceiverAddress")
            End If

            Return Not Error_
        Catch e As Exception
            MsgBox(e.ToString())
        End Try
    End Function

    ''' <summary>
    ''' Applies the four script settings only when all of them are in the file; ScriptCRLFSymbol is
    ''' carried through as plain text like the rest.
    ''' </summary>
    Private Function ImportNotificationScript(ByVal FileName As String, Optional ByVal Simulate As Boolean = False) As Boolean
        Try
            Dim doc As XmlDocument = New XmlDocument()
            doc.XmlResolver = Nothing
            doc.Load(FileName)

            Dim Error_ As Boolean = False
            Dim S As String

            S = XMLFunction.SearchParameter(doc, "NotificationScript/Enabled")
            If S = "**Error**" Then
                Error_ = True
            End If
            S = XMLFunction.SearchParameter(doc, "NotificationScript/ScriptPath")
            If S = "**Error**" Then
                Error_ = True
            End If
            S = XMLFunction.SearchParameter(doc, "NotificationScript/ScriptArguments")
            If S = "**Error**" Then
                Error_ = True
            End If
            S = XMLFunction.SearchParameter(doc, "NotificationScript/ScriptCRLFSymbol")
            If S = "**Error**" Then
                Error_ = True
            End If

            If Simulate = False And Error_ = False Then
                ScriptNotifObj.Enabled = XMLFunction.SearchParameter(doc, "NotificationScript/Enabled")
                ScriptNotifObj.ScriptPath = XMLFunction.SearchParameter(doc, "NotificationScript/ScriptPath")
                ScriptNotifObj.ScriptArguments = XMLFunction.SearchParameter(doc, "NotificationScript/ScriptArguments")
                ScriptNotifObj.ScriptCRLFSymbol = XMLFunction.SearchParameter(doc, "NotificationScript/ScriptCRLFSymbol")
            End If

            Return Not Error_
        Catch e As Exception
            MsgBox(e.ToString())
        End Try
    End Function

    ''' <summary>
    ''' The page starts in Export with nothing ticked; the user ticks what to export.
    ''' </summary>
    Private Sub SET_ImportExportValues()
        ' If the button was not yet selected, this raises RadioButton1_CheckedChanged, which
        ' re-enters this routine once; the nested call finds it already checked, so no further
        ' event follows.
        RadioButton1.Checked = True
        ' ImpExp4 is not in this list, matching the sections Export and Import handle.
        For Each C As Janus.Windows.EditControls.UICheckBox In New Janus.Windows.EditControls.UICheckBox() {ImpExp1, ImpExp2, ImpExp3, ImpExp5, ImpExp6, ImpExp7, ImpExp8, ImpExp9, ImpExp10, ImpExp11}
            C.Checked = False
        Next
        Dim T As TreeNode, N As TreeNode
        For Each T In tvImportExportPlugins.Nodes
            T.Checked = False
            For Each N In T.Nodes
                N.Checked = False
                ' Transparent removes the red marking a previous simulated import gave to plugins
                ' missing from its file.
                N.BackColor = Color.Transparent
            Next
        Next
    End Sub

    ''' <summary>
    ''' Switching to Import ticks what the chosen file holds (a simulated import); switching back
    ''' to Export clears the ticks. The file is the one Import Configurations downloaded, else the
    ''' one the user picks.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged
        ' CheckedChanged fires both when the button gains its check and when it loses it, so this
        ' handler covers a switch in either direction.
        If RadioButton1.Checked Then
            SET_ImportExportValues()
        ElseIf ImportFile <> "" Then
            Import(ImportFile, True)
        ElseIf OpenFileDialog1.ShowDialog() = DialogResult.OK Then
            Import(OpenFileDialog1.FileName, True)
        End If
    End Sub

    ''' <summary>
    ''' Runs the current mode. Export asks for a target file. Import applies the ticked sections
    ''' from the file the preview used, because OpenFileDialog1 keeps its last chosen FileName.
    ''' </summary>
    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        If RadioButton1.Checked Then
            If SaveFileDialog2.ShowDialog() = DialogResult.OK Then
                Export(SaveFileDialog2.FileName)
            End If
        ElseIf ImportFile <> "" Then
            Import(ImportFile, False)
        ElseIf OpenFileDialog1.FileName <> "" Then
            ' When neither source names a file, the click does nothing.
            Import(OpenFileDialog1.FileName, False)
        End If
    End Sub

    ''' <summary>
    ''' Looks only at direct children; a parent without children returns False.
    ''' </summary>
    Private Function HasCheckedChildNodes(ByVal ParentNode As TreeNode) As Boolean
        For Each N As TreeNode In ParentNode.Nodes
            If N.Checked Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Also direct children only; a parent without children returns False, so Import collapses it.
    ''' </summary>
    Private Function HasUnCheckedChildNodes(ByVal ParentNode As TreeNode) As Boolean
        For Each N As TreeNode In ParentNode.Nodes
            If Not N.Checked Then Return True
        Next
        Return False
    End Function

#End Region

#Region "Track Changes"

    ''' <summary>
    ''' Hooked to the edit events of editors in the visible tabs; since it only sets the flag,
    ''' attaching it more than once to a control has the same effect as once.
    ''' </summary>
    Private Sub RequireSaving(ByVal sender As Object, ByVal e As System.EventArgs)
        NeedSaving = True
    End Sub

    ''' <summary>
    ''' Walks each tab page currently in TabControl1 and hooks its editors; ShowHideTabPages calls
    ''' this after every swap, so newly added pages get hooked.
    ''' </summary>
    Private Function AddHandle_To_Manage_NeedSaving_Tab()
        Dim C As Control
        Try
            For Each C In TabControl1.TabPages
                AddNeedSavingHandler(C)
            Next
        Catch exc As Exception
            MsgBox(exc.ToString())
        End Try
    End Function

    Private Sub AddNeedSavingHandler(ByVal ctl As Control)
        Dim c As Control
        ' Matching is by exact runtime type name, so only these three control types are hooked and
        ' a derived type would not match.
        Select Case ctl.GetType.ToString
            Case "Janus.Windows.GridEX.EditControls.EditBox"
                AddHandler DirectCast(ctl, Janus.Windows.GridEX.EditControls.EditBox).TextChanged, AddressOf RequireSaving
            Case "Janus.Windows.EditControls.UICheckBox"
                AddHandler DirectCast(ctl, Janus.Windows.EditControls.UICheckBox).CheckedChanged, AddressOf RequireSaving
            Case "Janus.Windows.EditControls.UIRadioButton"
                AddHandler DirectCast(ctl, Janus.Windows.EditControls.UIRadioButton).CheckedChanged, AddressOf RequireSaving
        End Select
        ' Recurses into containers so editors nested in panels or group boxes are reached at any
        ' depth.
        If ctl.Controls.Count > 0 Then
            For Each c In ctl.Controls
                AddNeedSavingHandler(c)
            Next
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Reads an embedded resource of the entry assembly, named by prefixing the assembly name, e.g.
    ''' assembly App and Name Images.ok.png give App.Images.ok.png. Returns Nothing when no such
    ''' resource exists.
    ''' </summary>
    Public Function GetImage(ByVal Name As String) As Bitmap
        Try
            Dim oAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetEntryAssembly
            Dim sAssemblyName As String = oAssembly.GetName.Name.ToString
            Dim oStream As System.IO.Stream = oAssembly.GetManifestResourceStream(sAssemblyName & "." & Name)
            Dim oBitmap As Bitmap = Nothing
            If Not oStream Is Nothing Then
                oBitmap = New Bitmap(oStream)
            End If
            Return oBitmap
        Catch e As Exception
            MsgBox(e.ToString())
        End Try
    End Function

    ''' <summary>
    ''' Shows a single page. bLoading is raised while the tab set is rebuilt, so
    ''' UiPanelManager1_GroupSelectedPanelChanged ignores panel events raised meanwhile.
    ''' </summary>
    Private Sub ShowHideTabPages(ByVal iShowPage As Integer)
        bLoading = True
        Dim Count As Integer = TabControl1.TabPages.Count
        Dim i As Integer
        ' Removing index 0 Count times empties the collection; the loop counter only sets how many
        ' removals happen.
        For i = Count To 1 Step -1
            TabControl1.TabPages.RemoveAt(0)
        Next i
        TabControl1.TabPages.Add(P(iShowPage))
        TabControl1.SelectedTab = TabControl1.TabPages(0)

        AddHandle_To_Manage_NeedSaving_Tab()

        bLoading = False
    End Sub

    ''' <summary>
    ''' Shows several pages in the order given, and the first becomes selected. Does nothing when
    ''' IsLiceanceValid is False, and unlike the single-page overload it leaves bLoading untouched.
    ''' </summary>
    Private Sub ShowHideTabPages(ByVal ArrayShowPage() As String)
        If IsLiceanceValid = False Then
            Exit Sub
        End If

        Dim Count As Integer = TabControl1.TabPages.Count
        Dim i As Integer
        For i = Count To 1 Step -1
            TabControl1.TabPages.RemoveAt(0)
        Next i
        For i = 0 To ArrayShowPage.Length - 1
            TabControl1.TabPages.Add(P(ArrayShowPage(i)))
        Next i
        TabControl1.SelectedTab = TabControl1.TabPages(0)

        AddHandle_To_Manage_NeedSaving_Tab()
    End Sub

    ''' <summary>
    ''' When the user switches docked panel, the matching tree's selection handler is replayed with
    ''' its current node, so the tab pages follow the panel now shown. Nothing happens while
    ''' bLoading is set or while P is Nothing.
    ''' </summary>
    Private Sub UiPanelManager1_GroupSelectedPanelChanged(ByVal sender As Object, ByVal e As Janus.Windows.UI.Dock.GroupSelectedPanelChangedEventArgs) Handles UiPanelManager1.GroupSelectedPanelChanged
        If bLoading = True Then Exit Sub
        If e.SelectedPanel Is uipGeneral Then 'Config
            If IsNothing(P) = False Then
                tvGeneral_AfterSelect(tvGeneral, New System.Windows.Forms.TreeViewEventArgs(tvGeneral.SelectedNode))
            End If
        ElseIf e.SelectedPanel Is uipCheckPlugins Then ' Services To Monitor
            If IsNothing(P) = False Then
                CheckTaskItem_click(tvPlugin, New System.Windows.Forms.TreeViewEventArgs(tvPlugin.SelectedNode))
            End If
        ElseIf e.SelectedPanel Is uipNotification Then ' Notification 
            If IsNothing(P) = False Then
                tvNotification_AfterSelect(tvNotification, New System.Windows.Forms.TreeViewEventArgs(tvNotification.SelectedNode))
            End If
        ElseIf e.SelectedPanel Is uiAddOn Then ' Importation & Exportation
            If IsNothing(P) = False Then
                tvAddOn_AfterSelect(tvAddOn, New System.Windows.Forms.TreeViewEventArgs(tvAddOn.SelectedNode))
            End If
        End If
    End Sub

#End Region

End Class
