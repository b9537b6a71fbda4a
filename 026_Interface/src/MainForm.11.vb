' Drives the registration tab and the plug-in browser of the main form. SET_RegistrationInfo loads
' the stored licence and validates it, either locally or through the logger web service that
' SetupLoggerService builds. It then fills the tab, writes the edition to two shared places and
' shows or hides the licence agreement. The agreement buttons keep btnIAgree.Tag in step with
' whether the key and submit buttons are enabled, and the Key 2 request refuses to run unless that
' tag reads "Agree". CreateCheckTaskItems builds the plug-in trees from registry category keys,
' giving plug-in nodes an integer Tag and category nodes a string one. The selection handler uses
' that difference to pick a tab, and it keeps the chosen plug-in's index in PluginID for the
' About, Configure, Check Now and refresh buttons.
Option Strict Off
Option Explicit On 

Imports System.Diagnostics
Imports System.Data.Odbc
Imports System.Threading
Imports Microsoft.Win32
Imports System.Net

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region "Add/Remove Liceance"


    ''' <summary>
    ''' Works out IsLiceanceValid from scratch and brings the whole registration tab in line with
    ''' it. It runs again after a successful submit, so new keys take effect at once. Any exception
    ''' leaves the flag False and is shown to the user, but steps finished before the fault stay
    ''' done.
    ''' </summary>
    Private Sub SET_RegistrationInfo()
        Try
            ' Starts invalid, so every path that does not prove validity ends as not licensed,
            ' including a failed service setup.
            IsLiceanceValid = False

            ' Loads the stored licence fields that every test below reads, so it must come first.
            PelveNia.Common.clsLiceance.Initialize()

            ' Only the Local mode is checked locally. Every other value, including an
            ' unrecognised one, goes to the server check through the logger service.
            If PelveNia.Common.clsLiceance.LiceanceVerificationAt = PelveNia.Common.clsLiceance.VerificationAt.Local Then
                ' Both conditions are needed: a registered licence past its expiry stays invalid,
                ' and so does an unexpired one that was never registered.
                If PelveNia.Common.clsLiceance.IsExpired = False And PelveNia.Common.clsLiceance.IsRegistred = True Then
                    IsLiceanceValid = True
                End If
            Else
                ' If the service cannot be built, because no licence server is set or setup threw,
                ' the flag stays False and no extra message is set here.
                If SetupLoggerService() Then
                    Try
                        ' The server answers for this machine's name; a call that throws counts
                        ' the same as a refusal and records a connection message.
                        IsLiceanceValid = objHMLogger.IsValid(System.Environment.MachineName.ToString)
                    Catch ex As Exception
                        IsLiceanceValid = False
                        PelveNia.Common.clsLiceance.ErrorMessage = "Can not estabilish the connection with web server - " + _
                                                    PelveNia.Common.clsLiceance.LiceanceServer.ToString()
                    End Try
                End If
            End If

            If PelveNia.Common.clsLiceance.LiceanceVerificationAt = PelveNia.Common.clsLiceance.VerificationAt.Local Then
                If PelveNia.Common.clsLiceance.LiceanceType = PelveNia.Common.clsLiceance.Liceance.Trial Then
                    If IsLiceanceValid = True Then
                        ' For a valid trial, the title carries the end date. The label adds the
                        ' whole days left as DateDiff counts them from now: an end date ten days
                        ' ahead shows 10.
                        MyBase.Text = "PelveNia 4.0" + " [Trial]" + " [" + "Expired on -" & _
                                           PelveNia.Common.clsLiceance.ExpiredDate.ToShortDateString() + "]"
                        Me.lblRegistrationStatus.Text = "Your Trial periaod expired on - " + _
                                PelveNia.Common.clsLiceance.ExpiredDate.ToShortDateString() + vbCrLf & _
                                DateDiff(DateInterval.Day, Now, PelveNia.Common.clsLiceance.ExpiredDate) & " Days Remain !!"
                    Else
                        ' An invalid trial shows whatever reason Initialize or the checks above
                        ' left in ErrorMessage.
                        Me.lblRegistrationStatus.Text = PelveNia.Common.clsLiceance.ErrorMessage
                    End If
                End If

                ' Local mode copies the stored details back into the boxes for any licence type,
                ' valid or not, so the user can see and correct them.
                Me.txtRegistrationCompanyName.Text = PelveNia.Common.clsLiceance.ComapanyName
                Me.txtRegistrationEmail.Text = PelveNia.Common.clsLiceance.Email
                Me.txtRegistrationKey1.Text = PelveNia.Common.clsLiceance.Key1
                Me.txtRegistrationKey2.Text = PelveNia.Common.clsLiceance.Key2
            ElseIf PelveNia.Common.clsLiceance.LiceanceVerificationAt = PelveNia.Common.clsLiceance.VerificationAt.Server Then
                If IsLiceanceValid = True Then
                    Me.lblRegistrationStatus.Text = " Registration information is maintained at Server" + vbCrLf + _
                                                    " Do not enter any details here"
                Else
                    ' This replaces any connection message set in the Catch above, so the user
                    ' sees the general server message instead.
                    PelveNia.Common.clsLiceance.ErrorMessage = "Can not validate registration detail on Server" + vbCrLf + _
                                                                    " Please contact your Administrator "
                    Me.lblRegistrationStatus.Text = PelveNia.Common.clsLiceance.ErrorMessage
                End If
            Else
                ' This branch is reached only for a verification mode that is neither Local nor
                ' Server.
                Me.lblRegistrationStatus.Text = ""
            End If

            ' The edition is written to both clsLiceance and clsFeatureLockUnlock. The plugin
            ' tree's CheckFeature calls read the second one, so the two must be kept in step.
            ' Valid on Local gives Lite, valid on Server gives Pro, and anything else
            ' gives Free.
            If IsLiceanceValid = True Then
                ' A valid result under a mode that is neither Local nor Server leaves both edition
                ' values as they were.
                If PelveNia.Common.clsLiceance.LiceanceVerificationAt = PelveNia.Common.clsLiceance.VerificationAt.Local Then
                    PelveNia.Common.clsLiceance.HMVersion = PelveNia.Common.clsLiceance.Version.Lite
                    PelveNia.Common.clsFeatureLockUnlock.HMVersion = PelveNia.Common.clsLiceance.Version.Lite

                ElseIf PelveNia.Common.clsLiceance.LiceanceVerificationAt = PelveNia.Common.clsLiceance.VerificationAt.Server Then
                    PelveNia.Common.clsLiceance.HMVersion = PelveNia.Common.clsLiceance.Version.Pro
                    PelveNia.Common.clsFeatureLockUnlock.HMVersion = PelveNia.Common.clsLiceance.Version.Pro

                End If
            Else
                PelveNia.Common.clsLiceance.HMVersion = PelveNia.Common.clsLiceance.Version.Free 'Unlicenced version
                PelveNia.Common.clsFeatureLockUnlock.HMVersion = PelveNia.Common.clsLiceance.Version.Free
            End If


            ' Matches btnIAgree_Click and lnkEULA_Click. A valid licence counts as already agreed;
            ' otherwise the agreement is shown and both key buttons stay disabled until I Agree is
            ' pressed.
            If IsLiceanceValid = True Then
                Me.grpEULA.Visible = False
                Me.btnRegistrationGetKey2.Enabled = True
                Me.btnRegistrationSubmit.Enabled = True
                Me.btnIAgree.Tag = "Agree"
            Else
                Me.grpEULA.Visible = True
                Me.btnRegistrationGetKey2.Enabled = False
                Me.btnRegistrationSubmit.Enabled = False
                Me.btnIAgree.Tag = ""
            End If


            ' The agreement text is set again on every call and is made read-only with a vertical
            ' scroll bar below; it has no effect on the checks above.
            Me.txtEULA.Text = "1.1 'Software' means one or more programs, which can run on a controller, a processor or a hardware device ('Device'). " + vbCrLf + _
