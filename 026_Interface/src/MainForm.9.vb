Imports System.ServiceProcess
Imports System.Diagnostics
Imports Microsoft.Win32
Imports System.IO
Imports DBLogging
Imports System.ComponentModel
Imports ImportConfiguration
Imports Notifications
Imports PluginMGMT
Imports System.Xml
Imports [Interface].ccCheckMaxThreads
Imports System.Net.Mail
Imports System.Threading
Imports PelveNia.AssetMgmt
Imports Microsoft.VisualBasic.DateAndTime
Imports System.Security.Cryptography
Imports System.Web
Imports [Interface].clsScript


Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponentPart6()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(MainForm))
        Dim GridEXLayout1 As Janus.Windows.GridEX.GridEXLayout = New Janus.Windows.GridEX.GridEXLayout()
        '
        'UiGroupBox29
        '
        Me.UiGroupBox29.Text = "Add New Trouble Ticket"
        Me.UiGroupBox29.VisualStyle = Janus.Windows.UI.Dock.PanelVisualStyle.Office2003
        '
        'Label46
        '
        Me.Label46.BackColor = System.Drawing.Color.Transparent
        Me.Label46.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label46.Location = New System.Drawing.Point(12, 20)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(424, 32)
        Me.Label46.TabIndex = 109
        Me.Label46.Text = "You can submit the particular trouble to your administrator using this Trouble Tic" & _
        "ket Enter the  trouble description and click Send button"
        '
        'txtTroubleTicketNote
        '
        Me.txtTroubleTicketNote.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtTroubleTicketNote.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.txtTroubleTicketNote.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.txtTroubleTicketNote.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTroubleTicketNote.Location = New System.Drawing.Point(12, 80)
        Me.txtTroubleTicketNote.Multiline = True
        Me.txtTroubleTicketNote.Name = "txtTroubleTicketNote"
        Me.txtTroubleTicketNote.Size = New System.Drawing.Size(424, 212)
        Me.txtTroubleTicketNote.TabIndex = 107
        Me.txtTroubleTicketNote.TextAlignment = Janus.Windows.GridEX.TextAlignment.Near
        Me.txtTroubleTicketNote.VisualStyle = Janus.Windows.GridEX.VisualStyle.Office2003
        '
        'btnTroubleTicketSend
        '
        Me.btnTroubleTicketSend.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnTroubleTicketSend.Location = New System.Drawing.Point(156, 300)
        Me.btnTroubleTicketSend.Name = "btnTroubleTicketSend"
        Me.btnTroubleTicketSend.Size = New System.Drawing.Size(112, 24)
        Me.btnTroubleTicketSend.TabIndex = 4
        Me.btnTroubleTicketSend.Text = "Send"
        Me.btnTroubleTicketSend.VisualStyle = Janus.Windows.UI.VisualStyle.Office2003
        '
        'Label51
        '
        Me.Label51.AutoSize = True
        Me.Label51.BackColor = System.Drawing.Color.Transparent
        Me.Label51.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label51.Location = New System.Drawing.Point(12, 60)
        Me.Label51.Name = "Label51"
        Me.Label51.Size = New System.Drawing.Size(42, 17)
        Me.Label51.TabIndex = 102
        Me.Label51.Text = "Notes:"
        '
        'UiTabPage9
        '
        Me.UiTabPage9.Controls.Add(Me.UiGroupBox30)
        Me.UiTabPage9.Location = New System.Drawing.Point(1, 23)
        Me.UiTabPage9.Name = "UiTabPage9"
        Me.UiTabPage9.Size = New System.Drawing.Size(472, 347)
        Me.UiTabPage9.TabIndex = 26
        Me.UiTabPage9.Text = "Feature Check"
        '
        'UiGroupBox30
        '
        Me.UiGroupBox30.BackColor = System.Drawing.Color.Transparent
        Me.UiGroupBox30.Controls.Add(Me.Label49)
        Me.UiGroupBox30.Controls.Add(Me.Label48)
        Me.UiGroupBox30.Controls.Add(Me.lnkPelveNiaWeb)
        Me.UiGroupBox30.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UiGroupBox30.ImageIndex = 3
        Me.UiGroupBox30.Location = New System.Drawing.Point(12, 35)
        Me.UiGroupBox30.Name = "UiGroupBox30"
        Me.UiGroupBox30.Size = New System.Drawing.Size(448, 277)
        Me.UiGroupBox30.TabIndex = 3
        Me.UiGroupBox30.Text = "Feature Check"
        Me.UiGroupBox30.VisualStyle = Janus.Windows.UI.Dock.PanelVisualStyle.Office2003
        '
        'Label49
        '
        Me.Label49.BackColor = System.Drawing.Color.Transparent
        Me.Label49.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label49.Location = New System.Drawing.Point(88, 128)
        Me.Label49.Name = "Label49"
        Me.Label49.Size = New System.Drawing.Size(272, 20)
        Me.Label49.TabIndex = 110
        Me.Label49.Text = "Click the link below to purchase PelveNia"
        '
        'Label48
        '
        Me.Label48.BackColor = System.Drawing.Color.Transparent
        Me.Label48.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label48.Location = New System.Drawing.Point(16, 32)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(424, 60)
        Me.Label48.TabIndex = 109
        Me.Label48.Text = "This feature is not available in this PelveNia version. To enable this feature please purchase PelveNia.                                                                If you have purchsed the Lite version to enable this feature please upgrade to Pro version of HalthMonitor"
        '
        'lnkPelveNiaWeb
        '
        Me.lnkPelveNiaWeb.Location = New System.Drawing.Point(140, 156)
        Me.lnkPelveNiaWeb.Name = "lnkPelveNiaWeb"
        Me.lnkPelveNiaWeb.Size = New System.Drawing.Size(168, 20)
        Me.lnkPelveNiaWeb.TabIndex = 22
        Me.lnkPelveNiaWeb.TabStop = True
        Me.lnkPelveNiaWeb.Text = "www.vendor-site.example"
        '
        'uipExtraContainer
        '
        Me.uipExtraContainer.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.uipExtraContainer.Location = New System.Drawing.Point(1, 27)
        Me.uipExtraContainer.Name = "uipExtraContainer"
        Me.uipExtraContainer.Size = New System.Drawing.Size(435, 162)
        Me.uipExtraContainer.TabIndex = 0
        '
        'UiTabPage1
        '
        Me.UiTabPage1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UiTabPage1.Location = New System.Drawing.Point(1, 22)
        Me.UiTabPage1.Name = "UiTabPage1"
        Me.UiTabPage1.Size = New System.Drawing.Size(472, 344)
        Me.UiTabPage1.TabIndex = 0
        Me.UiTabPage1.Text = "General Info"
        '
        'jsgProducts
        '
        Me.jsgProducts.AllowEdit = Janus.Windows.GridEX.InheritableBoolean.[True]
        Me.jsgProducts.Cursor = System.Windows.Forms.Cursors.Default
        Me.jsgProducts.DataMember = "ProductOrderDetails"
        GridEXLayout1.LayoutString = "<GridEXLayoutData><RootTable><Caption>ProductOrderDetails</Caption><Columns Colle" & _
        "ction=""true""><Column0 ID=""OrderID""><Caption>OrderID</Caption><DataMember>Order" & _
        "ID</DataMember><Key>OrderID</Key><Position>0</Position><Width>69</Width></Column" & _
        "0><Column1 ID=""EmployeeID""><Caption>Employee</Caption><DataMember>EmployeeID</Da" & _
        "taMember><Key>EmployeeID</Key><Position>1</Position><Width>118</Width></Column1>" & _
        "<Column2 ID=""CustomerID""><Caption>Customer</Caption><DataMember>CustomerID</Data" & _
        "Member><Key>CustomerID</Key><Position>2</Position><Width>155</Width></Column2><C" & _
        "olumn3 ID=""OrderDate""><Caption>Order Date</Caption><DataMember>OrderDate</DataMe" & _
        "mber><DefaultGroupFormatString>d</DefaultGroupFormatString><EditType>CalendarComb" & _
        "o</EditType><FormatString>d</FormatString><Key>OrderDate</Key><Position>3</Positi" & _
        "on><Width>91</Width></Column3><Column4 ID=""Discount""><Caption>Discount</Caption>" & _
        "<DataMember>Discount</DataMember><FormatString>p</FormatString><Key>Discount</Key" & _
        "><Position>4</Position><TextAlignment>Far</TextAlignment><Width>59</Width></Column" & _
        "4><Column5 ID=""Quantity""><Caption>Quantity</Caption><DataMember>Quantity</DataMem" & _
        "ber><Key>Quantity</Key><Position>5</Position><TextAlignment>Far</TextAlignment><W" & _
        "idth>51</Width></Column5><Column6 ID=""UnitPrice""><Caption>Unit Price</Caption><D" & _
        "ataMember>UnitPrice</DataMember><FormatString>c</FormatString><Key>UnitPrice</Key" & _
        "><Position>6</Position><TextAlignment>Far</TextAlignment><Width>94</Width></Colum" & _
        "n6><Column7 ID=""Total""><AggregateFunction>Sum</AggregateFunction><Caption>Total</" & _
        "Caption><DataMember>Total</DataMember><EditType>NoEdit</EditType><FormatString>c<" & _
        "/FormatString><Key>Total</Key><Position>7</Position><TextAlignment>Far</TextAlign" & _
        "ment><Width>101</Width><TotalFormatString>c</TotalFormatString></Column7></Column" & _
        "s><GroupCondition ID="""" /><Key>ProductOrderDetails</Key></RootTable></GridEXLayou" & _
        "tData>"
        Me.jsgProducts.DesignTimeLayout = GridEXLayout1
        Me.jsgProducts.Dock = System.Windows.Forms.DockStyle.Fill
        Me.jsgProducts.EditorsControlStyle.ButtonAppearance = Janus.Windows.GridEX.ButtonAppearance.Regular
        Me.jsgProducts.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.jsgProducts.GroupMode = Janus.Windows.GridEX.GroupMode.Collapsed
        Me.jsgProducts.GroupTotals = Janus.Windows.GridEX.GroupTotals.Always
        Me.jsgProducts.Location = New System.Drawing.Point(8, 8)
        Me.jsgProducts.Name = "jsgProducts"
        Me.jsgProducts.Size = New System.Drawing.Size(456, 328)
        Me.jsgProducts.TabIndex = 1
        Me.jsgProducts.TotalRow = Janus.Windows.GridEX.InheritableBoolean.[False]
        Me.jsgProducts.TotalRowFormatStyle.FontBold = Janus.Windows.GridEX.TriState.[True]
        Me.jsgProducts.VisualStyle = Janus.Windows.GridEX.VisualStyle.Office2003
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.Filter = "File *.xml|*.xml|All files|*.*"
        '
        'SaveFileDialog2
        '
        Me.SaveFileDialog2.Filter = "File *.xml|*.xml|All files|*.*"
        '
        'SaveFileDialog1
        '
        Me.SaveFileDialog1.DefaultExt = "*.log"
        Me.SaveFileDialog1.Filter = "File log/txt|*.log;*.txt|All files|*.*"
        Me.SaveFileDialog1.Title = "Select a file for logging notification"
        '
        'lblRegistrationMessage
        '
        Me.lblRegistrationMessage.AutoSize = True
        Me.lblRegistrationMessage.BackColor = System.Drawing.Color.Transparent
        Me.lblRegistrationMessage.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRegistrationMessage.ForeColor = System.Drawing.Color.Red
        Me.lblRegistrationMessage.Location = New System.Drawing.Point(144, 4)
        Me.lblRegistrationMessage.Name = "lblRegistrationMessage"
        Me.lblRegistrationMessage.Size = New System.Drawing.Size(0, 17)
        Me.lblRegistrationMessage.TabIndex = 112
        '
        'Label55
        '
        Me.Label55.AutoSize = True
        Me.Label55.BackColor = System.Drawing.Color.Transparent
        Me.Label55.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label55.ForeColor = System.Drawing.Color.Red
        Me.Label55.Location = New System.Drawing.Point(16, 136)
        Me.Label55.Name = "Label55"
        Me.Label55.Size = New System.Drawing.Size(361, 17)
        Me.Label55.TabIndex = 128
        Me.Label55.Text = "*Changing Prefix or Alias will result loss of data on web server"
        '
        'MainForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(680, 377)
        Me.Controls.Add(Me.uipContent)
        Me.Controls.Add(Me.uipNavigator)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "MainForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "PelveNia 4.0"
        CType(Me.UiPanelManager1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.uipNavigator, System.ComponentModel.ISupportInitialize).EndInit()
        Me.uipNavigator.ResumeLayout(False)
        CType(Me.uipGeneral, System.ComponentModel.ISupportInitialize).EndInit()
        Me.uipGeneral.ResumeLayout(False)
        Me.uipMailContainer.ResumeLayout(False)
        CType(Me.uipNotification, System.ComponentModel.ISupportInitialize).EndInit()
        Me.uipNotification.ResumeLayout(False)
        Me.uipContactsContainer.ResumeLayout(False)
        CType(Me.uipCheckPlugins, System.ComponentModel.ISupportInitialize).EndInit()
        Me.uipCheckPlugins.ResumeLayout(False)
        Me.uipCalendarContainer.ResumeLayout(False)
        CType(Me.uiAddOn, System.ComponentModel.ISupportInitialize).EndInit()
        Me.uiAddOn.ResumeLayout(False)
        Me.uiAddOnContainer.ResumeLayout(False)
        CType(Me.uipContent, System.ComponentModel.ISupportInitialize).EndInit()
        Me.uipContent.ResumeLayout(False)
        Me.uipContentContainer.ResumeLayout(False)
        CType(Me.TabControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.Startup.ResumeLayout(False)
        CType(Me.GroupBox14, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox14.ResumeLayout(False)
        Me.TabSoftware.ResumeLayout(False)
        CType(Me.UiGroupBox20, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UiGroupBox20.ResumeLayout(False)
        CType(Me.dgSoftware, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SMS.ResumeLayout(False)
        CType(Me.UiGroupBox3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UiGroupBox3.ResumeLayout(False)
        Me.DatabaseLogging.ResumeLayout(False)
        CType(Me.UiGroupBox5, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UiGroupBox5.ResumeLayout(False)
        Me.Script.ResumeLayout(False)
        CType(Me.UiGroupBox6, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UiGroupBox6.ResumeLayout(False)
        Me.NETSEND.ResumeLayout(False)
        CType(Me.NETSEND1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.NETSEND1.ResumeLayout(False)
        Me.Email.ResumeLayout(False)
        CType(Me.UiGroupBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UiGroupBox1.ResumeLayout(False)
        CType(Me.UiGroupBox4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UiGroupBox4.ResumeLayout(False)
        Me.ImportExport.ResumeLayout(False)
        CType(Me.UiGroupBox7, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UiGroupBox7.ResumeLayout(False)
        CType(Me.UiGroupBox19, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UiGroupBox19.ResumeLayout(False)
        CType(Me.UiGroupBox11, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UiGroupBox11.ResumeLayout(False)
        CType(Me.UiGroupBox10, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UiGroupBox10.ResumeLayout(False)
        CType(Me.UiGroupBox9, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UiGroupBox9.ResumeLayout(False)
        CType(Me.UiGroupBox8, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UiGroupBox8.ResumeLayout(False)
        Me.UiTabPage3.ResumeLayout(False)
        CType(Me.UiGroupBox12, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UiGroupBox12.ResumeLayout(False)
        Me.UiTabPage10.ResumeLayout(False)
        CType(Me.GroupBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.UiTabPage4.ResumeLayout(False)
        CType(Me.UiGroupBox13, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UiGroupBox13.ResumeLayout(False)
        Me.UiVNC.ResumeLayout(False)
        CType(Me.UiGroupBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UiGroupBox2.ResumeLayout(False)
        CType(Me.UiGroupBox14, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UiGroupBox14.ResumeLayout(False)
        Me.UiTabPage2.ResumeLayout(False)
        CType(Me.UiGroupBox17, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UiGroupBox17.ResumeLayout(False)
        CType(Me.UiGroupBox16, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UiGroupBox16.ResumeLayout(False)
        Me.UiTabPage5.ResumeLayout(False)
        CType(Me.grpPluginView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpPluginView.ResumeLayout(False)
        Me.UiTabPage6.ResumeLayout(False)
        CType(Me.UiGroupBox15, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UiGroupBox15.ResumeLayout(False)
        Me.UiTabPage7.ResumeLayout(False)
        CType(Me.UiGroupBox18, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UiGroupBox18.ResumeLayout(False)
        CType(Me.UiGroupBox27, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UiGroupBox27.ResumeLayout(False)
        CType(Me.UiGroupBox26, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UiGroupBox26.ResumeLayout(False)
        CType(Me.UiGroupBox25, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UiGroupBox25.ResumeLayout(False)
        CType(Me.UiGroupBox24, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UiGroupBox24.ResumeLayout(False)
        CType(Me.UiGroupBox22, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UiGroupBox22.ResumeLayout(False)
        Me.TabHardware.ResumeLayout(False)
        CType(Me.UiGroupBox21, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UiGroupBox21.ResumeLayout(False)
        CType(Me.dgHardware, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabWebService.ResumeLayout(False)
        CType(Me.UiGroupBox23, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UiGroupBox23.ResumeLayout(False)
        CType(Me.UiGroupBox31, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UiGroupBox31.ResumeLayout(False)
        Me.TabRegistration.ResumeLayout(False)
        CType(Me.UiGroupBox28, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UiGroupBox28.ResumeLayout(False)
        CType(Me.grpEULA, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpEULA.ResumeLayout(False)
        Me.UiTabPage8.ResumeLayout(False)
        CType(Me.UiGroupBox29, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UiGroupBox29.ResumeLayout(False)
        Me.UiTabPage9.ResumeLayout(False)
        CType(Me.UiGroupBox30, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UiGroupBox30.ResumeLayout(False)
        CType(Me.jsgProducts, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
    End Sub

#End Region

End Class
