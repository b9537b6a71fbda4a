' Stand-in for the Telerik.WebControls chart (RadChart, ChartSeries, ChartSeriesItem and their
' appearance settings): the series are rendered as plain HTML bars, one row per X-axis item, with a
' legend; a bar posts back a Click with its series and item. The appearance settings are kept but
' only the main colours are drawn.
Namespace Telerik.WebControls
  Public Enum ChartSeriesType
    Bar
    Line
    Pie
    Area
    Point
  End Enum
  Public Enum FillStyle
    Solid
    Gradient
    Hatch
    Image
  End Enum
  Public Enum GradientFillStyle
    Linear
    TopRight
    TopLeft
    Center
  End Enum
  Public Enum CornerType
    Rectangle
    Round
  End Enum
  Public Enum ChartPointMark
    None
    Dot
    EmptyDot
    Square
  End Enum
  Public Enum ChartGridlinesPenStyle
    Solid
    Dash
    Dot
  End Enum
  Public Enum ChartVAlignment
    Top
    Center
    Bottom
  End Enum
  Public Enum ChartPosition
    Left
    Right
    Top
    Bottom
    Center
  End Enum

  Public Class ChartCorners
    Public Property TopLeft As CornerType
    Public Property TopRight As CornerType
    Public Property BottomLeft As CornerType
    Public Property BottomRight As CornerType
    Public Property RoundSize As Integer
  End Class

  ' The appearance settings of a chart part (background, plot area, title, legend, labels ...).
  Public Class ChartAppearance
    Private _background As ChartAppearance
    Private _corners As New ChartCorners
    Public Property Text As String = ""
    Public Property Visible As Boolean = True
    Public Property MainColor As Color
    Public Property SecondColor As Color
    Public Property BorderColor As Color
    Public Property Color As Color
    Public Property TextColor As Color
    Public Property ItemColor As Color
    Public Property FillStyle As FillStyle
    Public Property GradientFillStyle As GradientFillStyle
    Public Property GradientFocus As Double
    Public Property PenStyle As ChartGridlinesPenStyle
    Public Property VAlignment As ChartVAlignment
    Public Property Position As ChartPosition
    Public Property Alignment As ContentAlignment
    Public Property TextFont As Font
    Public Property ItemFont As Font
    Public Property ImageUrl As String
    Public Property Distance As Integer
    Public Property HorPadding As Integer
    Public Property VerPadding As Integer
    Public Property VSpacing As Integer
    Public Property Top As Integer
    Public Property Bottom As Integer
    Public Property Left As Integer
    Public Property Right As Integer
    Public ReadOnly Property Corners() As ChartCorners
      Get
        Return _corners
      End Get
    End Property
    Public ReadOnly Property Background() As ChartAppearance
      Get
        If _background Is Nothing Then _background = New ChartAppearance
        Return _background
      End Get
    End Property
  End Class

  Public Class ChartAxisLabel
    Public Property Text As String = ""
  End Class

  Public Class ChartAxis
    Inherits ChartAppearance
    Private _items As New List(Of String)
    Private _label As New ChartAxisLabel
    Public Property LabelRotationAngle As Integer
    Public Property MaxItemsCount As Integer
    Public Property MinValue As Double
    Public Property [Step] As Double
    Public ReadOnly Property Items() As List(Of String)
      Get
        Return _items
      End Get
    End Property
    Public ReadOnly Property Label() As ChartAxisLabel
      Get
        Return _label
      End Get
    End Property
    Public Sub AddItem(ByVal text As String)
      _items.Add(text)
    End Sub
    Public Sub Clear()
      _items.Clear()
    End Sub
  End Class

  Public Class ChartItemMap
    Public Property ToolTip As String = ""
  End Class

  Public Class ChartSeriesItem
    Private _map As New ChartItemMap
    Private _appearance As New ChartAppearance
    Public Property Name As String = ""
    Public Property YValue As Double
    Public Property MainColor As Color
    Public Property Label As String = ""
    Public Sub New()
    End Sub
    Public Sub New(ByVal value As Double)
      YValue = value
    End Sub
    Public ReadOnly Property ItemMap() As ChartItemMap
      Get
        Return _map
      End Get
    End Property
    Public ReadOnly Property Appearance() As ChartAppearance
      Get
        Return _appearance
      End Get
    End Property
  End Class

  Public Class ChartSeries
    Private _items As New List(Of ChartSeriesItem)
    Private _appearance As New ChartAppearance
    Private _labels As New ChartAppearance
    Public Property Name As String = ""
    Public Property Type As ChartSeriesType
    Public Property DefaultLabel As String
    Public Property ShowLabels As Boolean = True
    Public Property NotOverlapLabels As Boolean
    Public Property LineWidth As Integer
    Public Property PointMark As ChartPointMark
    Public Sub New()
    End Sub
    Public Sub New(ByVal name As String, ByVal color As Color, ByVal type As ChartSeriesType)
      Me.Name = name
      Me.Type = type
      _appearance.MainColor = color
    End Sub
    <PersistenceMode(PersistenceMode.InnerProperty)> _
    Public ReadOnly Property Items() As List(Of ChartSeriesItem)
      Get
        Return _items
      End Get
    End Property
    Public ReadOnly Property Item(ByVal index As Integer) As ChartSeriesItem
      Get
        Return _items(index)
      End Get
    End Property
    Public ReadOnly Property Appearance() As ChartAppearance
      Get
        Return _appearance
      End Get
    End Property
    Public ReadOnly Property LabelAppearance() As ChartAppearance
      Get
        Return _labels
      End Get
    End Property
    Public Sub AddItem(ByVal value As Double)
      _items.Add(New ChartSeriesItem(value))
    End Sub
    Public Sub AddItem(ByVal item As ChartSeriesItem)
      _items.Add(item)
    End Sub
    Public Sub Clear()
      _items.Clear()
    End Sub
  End Class

  Public Class ChartSeriesCollection
    Inherits List(Of ChartSeries)
  End Class

  Public Class ChartClickEventArgs
    Inherits EventArgs
    Private _series As ChartSeries
    Private _item As ChartSeriesItem
    Public Sub New(ByVal series As ChartSeries, ByVal item As ChartSeriesItem)
      _series = series
      _item = item
    End Sub
    Public ReadOnly Property Series() As ChartSeries
      Get
        Return _series
      End Get
    End Property
    Public ReadOnly Property SeriesItem() As ChartSeriesItem
      Get
        Return _item
      End Get
    End Property
  End Class

  <ParseChildren(True), PersistChildren(False)> _
  Public Class RadChart
    Inherits WebControl
    Implements IPostBackEventHandler
    Public Event Click(ByVal sender As Object, ByVal args As ChartClickEventArgs)
    Private _series As New ChartSeriesCollection
    Private _x As New ChartAxis
    Private _y As New ChartAxis
    Private _titleStyle As New ChartAppearance
    Private _legend As New ChartAppearance
    Private _background As New ChartAppearance
    Private _plot As New ChartAppearance
    Private _margins As New ChartAppearance
    Private _grid As New ChartAppearance
    Public Property Skin As String
    Public Property Title As String = ""
    <PersistenceMode(PersistenceMode.InnerProperty)> _
    Public ReadOnly Property ChartSeriesCollection() As ChartSeriesCollection
      Get
        Return _series
      End Get
    End Property
    Public ReadOnly Property XAxis() As ChartAxis
      Get
        Return _x
      End Get
    End Property
    Public ReadOnly Property YAxis() As ChartAxis
      Get
        Return _y
      End Get
    End Property
    Public ReadOnly Property Title1() As ChartAppearance
      Get
        Return _titleStyle
      End Get
    End Property
    Public ReadOnly Property Legend() As ChartAppearance
      Get
        Return _legend
      End Get
    End Property
    Public ReadOnly Property Background() As ChartAppearance
      Get
        Return _background
      End Get
    End Property
    Public ReadOnly Property PlotArea() As ChartAppearance
      Get
        Return _plot
      End Get
    End Property
    Public ReadOnly Property Margins() As ChartAppearance
      Get
        Return _margins
      End Get
    End Property
    Public ReadOnly Property Gridlines() As ChartAppearance
      Get
        Return _grid
      End Get
    End Property

    Protected Overrides Function SaveViewState() As Object
      Dim state As New ArrayList
      For Each s As ChartSeries In _series
        Dim items As New ArrayList
        For Each i As ChartSeriesItem In s.Items
          items.Add(New Object() {i.Name, i.YValue, i.Label})
        Next
        state.Add(New Object() {s.Name, CInt(s.Type), items})
      Next
      Return New Triplet(MyBase.SaveViewState(), state, _x.Items.ToArray())
    End Function

    Protected Overrides Sub LoadViewState(ByVal savedState As Object)
      Dim t As Triplet = CType(savedState, Triplet)
      MyBase.LoadViewState(t.First)
      _series.Clear()
      For Each s As Object() In CType(t.Second, ArrayList)
        Dim series As New ChartSeries(CStr(s(0)), Color.Empty, CType(s(1), ChartSeriesType))
        For Each i As Object() In CType(s(2), ArrayList)
          Dim item As New ChartSeriesItem(CDbl(i(1)))
          item.Name = CStr(i(0)) : item.Label = CStr(i(2))
          series.AddItem(item)
        Next
        _series.Add(series)
      Next
      _x.Items.AddRange(CType(t.Third, String()))
    End Sub

    Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
      Dim max As Double = 0
      Dim count As Integer = _x.Items.Count
      For Each s As ChartSeries In _series
        For Each i As ChartSeriesItem In s.Items
          max = Math.Max(max, i.YValue)
        Next
        count = Math.Max(count, s.Items.Count)
      Next
      writer.Write("<div id=""" & ClientID & """ class=""RadChart"" style=""width:" & Width.ToString() & """>")
      If _titleStyle.Text & Title <> "" Then writer.Write("<div><b>" & HttpUtility.HtmlEncode(If(_titleStyle.Text <> "", _titleStyle.Text, Title)) & "</b></div>")
      writer.Write("<table>")
      For index As Integer = 0 To count - 1
        writer.Write("<tr><td>" & HttpUtility.HtmlEncode(If(index < _x.Items.Count, _x.Items(index), "")) & "</td><td>")
        For si As Integer = 0 To _series.Count - 1
          Dim s As ChartSeries = _series(si)
          If index >= s.Items.Count Then Continue For
          Dim item As ChartSeriesItem = s.Items(index)
          Dim c As Color = If(item.Appearance.MainColor.IsEmpty, s.Appearance.MainColor, item.Appearance.MainColor)
          Dim total As Double = 0
          For Each other As ChartSeriesItem In s.Items
            total += other.YValue
          Next
          Dim text As String = If(item.Label <> "", item.Label, If(item.Name <> "", item.Name & ": ", "") & "#Y")
          text = text.Replace("#Y", item.YValue.ToString()).Replace("#%", If(total > 0, Math.Round(100 * item.YValue / total, 1).ToString() & "%", "0%"))
          writer.Write("<a href=""javascript:" & HttpUtility.HtmlAttributeEncode(Page.ClientScript.GetPostBackEventReference(Me, si & ":" & index)) & _
            """ title=""" & HttpUtility.HtmlAttributeEncode(item.ItemMap.ToolTip) & """><div style=""background:" & _
            If(c.IsEmpty, "#4a7ebb", ColorTranslator.ToHtml(c)) & ";height:10px;width:" & CInt(If(max > 0, 200 * item.YValue / max, 0)) & "px""></div></a>" & _
            "<span>" & HttpUtility.HtmlEncode(text) & "</span><br/>")
        Next
        writer.Write("</td></tr>")
      Next
      writer.Write("</table>")
      If _legend.Visible Then
        For Each s As ChartSeries In _series
          writer.Write("<span style=""margin-right:10px"">" & HttpUtility.HtmlEncode(s.Name) & "</span>")
        Next
      End If
      writer.Write("</div>")
    End Sub

    Public Sub RaisePostBackEvent(ByVal eventArgument As String) Implements IPostBackEventHandler.RaisePostBackEvent
      Dim parts As String() = eventArgument.Split(":"c)
      Dim series As ChartSeries = _series(CInt(parts(0)))
      RaiseEvent Click(Me, New ChartClickEventArgs(series, series.Items(CInt(parts(1)))))
    End Sub
  End Class
End Namespace

Namespace Telerik.Charting
End Namespace

Namespace Telerik.Charting.Styles
End Namespace