"1.2  'Use' includes copy to memory, up-loading, installation, the running and display of the Software on a Device. " + vbCrLf + _
"1.3 'Products' means, according to the context,  Software, documentation, accessories and any up-grade, the availability of which will be determined by VELMEDOR after the receipt of the order from the End User.  'Custom Products' are products that have been modified, designed or produced according to the specific requirements on the part of the End User. " + vbCrLf + _
"1.4 'Software License' means  the authorization to use the Software according to  terms and conditions set forth in this End User License Agreement ('EULA').  " + vbCrLf + _
"1.5  'Fee' means  the amount due for each Software License.  " + vbCrLf + _
vbCrLf + _
"2.     LICENSES " + vbCrLf + _
"Subject to End User's payment of all applicable Fees, VELMEDOR grants End User a non-exclusive and non transferable License to use the amount of copies of the Software provided for the applicable Software License.  " + vbCrLf + _
vbCrLf + _
"3.     COPIES AND USE OF THE LICENSES " + vbCrLf + _
"3.1.    If not specified otherwise in writing by VELMEDOR, the End User may only make copies of the Software for archiving purposes. If it should be necessary for the correct use of the Software, End User may copy the Software on a back-up Device,  as long as the copies are not used in any other way, installed on, or used by other computers and provided the use of the back-up Device is interrupted when the original Device or its substitute becomes operational again. " + vbCrLf + _
"3.2.     End User may copy the original Software to the amount of copies authorized by VELMEDOR " + vbCrLf + _
"3.3.     End User shall  not copy  the Software on to a public communication network. " + vbCrLf + _
vbCrLf + _
"4.     UP-DATES " + vbCrLf + _
"4.1 Software License does not entitle End User to obtain any up-grade, up-date or support service for the licensed Software.  " + vbCrLf + _
"4.2 Up-dates may be licensed to End User by VELMEDOR on additional or different terms and conditions. " + vbCrLf + _
vbCrLf + _
"5.     PROPRIETARY RIGHTS AND COPYRIGHT " + vbCrLf + _
"5.1.     Software  and any accompanying documentation, any Device to which it is written,  trademark, patent, trade secret are proprietary products of VELMEDOR and are protected under European and U.S. copyright laws and international treaty provisions. " + vbCrLf + _
"5.2 End User obtain no rights, title or other interests in, or to the enclosed Software  or related documentation or any device to which it is written or printed  (e.g. DVD, CD, etc) including any copyright, patent, trade secret, trademark or other proprietary rights therein.  " + vbCrLf + _
"5.3 Ownership of the Software  and all copies, modifications, and merged portions thereof shall at all times remain with VELMEDOR " + vbCrLf + _
"5.4 All copies of the enclosed Software, in whole, or in part remain the intellectual property of VELMEDOR unless otherwise specified.  " + vbCrLf + _
vbCrLf + _
"6.     RESTRICTIONS " + vbCrLf + _
"End User shall not (and shall not permit any employee or other third party to) copy, use, analyze, reverse engineer, decompile, or disassemble the Software in order to ascertain, derive, and/or appropriate for any reason or purpose, any source code or source listings for the Software or any trade secret information or process contained in the Software. " + vbCrLf + _
vbCrLf + _
"7.     DURATION AND TERMINATION CLAUSE " + vbCrLf + _
"7.1 Software License is effective from End User’s date of payment and shall remain in force until terminated. End User may terminate Software License at any time by destroying or deleting the Software and the accompanying documentation, together with all copies in any form. End User shall agree to cease any and all further use of the Software.  " + vbCrLf + _
"7.2 Software License will terminate automatically in accordance with art. 1456 of the Italian Civil Code in case of breach of any of the provisions set forth in Sections  2 (License - non-payment of the amount due); 3 (Copies and Use of the License); 5 (Proprietary Rights and Copyright infringement); 6 (Restrictions); 8 (Transfer or Sub-licensing Restrictions); 9 (Export or Import) of EULA.  " + vbCrLf + _
"7.3 Termination will have no effect on End User's obligation to safeguard proprietary rights of  VELMEDOR under Section 5, or disclaimers under Section 10-11.  " + vbCrLf + _
"7.4 In case of termination of this EULA according to Section 7.2 or for any other reason whatsoever, End User shall immediately delete the Software and any existing copies in his possession or return the Software and any existing copies to VELMEDOR The End User shall remove from any Device and destroy all copies of the Software with the exception of data belonging to End User on the End User’s database. " + vbCrLf + _
vbCrLf + _
"8. TRANSFER AND SUB-LICENSING RESTRICTIONS " + vbCrLf + _
"End User shall not transfer any entitlement, rights or obligations deriving from Software License, nor shall End User let or lease a sub-License on the rights to the software deriving from the Software License without the prior written consent of the VELMEDOR  " + vbCrLf + _
vbCrLf + _
"9. EXPORT AND IMPORT " + vbCrLf + _
"The End User who exports, re-exports or imports the products, the technology or technical data, obtained by means of Software License, is committed to act within the boundaries of the laws, limitations and regulations applicable and to apply for the necessary import or export Licenses.  Should an End User violate such laws or regulations Software Licence shall be considered null and void and VELMEDOR may suspend the delivery of the products. " + vbCrLf + _
vbCrLf + _
"10. WARRANTIES AND LIABILITY " + vbCrLf + _
"10.1  VELMEDOR disclaims all warranties relating to the Software . The Software  is distributed on an 'AS IS' basis without warranties of any kind, whether expressed or implied, including without limitation any implied warranties of merchantability or fitness for any particular purpose.  " + vbCrLf + _
"10.2 Any warranty whatsoever provided for in laws, regulations or uses relating to the Software, including, but not limited to non-infringement of third party rights, integration, satisfactory quality or fitness for any particular purpose is excluded. " + vbCrLf + _
"10.3 Should any other warranties be found to exist, such warranties shall be limited in duration to ninety (90) days following the date of delivery to the End User. " + vbCrLf + _
vbCrLf + _
"11. LIMITATION OF LIABILITY " + vbCrLf + _
"11.1 VELMEDOR assumes no liability for any damage, direct or indirect resulting from the use of the Software  or similar claims, or for any other reason, even if VELMEDOR has specifically advised the End User of the possibility of such damage regardless of the form of the claim. End User bears all risk as to the quality and performance of the Software . " + vbCrLf + _
"11.2 In no event VELMEDOR's liability will exceed the Fees paid for the Software License. " + vbCrLf + _
vbCrLf + _
"12. HIGH RISK ACTIVITES " + vbCrLf + _
"The Software is not  fault-tolerant and is not designed, manufactured or intended for use or resale as on-line control equipment in hazardous environments requiring fail-safe performance, such as in the operation of nuclear facilities, aircraft navigation or communication systems, air traffic control, direct life support machines, or weapons systems, in which failure of the Software could lead  directly to death, personal injury, or severe physical or environmental damage ('High Risk Activities'). VELMEDOR specifically disclaim any express or implied warranty of fitness for High Risk Activities. " + vbCrLf + _
vbCrLf + _
"13. JURISDICTION AND APPLICABLE LAW. " + vbCrLf + _
"The Court of Milan shall have the exclusive jurisdiction in any action arising out of or in connection with EULA. " + vbCrLf + _
vbCrLf + _
"EULA shall be governed by and interpreted in accordance with Italian law. " + vbCrLf + _
vbCrLf + _
"14. GENERAL PROVISIONS.  " + vbCrLf + _
"14.1 Severability. Should any clause in EULA be or become invalid, illegal or unenforceable in any jurisdiction, or is deleted or materially amended by the action of any competent authority, such provision will be deemed omitted from the EULA.  " + vbCrLf + _
"Such provision shall not, however, in any way invalidate the remaining provisions of  EULA, unless such deemed omission would eliminate an element of EULA considered essential to the validity of a contract under said applicable laws. " + vbCrLf + _
"In that case such provision shall be amended for such jurisdiction only, to the extent necessary to conform to the applicable laws, and in a manner which preserves to the maximum extent possible the original objectives of EULA, so as to be valid and enforceable therein without invalidating the remaining provisions hereof and without affecting the validity or enforceability of such provision in any other jurisdiction " + vbCrLf + _
"14.2 Prior Negotiations. EULA sets forth the entire agreement of the parties with respect to the subject matter hereof, and supersedes all previous agreements, understandings and negotiations, either oral or written, which may thereto have existed between VELMEDOR and the End User. " + vbCrLf + _
"14.3 Modifications No amendment, waiver or modification of any of the terms of this Agreement shall be effective unless in writing, signed by both parties (or by their respective representatives who have been duly authorised) and the intention to amend EULA is clearly expressed. Oral agreements and representations shall not be binding. " + vbCrLf + _
"14.4 Interpretation of the EULA. EULA be interpreted in good faith, having regard to the common intention of the parties and the substantial result which, with the execution of EULA, they intend to reasonably attain. " + vbCrLf + _
vbCrLf + _
"Pursuant to articles 1341 and 1342 of the Italian Civil Code, the Parties shall have read and specifically approved the following clauses: Section 3 (Copies e Use of the License); Section 5 (Proprietary Rights and Copyright); Section 6 (Restrictions); Section 7 (Duration and Termination Clause); Section 8 (Transfer and Sub-licensing Restrictions); Section 10 (Warranties); Section 11 (Limitation of Liability); Section 12 (Jurisdiction and Applicable Law). " + vbCrLf + _
""


            Me.txtEULA.ReadOnly = True
            Me.txtEULA.ScrollBars = ScrollBars.Vertical
        Catch ex As Exception
            ' Also covers faults raised after validity was set, so an exception anywhere leaves
            ' the program treated as unlicensed.
            IsLiceanceValid = False
            ShowMessage(ex.ToString, MsgType.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Asks the registration web service for Key 2, sending the entered company, email and Key 1
    ''' plus a machine identifier. The reply is only shown in a message box and is not placed in the
    ''' Key 2 box. The Finally restores the cursor on every exit, including the early Exit Sub
    ''' paths.
    ''' </summary>
    Private Sub btnRegistrationGetKey2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRegistrationGetKey2.Click
        Try
            Me.Cursor = Cursors.WaitCursor

            ' Only the exact tag "Agree" passes; "DisAgree" from declining and the empty tag set
            ' by the agreement link both stop here.
            If Me.btnIAgree.Tag <> "Agree" Then
                ShowMessage("Please read end user licence agreement and click I Agree button !!", MsgType.Warning)
                Me.Cursor = Cursors.Default
                Exit Sub
            End If


            ' "GetKey2" mode checks company, email and Key 1 but not Key 2, since Key 2 is what is
            ' being requested.
            If ValidateInput("GetKey2") = False Then
                Exit Sub
            End If

            Dim Key2 As String = ""
            Dim UniNo As String = ""

            ' A stored unique number takes priority; the disk serial is used only when none is
            ' stored.
            UniNo = PelveNia.Common.clsLiceance.UniqueNo
            If UniNo = "" Then
                UniNo = AddOn.AssetMgmt.GetHDDSerialNo
            End If

            ' Kept on the Key 1 box's Tag, so the identifier sent with this request stays with the
            ' form.
            Me.txtRegistrationKey1.Tag = UniNo

            If UniNo <> "" Then
                Dim objWebService As [Interface].HMSite.WebService
                objWebService = New [Interface].HMSite.WebService

                ' 1. If we are behind ProxyServer
                objWebService.Url = PelveNia.Common.clsGeneric.HMSiteURL

                ' The proxy is used only when both address and port are non-blank after trimming.
                ' A port that CInt cannot convert throws, and the Catch below reports it.
                If Trim(Main.Check4Update.ProxyAddress) <> "" And Trim(Main.Check4Update.ProxyPort) <> "" Then

                    Dim oWebProxy As WebProxy
                    oWebProxy = New WebProxy(Main.Check4Update.ProxyAddress, CInt(Main.Check4Update.ProxyPort))

                    objWebService.Proxy = oWebProxy
                    ' Credentials are attached only when the saved settings mark the proxy as
                    ' authenticated; otherwise the proxy is used without them.
                    If Main.Check4Update.ProxyAuthenticated = True Then
                        Dim Nc As NetworkCredential = New NetworkCredential(Main.Check4Update.ProxyUser, Main.Check4Update.ProxyPassword)
                        objWebService.Proxy.Credentials = Nc
                    End If
                End If
                ' END 1.

                Key2 = objWebService.GetKey2(txtRegistrationCompanyName.Text.Trim, _
                    txtRegistrationEmail.Text.Trim, txtRegistrationKey1.Text.Trim, UniNo)

                ' The service reports failure inside the reply text with an "ERROR: " prefix
                ' rather than by throwing. Any other reply, including the key itself, is shown as
                ' information.
                If Key2.StartsWith("ERROR: ") Then
                    ShowMessage(Key2, MsgType.Error)
                Else
                    ShowMessage(Key2, MsgType.Info)
                End If
            Else
                ' Reached when neither the stored number nor the disk serial gave a value.
                ShowMessage("Can not retrive the unique no. Please contact PelveNia !!", MsgType.Error)
            End If
        Catch ex As Exception
            ShowMessage(ex.ToString, MsgType.Error)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Stores the four entered values. If Store reports success, it runs SET_RegistrationInfo again
    ''' so validity, edition and button states reflect the new keys before the tabs are redrawn.
    ''' When Store returns False, nothing further happens here.
    ''' </summary>
    Private Sub btnRegistrationSubmit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRegistrationSubmit.Click

        Try
            Me.Cursor = Cursors.WaitCursor

            If ValidateInput("Submit") = False Then
                Exit Sub
            End If

            ' Store gets the trimmed text of all four boxes; Submit mode of ValidateInput has
            ' already refused any that are blank.
            If PelveNia.Common.clsLiceance.Store(txtRegistrationCompanyName.Text.Trim, txtRegistrationEmail.Text.Trim, txtRegistrationKey1.Text.Trim, txtRegistrationKey2.Text.Trim) Then
                ShowMessage("Thank you for registring with PelveNia !!", MsgType.Info)

                SET_RegistrationInfo()

                ' The flag is set to True after the refresh above, so ShowHideTabPages sees a
                ' registered state.
                IsLiceanceValid = True
                ShowHideTabPages(Tabs.Registration)
            End If

        Catch ex As Exception
            ShowMessage(ex.ToString, MsgType.Error)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Checks the boxes in a fixed order and stops at the first blank one, so the user sees one
    ''' warning at a time. Text is trimmed, so whitespace alone counts as blank. Only "Submit" adds
    ''' the Key 2 check; any other Type string is checked like "GetKey2".
    ''' </summary>
    Private Function ValidateInput(ByVal Type As String) As Boolean
        If Me.txtRegistrationCompanyName.Text.Trim = "" Then
            ShowMessage("Please enter the company name !!", MsgType.Warning)
            Return False
        End If
        If Me.txtRegistrationEmail.Text.Trim = "" Then
            ShowMessage("Please enter the email !!", MsgType.Warning)
            Return False
        End If
        If Me.txtRegistrationKey1.Text.Trim = "" Then
            ShowMessage("Please enter the Key 1 !!", MsgType.Warning)
            Return False
        End If
        If Type = "Submit" Then
            If Me.txtRegistrationKey2.Text.Trim = "" Then
                ShowMessage("Please enter the Key 2 !!", MsgType.Warning)
                Return False
            End If
        End If

        Return True
    End Function

#End Region

#Region "Logging into HN Dev"
    ''' <summary>
    ''' Builds the logger web-service client once and caches it in objHMLogger; later calls return
    ''' True at once without reading the server or proxy settings again. It returns False when no
    ''' licence server is set or when setup throws. Its result is also the on/off switch for logging
    ''' in SetupConsoleModules.
    ''' </summary>
    Private Function SetupLoggerService() As Boolean
        Dim LiceanceServer As String = ""
        Try
            If Me.objHMLogger Is Nothing Then
                LiceanceServer = PelveNia.Common.clsLiceance.LiceanceServer

                ' An empty server setting means server validation and logging are both
                ' unavailable, and no client is built.
                If LiceanceServer = "" Then
                    Return False
                End If


                ' Fills the proxy fields that the check just below reads.
                Main.Check4Update.ReadParameters()

                Me.objHMLogger = New [Interface].HMLogger.Service(LiceanceServer)

                ' 1. If we are behind ProxyServer
                If Trim(Main.Check4Update.ProxyAddress) <> "" And Trim(Main.Check4Update.ProxyPort) <> "" Then

                    ' Same proxy rule as the Key 2 request: used only when both address and port
                    ' are non-blank, with credentials only when the proxy is marked as
                    ' authenticated.
                    Dim oWebProxy As WebProxy
                    oWebProxy = New WebProxy(Main.Check4Update.ProxyAddress, CInt(Main.Check4Update.ProxyPort))

                    objHMLogger.Proxy = oWebProxy
                    If Main.Check4Update.ProxyAuthenticated = True Then
                        Dim Nc As NetworkCredential = New NetworkCredential(Main.Check4Update.ProxyUser, Main.Check4Update.ProxyPassword)
                        objHMLogger.Proxy.Credentials = Nc
                    End If
                End If
                ' END 1.

                Return True
            End If

            Return True

        Catch exp As Exception
            Me.ShowMessage(exp.ToString(), MsgType.Error)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Plug-ins and add-ons log, notify and fetch data through this program's Logging and
    ''' ProcessNotification modules (found by reflection); they get the server and the saved
    ''' notification settings here, as the service's worker gives them at its start.
    ''' </summary>
    Private Sub SetupConsoleModules()
        ' Logging is switched on only if the logger client could be set up, and that same client
        ' is shared through Main for the modules to use.
        Logging.LoggingEnabled = SetupLoggerService()
        Main.objHMLogger = objHMLogger
        Main.m_HostName = PelveNia.Common.clsGeneric.ReadHostName()
        ' Each notification channel falls back to its defaults when its saved settings cannot be
        ' read, so every channel has settings after this call.
        If Not ProcessNotification.NotifProcEngObj.ReadParameters() Then ProcessNotification.NotifProcEngObj.LoadDefaultParameters()
        If Not ProcessNotification.EmailNotifObj.ReadParameters() Then ProcessNotification.EmailNotifObj.LoadDefaultParameters()
        If Not ProcessNotification.SMSNotifObj.ReadParameters() Then ProcessNotification.SMSNotifObj.LoadDefaultParameters()
        If Not ProcessNotification.NETSENDNotifObj.ReadParameters() Then ProcessNotification.NETSENDNotifObj.LoadDefaultParameters()
        If Not ProcessNotification.ScriptNotifObj.ReadParameters() Then ProcessNotification.ScriptNotifObj.LoadDefaultParameters()
    End Sub

    ''' <summary>
    ''' Records agreement in the Tag that the Key 2 request checks, and enables both registration
    ''' buttons.
    ''' </summary>
    Private Sub btnIAgree_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnIAgree.Click
        Me.grpEULA.Visible = False

        Me.btnRegistrationGetKey2.Enabled = True
        Me.btnRegistrationSubmit.Enabled = True

        Me.btnIAgree.Tag = "Agree"
    End Sub

    ''' <summary>
    ''' Declining hides the agreement but leaves both buttons disabled; the "DisAgree" tag also
    ''' fails the Key 2 check.
    ''' </summary>
    Private Sub btnIDonotAgree_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnIDonotAgree.Click
        ShowMessage("You must agree with the End User Licence Agreement to use this software!!", MainForm.MsgType.Warning)
        Me.grpEULA.Visible = False

        Me.btnRegistrationGetKey2.Enabled = False
        Me.btnRegistrationSubmit.Enabled = False

        Me.btnIAgree.Tag = "DisAgree"
    End Sub

    ''' <summary>
    ''' Reopening the agreement withdraws any earlier agreement: the tag is cleared and both buttons
    ''' stay disabled until I Agree is pressed again.
    ''' </summary>
    Private Sub lnkEULA_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lnkEULA.Click
        Me.grpEULA.Visible = True

        Me.btnRegistrationGetKey2.Enabled = False
        Me.btnRegistrationSubmit.Enabled = False

        Me.btnIAgree.Tag = ""
    End Sub

#End Region

    ''' <summary>
    ''' Rebuilds the plug-in trees and the category list from the registry. Each subkey under the
    ''' plug-in key is a category, and each value name under a category is a plug-in name matched
    ''' against PluginMgmtObj.plugins. Category nodes get the category name as Tag and plug-in nodes
    ''' get the integer plug-in index, which is how CheckTaskItem_click tells them apart.
    ''' </summary>
    Private Sub CreateCheckTaskItems()
        ' Clearing first keeps repeated calls from duplicating nodes, and restarts the shared
        ' image list whose indexes are handed out below.
        ClearCheckTakItems()
        Dim CategoryNode As TreeNode
        Dim i As Integer
        Dim Categories() As String = Registry.LocalMachine.OpenSubKey("Software\\PelveNia\\Plugins\\").GetSubKeyNames()

        For i = 0 To Categories.Length - 1
            CategoryNode = New TreeNode(Categories(i).ToString())
            With CategoryNode
                .BackColor = Color.Transparent
                .Tag = Categories(i).ToString()
                .Text = Categories(i).ToString() & " Plugins"
                ' Each node adds its own image to the shared list and takes the last index; with
                ' two images already present, the new one lands at index 2. Images are never
                ' shared between nodes.
                PluginImageList.Images.Add(GetCategoryImage(Categories(i).ToString()))
                .ImageIndex = PluginImageList.Images.Count - 1
                .SelectedImageIndex = PluginImageList.Images.Count - 1
            End With
            cmbPluginCategory.Items.Add(Categories(i).ToString())

            Dim PluginKey As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\\PelveNia\\Plugins\\" & Categories(i) & "\\")
            For Each PluginName As String In PluginKey.GetValueNames()
                ' The plug-in is found by its registry value name; the node text then comes from
                ' the plug-in object itself.
                Dim PluginIndex As Integer = GetPluginIndex(PluginName.ToString())
                Dim PluginNode As TreeNode = New TreeNode("CheckTaskItem" & PluginIndex)
                With PluginNode
                    .BackColor = Color.Transparent
                    ' The integer tag marks this as a plug-in node for the IsNumeric test in
                    ' CheckTaskItem_click.
                    .Tag = PluginIndex
                    .Text = PluginMgmtObj.plugins.item(PluginIndex).Name
                    PluginImageList.Images.Add(PluginMgmtObj.plugins.item(PluginIndex).Icon)
                    .ImageIndex = PluginImageList.Images.Count - 1
                    .SelectedImageIndex = PluginImageList.Images.Count - 1
                End With
                CategoryNode.Nodes.Add(PluginNode)
                ' Clones go to the other trees because a TreeNode can belong to only one TreeView
                ' at a time. The removal tree gets plug-in nodes without their categories.
                tvRemovePlugin.Nodes.Add(PluginNode.Clone())
            Next

            tvPlugin.Nodes.Add(CategoryNode)
            ' The import/export tree gets a clone of the whole category node, children included,
            ' made after all its plug-ins were attached.
            tvImportExportPlugins.Nodes.Add(CategoryNode.Clone())
        Next
    End Sub

    ''' <summary>
    ''' Searches the loaded plug-ins for an exact name match. The loop never stops early, so with
    ''' duplicate names the last match wins, and a name with no match leaves Index at its default of
    ''' 0.
    ''' </summary>
    Private Function GetPluginIndex(ByVal PluginName As String) As Integer
        Dim i As Integer
        Dim Index As Integer

        For i = 0 To PluginMgmtObj.plugins.Count - 1
            If PluginMgmtObj.plugins.item(i).Name = PluginName Then
                Index = i
            End If
        Next

        Return Index
    End Function

    ''' <summary>
    ''' Reads a category's icon file name from the registry and loads that file from the
    ''' Checks\CategoryIcons folder under the start-up path. If no value is found, the result is
    ''' Nothing. If loading throws, a message box is shown and the result is also Nothing.
    ''' </summary>
    Private Function GetCategoryImage(ByVal CateroryName As String) As Image
        Dim CategoryImage As Image
        Dim IconFile As String
        Try
            If RegFunctions.ReadValue("HKEY_LOCAL_MACHINE\SOFTWARE\PelveNia\PluginCategoryIcon\" & CateroryName, IconFile) Then
                CategoryImage = Image.FromFile(IO.Path.Combine(Application.StartupPath, "Checks", "CategoryIcons", IconFile))
            End If
        Catch ex As Exception
            MsgBox(ex.ToString())
        End Try

        Return CategoryImage
    End Function

    ''' <summary>
    ''' Clears every control that CreateCheckTaskItems fills, including the image list, so node
    ''' image indexes start again from 0.
    ''' </summary>
    Private Sub ClearCheckTakItems()
        tvPlugin.Nodes.Clear()
        PluginImageList.Images.Clear()
        tvRemovePlugin.Nodes.Clear()
        cmbPluginCategory.Items.Clear()
        tvImportExportPlugins.Nodes.Clear()
    End Sub

    ''' <summary>
    ''' A plug-in node carries a numeric Tag. It opens the plug-in tab only if the current edition
    ''' allows the feature named after the plug-in; otherwise the feature-check tab is shown. A
    ''' category node carries its name and opens the list of its plug-ins.
    ''' </summary>
    Private Sub CheckTaskItem_click(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvPlugin.AfterSelect
        If IsNumeric(e.Node.Tag) Then
            ' PluginID is set before the feature check, so the plug-in buttons point at this
            ' plug-in even when the feature-check tab is shown.
            PluginID = CInt(e.Node.Tag)
            If PelveNia.Common.clsFeatureLockUnlock.CheckFeature(PluginMgmtObj.plugins.item(PluginID).Name) Then
                SetCheckTABValues()
                ShowHideTabPages(Tabs.Plugin)
            Else
                ShowHideTabPages(Tabs.FeatureCheck)
            End If
        Else
            SetPluginView(e.Node)
            ShowHideTabPages(Tabs.PluginList)
        End If
    End Sub

    ''' <summary>
    ''' Fills the plug-in tab from the selected plug-in's last stored result.
    ''' </summary>
    Private Sub SetCheckTABValues()
        GroupBox2.Text = PluginMgmtObj.plugins.item(PluginID).Name

        ' Check Now is disabled for the two plug-ins named here, matched case-insensitively after
        ' trimming.
        If String.Compare(GroupBox2.Text.Trim.ToString(), "CheckFolderChanges", True) = 0 Or String.Compare(GroupBox2.Text.Trim.ToString(), "CheckEvent", True) = 0 Then
            Button6.Enabled = False
        Else
            Button6.Enabled = True
        End If

        lblCheckDetails.Text = PluginMgmtObj.plugins.item(PluginID).LastStatusDetails
        Label6.Text = CStr(PluginMgmtObj.plugins.item(PluginID).LastCheckTime)

        ' Status 0, 1 and 2 map to the info, warning and critical icons; any other value also
        ' shows critical.
        Select Case PluginMgmtObj.plugins.item(PluginID).LastStatus
            Case 0
                PictureBox1.Image = GetImage("info1.png")
            Case 1
                PictureBox1.Image = GetImage("warning1.png")
            Case 2
                PictureBox1.Image = GetImage("critical1.png")
            Case Else
                PictureBox1.Image = GetImage("critical1.png")
        End Select
    End Sub

    ''' <summary>
    ''' Shows the About of the plug-in at PluginID, the one last selected in a tree.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        PluginMgmtObj.plugins.item(PluginID).About()
    End Sub

    ''' <summary>
    ''' Opens the configuration of the plug-in at PluginID.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        PluginMgmtObj.plugins.item(PluginID).Configure()
    End Sub

    ''' <summary>
    ''' Runs the selected plug-in's check at once and redraws the tab with its new result; the
    ''' cursor is restored even if the check throws.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Me.Cursor = Cursors.WaitCursor
        Try
            ' Settings saved since the form opened count for this check too.
            SetupConsoleModules()
            PluginMgmtObj.plugins.item(PluginID).CheckNow()
            SetCheckTABValues()
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Redraws the tab from the plug-in's stored last result without running a check.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        SetCheckTABValues()
    End Sub

    ''' <summary>
    ''' Lists the plug-ins of the chosen category node in the category view.
    ''' </summary>
    Private Sub SetPluginView(ByVal CategoryNode As TreeNode)
        grpPluginView.Text = CategoryNode.Text
        ' Cleared first so choosing another category replaces the list rather than adding to it;
        ' clones are needed because the original nodes stay in tvPlugin.
        tvViewPlugin.Nodes.Clear()
        For Each PluginNode As TreeNode In CategoryNode.Nodes
            tvViewPlugin.Nodes.Add(PluginNode.Clone())
        Next
    End Sub

    ' A plug-in node of the category view opens the plug-in as the plug-in tree does.
    Private Sub tvViewPlugin_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvViewPlugin.AfterSelect
        ' The clones keep the integer Tag, so the IsNumeric test sends them down the plug-in path.
        CheckTaskItem_click(sender, e)
    End Sub

End Class
