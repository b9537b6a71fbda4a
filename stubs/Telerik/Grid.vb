' Stand-in for the Telerik.WebControls grid (RadGrid and its Grid* classes), built on the framework's
' DataGrid: MasterTableView is a DataGrid with custom paging, sorting, edit and insert items, data
' keys by name and the commands of its rows; RadGrid raises the events with the Telerik arguments.
Namespace Telerik.WebControls
  Public Enum GridItemType
    Header
    Footer
    Item
    AlternatingItem
    SelectedItem
    EditItem
    Separator
    Pager
  End Enum

  ' A column of the grid; the column classes below keep the DataGrid column that does the work.
  Public Interface GridColumn
    Property UniqueName() As String
  End Interface

  Public Interface IGridEditableColumn
    ReadOnly Property IsEditable() As Boolean
  End Interface

  Public Interface IGridColumnEditor
  End Interface

  Public Class GridTextColumnEditor
    Implements IGridColumnEditor
    Private _box As TextBox
    Public Sub New(ByVal box As TextBox)
      _box = box
    End Sub
    Public ReadOnly Property Text() As String
      Get
        Return If(_box Is Nothing, "", _box.Text)
      End Get
    End Property
  End Class

  Public Class GridTemplateColumnEditor
    Implements IGridColumnEditor
  End Class

  Public Class GridBoundColumn
    Inherits BoundColumn
    Implements GridColumn, IGridEditableColumn
    Private _name As String
    Public Property UniqueName() As String Implements GridColumn.UniqueName
      Get
        Return If(_name, DataField)
      End Get
      Set(ByVal value As String)
        _name = value
      End Set
    End Property
    Public ReadOnly Property IsEditable() As Boolean Implements IGridEditableColumn.IsEditable
      Get
        Return Not [ReadOnly]
      End Get
    End Property
  End Class

  Public Class GridTemplateColumn
    Inherits TemplateColumn
    Implements GridColumn, IGridEditableColumn
    Public Property UniqueName() As String Implements GridColumn.UniqueName
    Public Property DataField As String
    Public ReadOnly Property IsEditable() As Boolean Implements IGridEditableColumn.IsEditable
      Get
        Return EditItemTemplate IsNot Nothing
      End Get
    End Property
  End Class

  Public Class GridButtonColumn
    Inherits ButtonColumn
    Implements GridColumn
    Public Property UniqueName() As String Implements GridColumn.UniqueName
    Public Property ImageUrl As String
  End Class

  Public Class GridEditCommandColumn
    Inherits EditCommandColumn
    Implements GridColumn
    Public Property UniqueName() As String Implements GridColumn.UniqueName
    Public Sub New()
      EditText = "Edit" : UpdateText = "Update" : CancelText = "Cancel"
    End Sub
  End Class

  ' A column the grid made itself from the data (AutoGenerateColumns).
  Public Class GridAutoColumn
    Implements GridColumn
    Private _column As BoundColumn
    Public Sub New(ByVal column As BoundColumn)
      _column = column
    End Sub
    Public Property UniqueName() As String Implements GridColumn.UniqueName
      Get
        Return _column.DataField
      End Get
      Set(ByVal value As String)
      End Set
    End Property
    Public Property Visible() As Boolean
      Get
        Return _column.Visible
      End Get
      Set(ByVal value As Boolean)
        _column.Visible = value
      End Set
    End Property
  End Class

  Public Class GridItem
    Inherits DataGridItem
    Public Sub New(ByVal itemIndex As Integer, ByVal dataSetIndex As Integer, ByVal itemType As ListItemType)
      MyBase.New(itemIndex, dataSetIndex, itemType)
    End Sub
    Public Shadows ReadOnly Property ItemType() As GridItemType
      Get
        If IsInsertItem Then Return GridItemType.EditItem
        Return CType([Enum].Parse(GetType(GridItemType), MyBase.ItemType.ToString()), GridItemType)
      End Get
    End Property
    Public Property IsInsertItem As Boolean
    Public ReadOnly Property OwnerTableView() As GridTableView
      Get
        Dim c As Control = Parent
        While c IsNot Nothing AndAlso Not TypeOf c Is GridTableView
          c = c.Parent
        End While
        Return CType(c, GridTableView)
      End Get
    End Property
  End Class

  Public Class GridEditableItem
    Inherits GridItem
    Public Sub New(ByVal itemIndex As Integer, ByVal dataSetIndex As Integer, ByVal itemType As ListItemType)
      MyBase.New(itemIndex, dataSetIndex, itemType)
    End Sub
    ' The cell of the column with this UniqueName.
    Default Public ReadOnly Property Item(ByVal uniqueName As String) As TableCell
      Get
        Dim i As Integer = OwnerTableView.ColumnIndex(uniqueName)
        Return If(i < 0, New TableCell, Cells(i))
      End Get
    End Property
    Public ReadOnly Property EditManager() As GridEditManager
      Get
        Return New GridEditManager(Me)
      End Get
    End Property
  End Class

  Public Class GridDataItem
    Inherits GridEditableItem
    Public Sub New(ByVal itemIndex As Integer, ByVal dataSetIndex As Integer, ByVal itemType As ListItemType)
      MyBase.New(itemIndex, dataSetIndex, itemType)
    End Sub
  End Class

  Public Class GridEditManager
    Private _item As GridEditableItem
    Public Sub New(ByVal item As GridEditableItem)
      _item = item
    End Sub
    Public Function GetColumnEditor(ByVal column As IGridEditableColumn) As IGridColumnEditor
      If TypeOf column Is GridTemplateColumn Then Return New GridTemplateColumnEditor
      Dim cell As TableCell = _item(CType(column, GridColumn).UniqueName)
      Return New GridTextColumnEditor(If(cell.Controls.Count > 0, TryCast(cell.Controls(0), TextBox), Nothing))
    End Function
  End Class

  Public Class GridCommandEventArgs
    Inherits CommandEventArgs
    Private _item As GridItem
    Public Property Canceled As Boolean
    Public Sub New(ByVal item As GridItem, ByVal e As CommandEventArgs)
      MyBase.New(e)
      _item = item
    End Sub
    Public ReadOnly Property Item() As GridItem
      Get
        Return _item
      End Get
    End Property
  End Class

  Public Class GridSortCommandEventArgs
    Inherits GridCommandEventArgs
    Public Sub New(ByVal item As GridItem, ByVal e As CommandEventArgs)
      MyBase.New(item, e)
    End Sub
    Public ReadOnly Property SortExpression() As String
      Get
        Return CStr(CommandArgument)
      End Get
    End Property
  End Class

  Public Class GridPageChangedEventArgs
    Inherits GridCommandEventArgs
    Private _newPage As Integer
    Public Sub New(ByVal item As GridItem, ByVal e As CommandEventArgs, ByVal newPageIndex As Integer)
      MyBase.New(item, e)
      _newPage = newPageIndex
    End Sub
    Public ReadOnly Property NewPageIndex() As Integer
      Get
        Return _newPage
      End Get
    End Property
  End Class

  Public Class GridItemEventArgs
    Inherits EventArgs
    Private _item As GridItem
    Public Sub New(ByVal item As GridItem)
      _item = item
    End Sub
    Public ReadOnly Property Item() As GridItem
      Get
        Return _item
      End Get
    End Property
  End Class

  Public Class GridColumnCreatedEventArgs
    Inherits EventArgs
    Private _column As GridAutoColumn
    Public Sub New(ByVal column As GridAutoColumn)
      _column = column
    End Sub
    Public ReadOnly Property Column() As GridAutoColumn
      Get
        Return _column
      End Get
    End Property
  End Class

  Public Class GridSortExpressionCollection
    Inherits List(Of String)
    Public Sub AddSortExpression(ByVal expression As String)
      Add(expression)
    End Sub
  End Class

  ' The table of the grid: a DataGrid paging on VirtualItemCount, with data keys by name.
  Public Class GridTableView
    Inherits DataGrid
    Private _keys As New List(Of Hashtable)
    Private _sort As New GridSortExpressionCollection
    Friend Grid As RadGrid
    <TypeConverter(GetType(StringArrayConverter))> _
    Public Property DataKeyNames As String() = New String() {}
    Public Property IsItemInserted As Boolean
      Get
        Return CBool(If(ViewState("IsItemInserted"), False))
      End Get
      Set(ByVal value As Boolean)
        ViewState("IsItemInserted") = value
      End Set
    End Property
    Public ReadOnly Property SortExpressions() As GridSortExpressionCollection
      Get
        Return _sort
      End Get
    End Property
    Public ReadOnly Property DataKeyValues() As List(Of Hashtable)
      Get
        Return _keys
      End Get
    End Property

    Friend Function ColumnIndex(ByVal uniqueName As String) As Integer
      For i As Integer = 0 To Columns.Count - 1
        If TypeOf Columns(i) Is GridColumn AndAlso CType(Columns(i), GridColumn).UniqueName = uniqueName Then Return i
      Next
      Dim bound As Integer = Columns.Count
      For Each c As DataGridColumn In AutoColumns
        If CType(c, BoundColumn).DataField = uniqueName Then Return bound
        bound += 1
      Next
      Return -1
    End Function

    Private AutoColumns As New List(Of DataGridColumn)

    Protected Overrides Function CreateColumnSet(ByVal dataSource As PagedDataSource, ByVal useDataSource As Boolean) As ArrayList
      Dim cols As ArrayList = MyBase.CreateColumnSet(dataSource, useDataSource)
      AutoColumns.Clear()
      For i As Integer = Columns.Count To cols.Count - 1
        AutoColumns.Add(CType(cols(i), DataGridColumn))
        If useDataSource AndAlso Grid IsNot Nothing Then Grid.OnColumnCreated(New GridColumnCreatedEventArgs(New GridAutoColumn(CType(cols(i), BoundColumn))))
      Next
      Return cols
    End Function

    Public Overrides Sub DataBind()
      AllowCustomPaging = VirtualItemCount > 0
      If AllowPaging AndAlso AllowCustomPaging Then
        Dim pages As Integer = Math.Max(1, CInt(Math.Ceiling(VirtualItemCount / Math.Max(1, PageSize))))
        CurrentPageIndex = Math.Max(0, Math.Min(CurrentPageIndex, pages - 1))
      ElseIf AllowPaging Then
        CurrentPageIndex = Math.Max(0, CurrentPageIndex)
      End If
      _keys.Clear()
      MyBase.DataBind()
    End Sub

    Protected Overrides Function CreateItem(ByVal itemIndex As Integer, ByVal dataSourceIndex As Integer, ByVal itemType As ListItemType) As DataGridItem
      Select Case itemType
        Case ListItemType.Item, ListItemType.AlternatingItem, ListItemType.EditItem, ListItemType.SelectedItem
          Return New GridDataItem(itemIndex, dataSourceIndex, itemType)
        Case Else
          Return New GridItem(itemIndex, dataSourceIndex, itemType)
      End Select
    End Function

    Protected Overrides Sub CreateControlHierarchy(ByVal useDataSource As Boolean)
      MyBase.CreateControlHierarchy(useDataSource)
      If Not IsItemInserted OrElse Controls.Count = 0 Then Return
      Dim item As New GridDataItem(-1, -1, ListItemType.EditItem)
      item.IsInsertItem = True
      Dim cols As New List(Of DataGridColumn)
      For Each c As DataGridColumn In Columns
        cols.Add(c)
      Next
      cols.AddRange(AutoColumns)
      InitializeItem(item, cols.ToArray())
      CType(Controls(0), Table).Rows.AddAt(If(ShowHeader, 1, 0), item)
      For Each cell As TableCell In item.Cells
        For Each b As Control In cell.Controls
          If TypeOf b Is IButtonControl AndAlso CType(b, IButtonControl).CommandName = "Update" Then CType(b, IButtonControl).CommandName = "PerformInsert"
        Next
      Next
    End Sub

    Protected Overrides Sub OnItemDataBound(ByVal e As DataGridItemEventArgs)
      If e.Item.DataItem IsNot Nothing AndAlso e.Item.ItemIndex >= 0 Then
        Dim keys As New Hashtable
        For Each name As String In DataKeyNames
          keys(name.Trim()) = DataBinder.Eval(e.Item.DataItem, name.Trim())
        Next
        _keys.Add(keys)
      End If
      MyBase.OnItemDataBound(e)
      If Grid IsNot Nothing Then Grid.OnItemDataBound(New GridItemEventArgs(CType(e.Item, GridItem)))
    End Sub

    Protected Overrides Function OnBubbleEvent(ByVal source As Object, ByVal args As EventArgs) As Boolean
      If Not TypeOf args Is DataGridCommandEventArgs OrElse Grid Is Nothing Then Return MyBase.OnBubbleEvent(source, args)
      Dim e As DataGridCommandEventArgs = CType(args, DataGridCommandEventArgs)
      Dim item As GridItem = CType(e.Item, GridItem)
      Select Case e.CommandName
        Case "Sort"
          Grid.OnSortCommand(New GridSortCommandEventArgs(item, e))
        Case "Page"
          Dim arg As String = CStr(e.CommandArgument)
          Dim page As Integer = CurrentPageIndex
          Select Case arg
            Case "Next" : page += 1
            Case "Prev" : page -= 1
            Case Else : page = CInt(arg) - 1
          End Select
          Grid.OnPageIndexChanged(New GridPageChangedEventArgs(item, e, page))
        Case Else
          Dim ce As New GridCommandEventArgs(item, e)
          Select Case e.CommandName
            Case "Edit" : EditItemIndex = item.ItemIndex
            Case "InitInsert" : IsItemInserted = True
            Case "Cancel", "Update", "PerformInsert" : EditItemIndex = -1 : IsItemInserted = False
          End Select
          Grid.OnItemCommand(ce)
      End Select
      Return True
    End Function

    Protected Overrides Function SaveViewState() As Object
      Return New Pair(MyBase.SaveViewState(), _keys.ToArray())
    End Function

    Protected Overrides Sub LoadViewState(ByVal savedState As Object)
      Dim p As Pair = CType(savedState, Pair)
      MyBase.LoadViewState(p.First)
      _keys = New List(Of Hashtable)(CType(p.Second, Hashtable()))
    End Sub
  End Class

  <ParseChildren(True), PersistChildren(False)> _
  Public Class RadGrid
    Inherits WebControl
    Implements INamingContainer
    Public Event SortCommand(ByVal source As Object, ByVal e As GridSortCommandEventArgs)
    Public Event PageIndexChanged(ByVal source As Object, ByVal e As GridPageChangedEventArgs)
    Public Event ItemCommand(ByVal source As Object, ByVal e As GridCommandEventArgs)
    Public Event ItemDataBound(ByVal sender As Object, ByVal e As GridItemEventArgs)
    Public Event ColumnCreated(ByVal sender As Object, ByVal e As GridColumnCreatedEventArgs)
    Private _view As New GridTableView
    Public Property Skin As String
    Public Property DataSource As Object

    Public Sub New()
      _view.Grid = Me
      _view.ID = "ctl00"
      _view.AutoGenerateColumns = True
    End Sub

    <PersistenceMode(PersistenceMode.InnerProperty)> _
    Public ReadOnly Property MasterTableView() As GridTableView
      Get
        Return _view
      End Get
    End Property
    Public ReadOnly Property Columns() As DataGridColumnCollection
      Get
        Return _view.Columns
      End Get
    End Property
    Public Property PageSize() As Integer
      Get
        Return _view.PageSize
      End Get
      Set(ByVal value As Integer)
        _view.PageSize = value
      End Set
    End Property
    Public Property AllowPaging() As Boolean
      Get
        Return _view.AllowPaging
      End Get
      Set(ByVal value As Boolean)
        _view.AllowPaging = value
      End Set
    End Property
    Public Property AllowSorting() As Boolean
      Get
        Return _view.AllowSorting
      End Get
      Set(ByVal value As Boolean)
        _view.AllowSorting = value
      End Set
    End Property
    Public Property AutoGenerateColumns() As Boolean
      Get
        Return _view.AutoGenerateColumns
      End Get
      Set(ByVal value As Boolean)
        _view.AutoGenerateColumns = value
      End Set
    End Property
    Protected Overrides Sub CreateChildControls()
      Controls.Add(_view)
    End Sub

    Protected Overrides Sub OnInit(ByVal e As EventArgs)
      MyBase.OnInit(e)
      EnsureChildControls()
    End Sub

    Public Overrides Sub DataBind()
      EnsureChildControls()
      _view.DataSource = DataSource
      _view.DataBind()
    End Sub

    Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
      _view.CssClass = CssClass
      RenderChildren(writer)
    End Sub

    Friend Sub OnSortCommand(ByVal e As GridSortCommandEventArgs)
      RaiseEvent SortCommand(Me, e)
    End Sub
    Friend Sub OnPageIndexChanged(ByVal e As GridPageChangedEventArgs)
      RaiseEvent PageIndexChanged(Me, e)
    End Sub
    Friend Sub OnItemCommand(ByVal e As GridCommandEventArgs)
      RaiseEvent ItemCommand(Me, e)
    End Sub
    Friend Sub OnItemDataBound(ByVal e As GridItemEventArgs)
      RaiseEvent ItemDataBound(Me, e)
    End Sub
    Friend Sub OnColumnCreated(ByVal e As GridColumnCreatedEventArgs)
      RaiseEvent ColumnCreated(Me, e)
    End Sub
  End Class
End Namespace
