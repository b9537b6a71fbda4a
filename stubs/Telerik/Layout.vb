' Stand-in for the Telerik.WebControls layout controls: splitter and panes (RadSplitter, RadPane,
' RadSplitBar: a table of panes, a pane with a ContentUrl shows it in a frame), tab strip and multi
' page (RadTabStrip, Tab, RadMultiPage, PageView), combo box, date picker and docking (RadDockingManager,
' RadDockingZone, RadDockableObject: titled boxes holding their controls).
Namespace Telerik.WebControls
  <ParseChildren(False), PersistChildren(True)> _
  Public Class RadSplitter
    Inherits WebControl
    Public Property Orientation As String = "Vertical"
    Public Property OnClientResized As String
    Public Property Skin As String
    Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
      Dim horizontal As Boolean = Orientation.StartsWith("Horizontal")
      writer.Write("<table id=""" & ClientID & """ class=""RadSplitter"" style=""width:" & Width.ToString() & ";height:" & Height.ToString() & """ cellspacing=""0"" cellpadding=""0""><tr>")
      For Each c As Control In Controls
        If TypeOf c Is RadPane Then
          writer.Write("<td style=""vertical-align:top"">")
          c.RenderControl(writer)
          writer.Write("</td>")
          If horizontal Then writer.Write("</tr><tr>")
        End If
      Next
      writer.Write("</tr></table>")
    End Sub
  End Class

  <ParseChildren(False), PersistChildren(True)> _
  Public Class RadPane
    Inherits WebControl
    Public Property ContentUrl As String = ""
    Public Property InitiallyCollapsed As Boolean
    Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
      If InitiallyCollapsed Then Return
      If ContentUrl <> "" Then
        writer.Write("<iframe id=""" & ClientID & """ name=""" & ID & """ src=""" & HttpUtility.HtmlAttributeEncode(ResolveUrl(ContentUrl)) & _
          """ style=""border:0;width:" & If(Width.IsEmpty, "100%", Width.ToString()) & ";height:" & If(Height.IsEmpty, "600px", Height.ToString()) & """></iframe>")
      Else
        writer.Write("<div id=""" & ClientID & """ style=""width:" & Width.ToString() & ";height:" & Height.ToString() & ";overflow:auto"">")
        RenderChildren(writer)
        writer.Write("</div>")
      End If
    End Sub
  End Class

  Public Class RadSplitBar
    Inherits WebControl
    Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
    End Sub
  End Class

  Public Class Tab
    Inherits WebControl
    Public Property Text As String = ""
    Public Property Value As String = ""
    Public Property NavigateUrl As String
  End Class

  Public Class TabStripEventArgs
    Inherits EventArgs
    Private _tab As Tab
    Public Sub New(ByVal tab As Tab)
      _tab = tab
    End Sub
    Public ReadOnly Property Tab() As Tab
      Get
        Return _tab
      End Get
    End Property
  End Class

  <ParseChildren(True), PersistChildren(False)> _
  Public Class RadTabStrip
    Inherits WebControl
    Implements IPostBackEventHandler
    Public Event TabClick(ByVal sender As Object, ByVal e As TabStripEventArgs)
    Private _tabs As New List(Of Tab)
    Public Property MultiPageID As String
    Public Property AutoPostBack As Boolean = True
    Public Property Skin As String
    <PersistenceMode(PersistenceMode.InnerProperty)> _
    Public ReadOnly Property Tabs() As List(Of Tab)
      Get
        Return _tabs
      End Get
    End Property
    Public Property SelectedIndex() As Integer
      Get
        Return CInt(If(ViewState("SelectedIndex"), 0))
      End Get
      Set(ByVal value As Integer)
        ViewState("SelectedIndex") = value
        If MultiPageID <> "" AndAlso NamingContainer.FindControl(MultiPageID) IsNot Nothing Then
          CType(NamingContainer.FindControl(MultiPageID), RadMultiPage).SelectedIndex = value
        End If
      End Set
    End Property
    Public ReadOnly Property SelectedTab() As Tab
      Get
        If SelectedIndex < 0 OrElse SelectedIndex >= _tabs.Count Then Return Nothing
        Return _tabs(SelectedIndex)
      End Get
    End Property
    Protected Overrides Sub CreateChildControls()
      For Each t As Tab In _tabs
        Controls.Add(t)
      Next
    End Sub
    Protected Overrides Sub OnInit(ByVal e As EventArgs)
      MyBase.OnInit(e)
      EnsureChildControls()
    End Sub
    Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
      writer.Write("<div id=""" & ClientID & """ class=""RadTabStrip"">")
      For i As Integer = 0 To _tabs.Count - 1
        Dim style As String = If(i = SelectedIndex, "font-weight:bold;", "")
        writer.Write("<a id=""" & _tabs(i).ClientID & """ style=""" & style & "margin-right:12px"" href=""javascript:" & _
          HttpUtility.HtmlAttributeEncode(Page.ClientScript.GetPostBackEventReference(Me, i.ToString())) & """>" & HttpUtility.HtmlEncode(_tabs(i).Text) & "</a>")
      Next
      writer.Write("</div>")
    End Sub
    Public Sub RaisePostBackEvent(ByVal eventArgument As String) Implements IPostBackEventHandler.RaisePostBackEvent
      SelectedIndex = CInt(eventArgument)
      RaiseEvent TabClick(Me, New TabStripEventArgs(SelectedTab))
    End Sub
  End Class

  Public Class PageView
    Inherits View
  End Class

  Public Class RadMultiPage
    Inherits MultiView
    Public Property SelectedIndex() As Integer
      Get
        Return ActiveViewIndex
      End Get
      Set(ByVal value As Integer)
        ActiveViewIndex = value
      End Set
    End Property
  End Class

  Public Class RadComboBoxSelectedIndexChangedEventArgs
    Inherits EventArgs
    Public Property Text As String
    Public Property Value As String
  End Class

  ' A drop-down list; SelectedIndexChanged carries the chosen text and value.
  Public Class RadComboBox
    Inherits DropDownList
    Public Shadows Event SelectedIndexChanged(ByVal o As Object, ByVal e As RadComboBoxSelectedIndexChangedEventArgs)
    Public Property Skin As String
    Protected Overrides Sub OnSelectedIndexChanged(ByVal e As EventArgs)
      RaiseEvent SelectedIndexChanged(Me, New RadComboBoxSelectedIndexChangedEventArgs With {.Text = SelectedItem.Text, .Value = SelectedValue})
    End Sub
  End Class

  ' A date box; the posted text is parsed into SelectedDate.
  Public Class RadDatePicker
    Inherits TextBox
    Public Property SelectedDate() As Date
      Get
        Dim d As Date
        If Date.TryParse(Text, d) Then Return d
        Return Date.Today
      End Get
      Set(ByVal value As Date)
        Text = value.ToString("yyyy-MM-dd")
      End Set
    End Property
  End Class

  Public Class RadDockingManager
    Inherits WebControl
    Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
    End Sub
  End Class

  <ParseChildren(False), PersistChildren(True)> _
  Public Class RadDockingZone
    Inherits Panel
  End Class

  ' Its controls come from the ContentTemplate, so the page reaches them with FindControl.
  <ParseChildren(True), PersistChildren(False)> _
  Public Class RadDockableObject
    Inherits Panel
    Implements INamingContainer
    Public Property Text As String = ""
    Public Property Title As String = ""
    <PersistenceMode(PersistenceMode.InnerProperty), TemplateContainer(GetType(RadDockableObject))> _
    Public Property ContentTemplate As ITemplate
    Protected Overrides Sub OnInit(ByVal e As EventArgs)
      MyBase.OnInit(e)
      If ContentTemplate IsNot Nothing Then ContentTemplate.InstantiateIn(Me)
    End Sub
    Protected Overrides Sub RenderContents(ByVal writer As HtmlTextWriter)
      Dim caption As String = If(Title <> "", Title, Text)
      If caption <> "" Then writer.Write("<div class=""RadDockTitle""><b>" & HttpUtility.HtmlEncode(caption) & "</b></div>")
      MyBase.RenderContents(writer)
    End Sub
  End Class
End Namespace
