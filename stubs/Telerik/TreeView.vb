' Stand-in for the Telerik.WebControls tree and panel bar (RadTreeView, RadTreeNode, RadPanelbar):
' nested lists rendered from the nodes the code builds, kept in view state across postbacks; a
' node's check box posts back its state; a click calls the page's AfterClientClick function with
' the node (Text, Value, Level, Category) or follows its NavigateUrl.
Namespace Telerik.WebControls
  Public Class RadTreeNodeCollection
    Inherits List(Of RadTreeNode)
  End Class

  Public Class RadTreeNode
    Public Property Text As String = ""
    Public Property Value As String = ""
    Public Property ImageUrl As String = ""
    Public Property NavigateUrl As String = ""
    Public Property Category As String = ""
    Public Property ToolTip As String = ""
    Public Property Checked As Boolean
    Public Property Checkable As Boolean = True
    Public Property Expanded As Boolean
    Private _nodes As New RadTreeNodeCollection
    Public Sub New()
    End Sub
    Public Sub New(ByVal text As String)
      Me.Text = text
    End Sub
    Public Sub New(ByVal text As String, ByVal value As String)
      Me.Text = text
      Me.Value = value
    End Sub
    <PersistenceMode(PersistenceMode.InnerProperty)> _
    Public ReadOnly Property Nodes() As RadTreeNodeCollection
      Get
        Return _nodes
      End Get
    End Property

    Friend Function SaveState() As Object()
      Dim children As New ArrayList
      For Each n As RadTreeNode In _nodes
        children.Add(n.SaveState())
      Next
      Return New Object() {Text, Value, ImageUrl, NavigateUrl, Category, ToolTip, Checked, Checkable, Expanded, children}
    End Function

    Friend Shared Function FromState(ByVal s As Object()) As RadTreeNode
      Dim n As New RadTreeNode(CStr(s(0)), CStr(s(1)))
      n.ImageUrl = CStr(s(2)) : n.NavigateUrl = CStr(s(3)) : n.Category = CStr(s(4)) : n.ToolTip = CStr(s(5))
      n.Checked = CBool(s(6)) : n.Checkable = CBool(s(7)) : n.Expanded = CBool(s(8))
      For Each c As Object() In CType(s(9), ArrayList)
        n.Nodes.Add(FromState(c))
      Next
      Return n
    End Function
  End Class

  <ParseChildren(True), PersistChildren(False)> _
  Public Class RadTreeView
    Inherits WebControl
    Implements IPostBackDataHandler
    Private _nodes As New RadTreeNodeCollection
    Public Property CheckBoxes As Boolean
    Public Property AfterClientClick As String
    Public Property ImagesBaseDir As String = ""
    Public Property Skin As String
    <PersistenceMode(PersistenceMode.InnerProperty)> _
    Public ReadOnly Property Nodes() As RadTreeNodeCollection
      Get
        Return _nodes
      End Get
    End Property

    Public Function FindNodeByText(ByVal text As String) As RadTreeNode
      Return Find(_nodes, text)
    End Function

    Private Function Find(ByVal nodes As RadTreeNodeCollection, ByVal text As String) As RadTreeNode
      For Each n As RadTreeNode In nodes
        If n.Text = text Then Return n
        Dim found As RadTreeNode = Find(n.Nodes, text)
        If found IsNot Nothing Then Return found
      Next
      Return Nothing
    End Function

    Public Sub ExpandAllNodes()
      ForEachNode(_nodes, Sub(n) n.Expanded = True)
    End Sub

    Private Sub ForEachNode(ByVal nodes As RadTreeNodeCollection, ByVal action As Action(Of RadTreeNode))
      For Each n As RadTreeNode In nodes
        action(n)
        ForEachNode(n.Nodes, action)
      Next
    End Sub

    Protected Overrides Function SaveViewState() As Object
      Dim list As New ArrayList
      For Each n As RadTreeNode In _nodes
        list.Add(n.SaveState())
      Next
      Return New Pair(MyBase.SaveViewState(), list)
    End Function

    Protected Overrides Sub LoadViewState(ByVal savedState As Object)
      Dim p As Pair = CType(savedState, Pair)
      MyBase.LoadViewState(p.First)
      _nodes.Clear()
      For Each s As Object() In CType(p.Second, ArrayList)
        _nodes.Add(RadTreeNode.FromState(s))
      Next
    End Sub

    Protected Overrides Sub OnPreRender(ByVal e As EventArgs)
      MyBase.OnPreRender(e)
      If CheckBoxes Then Page.RegisterRequiresPostBack(Me)
    End Sub

    Public Function LoadPostData(ByVal postDataKey As String, ByVal postCollection As System.Collections.Specialized.NameValueCollection) As Boolean Implements IPostBackDataHandler.LoadPostData
      Dim ticked As New List(Of String)(If(postCollection.GetValues(UniqueID), New String() {}))
      Dim i As Integer = 0
      ForEachNode(_nodes, Sub(n)
                            If n.Checkable Then n.Checked = ticked.Contains(i.ToString())
                            i += 1
                          End Sub)
      Return False
    End Function

    Public Sub RaisePostDataChangedEvent() Implements IPostBackDataHandler.RaisePostDataChangedEvent
    End Sub

    Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
      Dim index As Integer = 0
      writer.Write("<div id=""" & ClientID & """ class=""RadTreeView"">")
      RenderNodes(writer, _nodes, 0, index)
      writer.Write("</div>")
    End Sub

    Private Sub RenderNodes(ByVal writer As HtmlTextWriter, ByVal nodes As RadTreeNodeCollection, ByVal level As Integer, ByRef index As Integer)
      If nodes.Count = 0 Then Return
      writer.Write("<ul style=""list-style:none;padding-left:" & If(level = 0, 0, 14) & "px;margin:0"">")
      For Each n As RadTreeNode In nodes
        writer.Write("<li>")
        If CheckBoxes AndAlso n.Checkable Then
          writer.Write("<input type=""checkbox"" name=""" & UniqueID & """ value=""" & index & """" & If(n.Checked, " checked=""checked""", "") & " />")
        End If
        index += 1
        If n.ImageUrl <> "" Then writer.Write("<img src=""" & HttpUtility.HtmlAttributeEncode(ResolveUrl(ImagesBaseDir & n.ImageUrl)) & """ alt="""" /> ")
        Dim js As String = "return false;"
        If AfterClientClick <> "" Then
          js = AfterClientClick & "({Text:'" & HttpUtility.JavaScriptStringEncode(n.Text) & "',Value:'" & HttpUtility.JavaScriptStringEncode(n.Value) & _
            "',Category:'" & HttpUtility.JavaScriptStringEncode(n.Category) & "',Level:" & level & ",TreeView:'" & ID & "'});return false;"
        End If
        writer.Write("<a href=""" & If(n.NavigateUrl <> "", HttpUtility.HtmlAttributeEncode(ResolveUrl(n.NavigateUrl)), "#") & """" & _
          If(n.NavigateUrl <> "", "", " onclick=""" & HttpUtility.HtmlAttributeEncode(js) & """") & _
          If(n.ToolTip <> "", " title=""" & HttpUtility.HtmlAttributeEncode(n.ToolTip) & """", "") & ">" & HttpUtility.HtmlEncode(n.Text) & "</a>")
        RenderNodes(writer, n.Nodes, level + 1, index)
        writer.Write("</li>")
      Next
      writer.Write("</ul>")
    End Sub
  End Class

  Public Class RadPanelItemCollection
    Inherits List(Of RadPanelItem)
  End Class

  ' One item of a panel bar: a title, child items, and the controls of its ItemTemplate.
  <ParseChildren(True), PersistChildren(False)> _
  Public Class RadPanelItem
    Inherits WebControl
    Implements INamingContainer
    Public Property Text As String = ""
    Public Property Expanded As Boolean = True
    Private _items As New RadPanelItemCollection
    <PersistenceMode(PersistenceMode.InnerProperty)> _
    Public ReadOnly Property Items() As RadPanelItemCollection
      Get
        Return _items
      End Get
    End Property
    <PersistenceMode(PersistenceMode.InnerProperty), TemplateContainer(GetType(RadPanelItem))> _
    Public Property ItemTemplate As ITemplate

    Protected Overrides Sub OnInit(ByVal e As EventArgs)
      MyBase.OnInit(e)
      EnsureChildControls()
    End Sub

    Protected Overrides Sub CreateChildControls()
      If ItemTemplate IsNot Nothing Then ItemTemplate.InstantiateIn(Me)
      For Each item As RadPanelItem In _items
        Controls.Add(item)
      Next
    End Sub

    Public Overrides Function FindControl(ByVal id As String) As Control
      EnsureChildControls()
      Return MyBase.FindControl(id)
    End Function

    Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
      writer.Write("<div class=""RadPanelItem"">")
      If Text <> "" Then writer.Write("<div class=""RadPanelItemTitle""><b>" & HttpUtility.HtmlEncode(Text) & "</b></div>")
      RenderChildren(writer)
      writer.Write("</div>")
    End Sub
  End Class

  <ParseChildren(True), PersistChildren(False)> _
  Public Class RadPanelbar
    Inherits WebControl
    Implements INamingContainer
    Private _items As New RadPanelItemCollection
    Public Property Skin As String
    <PersistenceMode(PersistenceMode.InnerProperty)> _
    Public ReadOnly Property Items() As RadPanelItemCollection
      Get
        Return _items
      End Get
    End Property

    Protected Overrides Sub CreateChildControls()
      For Each item As RadPanelItem In _items
        Controls.Add(item)
      Next
    End Sub

    Protected Overrides Sub OnInit(ByVal e As EventArgs)
      MyBase.OnInit(e)
      EnsureChildControls()
    End Sub

    Public Function FindItemByText(ByVal text As String) As RadPanelItem
      EnsureChildControls()
      Dim pending As New Queue(Of RadPanelItem)(_items)
      While pending.Count > 0
        Dim item As RadPanelItem = pending.Dequeue()
        If item.Text = text Then Return item
        For Each child As RadPanelItem In item.Items
          pending.Enqueue(child)
        Next
      End While
      Return Nothing
    End Function
  End Class
End Namespace
