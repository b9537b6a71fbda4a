' Stand-in for Janus.Windows.UI.Dock: a panel manager that docks its panels on the form, and an
' Outlook-style panel group (one panel shown, a button per panel) built on Panel and Button.
Namespace Janus.Windows.UI.Dock

    Public Enum PanelVisualStyle
        Standard
        Office2003
        VS2005
    End Enum

    Public Enum PanelGroupStyle
        [Default]
        Tab
        OutlookNavigator
    End Enum

    Public Enum PanelDockStyle
        Left
        Right
        Top
        Bottom
        Fill
    End Enum

    Public Enum PanelCaptionDisplayMode
        [Default]
        TextOnly
    End Enum

    Public Enum PanelInnerAreaStyle
        [Default]
        UseFormatStyle
    End Enum

    Public Class GroupSelectedPanelChangedEventArgs
        Inherits EventArgs
        Private _panel As UIPanelBase
        Public Sub New(ByVal panel As UIPanelBase)
            _panel = panel
        End Sub
        Public ReadOnly Property SelectedPanel() As UIPanelBase
            Get
                Return _panel
            End Get
        End Property
    End Class

    Public Class PanelFormatStyle
        Public Property FontBold As Janus.Windows.UI.TriState
    End Class

    Public Class PanelTabStateStyles
        Public ReadOnly Property FormatStyle As New PanelFormatStyle
    End Class

    Public Class PanelSettings
        Public Property InnerAreaStyle As PanelInnerAreaStyle
        Public ReadOnly Property TabStateStyles As New PanelTabStateStyles
    End Class

    Public Class UIPanelCollection
        Inherits System.Collections.ObjectModel.Collection(Of UIPanelBase)
        Friend Owner As Object
        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As UIPanelBase)
            MyBase.InsertItem(index, item)
            If TypeOf Owner Is UIPanelGroup Then CType(Owner, UIPanelGroup).PanelAdded(item)
            If TypeOf Owner Is UIPanelManager Then item.Manager = CType(Owner, UIPanelManager)
        End Sub
    End Class

    Public Class UIPanelManager
        Inherits Component
        Implements ISupportInitialize

        Public Event GroupSelectedPanelChanged(ByVal sender As Object, ByVal e As GroupSelectedPanelChangedEventArgs)

        Private _panels As New UIPanelCollection With {.Owner = Me}
        Private _dock As New Dictionary(Of Guid, KeyValuePair(Of PanelDockStyle, Size))

        Public Sub New()
        End Sub
        Public Sub New(ByVal container As IContainer)
            container.Add(Me)
        End Sub

        Public Property ContainerControl As ContainerControl
        Public Property ImageList As ImageList
        Public Property LargeImageList As ImageList
        Public ReadOnly Property DefaultPanelSettings As New PanelSettings
        Public ReadOnly Property Panels() As UIPanelCollection
            Get
                Return _panels
            End Get
        End Property

        Public Sub BeginPanelInfo()
            _dock.Clear()
        End Sub

        Public Sub AddDockPanelInfo(ByVal id As Guid, ByVal groupStyle As PanelGroupStyle, ByVal dockStyle As PanelDockStyle, ByVal visible As Boolean, ByVal size As Size, ByVal autoHide As Boolean)
            _dock(id) = New KeyValuePair(Of PanelDockStyle, Size)(dockStyle, size)
        End Sub

        Public Sub AddDockPanelInfo(ByVal id As Guid, ByVal dockStyle As PanelDockStyle, ByVal size As Size, ByVal visible As Boolean)
            _dock(id) = New KeyValuePair(Of PanelDockStyle, Size)(dockStyle, size)
        End Sub

        ' A panel inside a group: the group itself lays it out.
        Public Sub AddDockPanelInfo(ByVal id As Guid, ByVal parentId As Guid, ByVal height As Integer, ByVal visible As Boolean)
        End Sub

        ' Docks each top-level panel as its panel info says.
        Public Sub EndPanelInfo()
            For Each p As UIPanelBase In _panels
                If Not _dock.ContainsKey(p.Id) Then Continue For
                Dim info = _dock(p.Id)
                p.Size = info.Value
                Select Case info.Key
                    Case PanelDockStyle.Left : p.Dock = DockStyle.Left
                    Case PanelDockStyle.Right : p.Dock = DockStyle.Right
                    Case PanelDockStyle.Top : p.Dock = DockStyle.Top
                    Case PanelDockStyle.Bottom : p.Dock = DockStyle.Bottom
                    Case Else : p.Dock = DockStyle.Fill
                End Select
            Next
        End Sub

        Friend Sub OnGroupSelectedPanelChanged(ByVal group As UIPanelGroup, ByVal panel As UIPanelBase)
            RaiseEvent GroupSelectedPanelChanged(group, New GroupSelectedPanelChangedEventArgs(panel))
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public MustInherit Class UIPanelBase
        Inherits Panel
        Implements ISupportInitialize
        Public Property Id As Guid
        Public Property ImageIndex As Integer = -1
        Public Property LargeImageIndex As Integer = -1
        Public Property CloseButtonVisible As Janus.Windows.UI.InheritableBoolean
        Public Property CaptionDisplayMode As PanelCaptionDisplayMode
        Public Property BorderPanel As Janus.Windows.UI.InheritableBoolean
        Friend Manager As UIPanelManager
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ' A group in OutlookNavigator style: the selected panel fills the group, a button per panel below.
    Public Class UIPanelGroup
        Inherits UIPanelBase
        Private _panels As New UIPanelCollection With {.Owner = Me}
        Private _selected As UIPanelBase
        Public Property GroupStyle As PanelGroupStyle
        Public Property ShowOutlookNavigatorConfigureMenu As Boolean
        Public Property StaticGroup As Boolean
        Public ReadOnly Property Panels() As UIPanelCollection
            Get
                Return _panels
            End Get
        End Property

        Friend Sub PanelAdded(ByVal p As UIPanelBase)
            Dim b As New Button With {.Text = p.Text, .Dock = DockStyle.Bottom, .Height = 26, .Tag = p}
            AddHandler b.Click, Sub(s, e) SelectedPanel = p
            AddHandler p.TextChanged, Sub(s, e) b.Text = p.Text
            Controls.Add(b)
            p.Dock = DockStyle.Fill
            p.Visible = _selected Is Nothing
            Controls.Add(p)
            p.BringToFront()
            If _selected Is Nothing Then _selected = p
        End Sub

        Public Property SelectedPanel() As UIPanelBase
            Get
                Return _selected
            End Get
            Set(ByVal value As UIPanelBase)
                If value Is _selected Then Exit Property
                _selected = value
                For Each p As UIPanelBase In _panels
                    p.Visible = p Is value
                Next
                ' The shown panel's tree takes the focus, as in a docked panel that is activated, and
                ' like the Windows tree view it then selects its first node when none is selected.
                For Each inner As Control In value.Controls
                    For Each tree As TreeView In inner.Controls.OfType(Of TreeView)()
                        If tree.SelectedNode Is Nothing AndAlso tree.Nodes.Count > 0 Then tree.SelectedNode = tree.Nodes(0)
                        tree.Focus()
                    Next
                Next
                Dim m As UIPanelManager = Manager
                If m Is Nothing AndAlso TypeOf Parent Is UIPanelBase Then m = CType(Parent, UIPanelBase).Manager
                If m IsNot Nothing Then m.OnGroupSelectedPanelChanged(Me, value)
            End Set
        End Property
    End Class

    ' A panel: a caption on top, its inner container filling the rest.
    Public Class UIPanel
        Inherits UIPanelBase
        Private _caption As New Label With {.Dock = DockStyle.Top, .Height = 22, .TextAlign = ContentAlignment.MiddleLeft, .Font = New Font(SystemFonts.DefaultFont, FontStyle.Bold)}
        Private _inner As UIPanelInnerContainer

        Public Sub New()
            Controls.Add(_caption)
            AddHandler TextChanged, Sub(s, e) _caption.Text = Text
        End Sub

        Public Property CaptionVisible As Janus.Windows.UI.InheritableBoolean
            Get
                Return If(_caption.Visible, Janus.Windows.UI.InheritableBoolean.Default, Janus.Windows.UI.InheritableBoolean.False)
            End Get
            Set(ByVal value As Janus.Windows.UI.InheritableBoolean)
                _caption.Visible = value <> Janus.Windows.UI.InheritableBoolean.False
            End Set
        End Property

        Public Property InnerContainer() As UIPanelInnerContainer
            Get
                Return _inner
            End Get
            Set(ByVal value As UIPanelInnerContainer)
                _inner = value
                value.Dock = DockStyle.Fill
                Controls.Add(value)
                value.BringToFront()
            End Set
        End Property
    End Class

    Public Class UIPanelInnerContainer
        Inherits Panel
    End Class

End Namespace
