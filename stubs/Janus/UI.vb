' Stand-in for Janus.Windows.UI (shared enums) and Janus.Windows.UI.Tab (UITab, UITabPage) on TabControl/TabPage.
Namespace Janus.Windows.UI

    Public Enum VisualStyle
        Standard
        Office2003
        VS2005
        Office2003Manager
    End Enum

    Public Enum InheritableBoolean
        [Default]
        [True]
        [False]
    End Enum

    Public Enum TriState
        Empty
        [True]
        [False]
    End Enum

End Namespace

Namespace Janus.Windows.UI.Tab

    Public Enum TabVisualStyle
        Standard
        OneNote
    End Enum

    Public Class TabEventArgs
        Inherits EventArgs
        Private _page As UITabPage
        Public Sub New(ByVal page As UITabPage)
            _page = page
        End Sub
        Public ReadOnly Property Page() As UITabPage
            Get
                Return _page
            End Get
        End Property
    End Class

    Public Class UITab
        Inherits TabControl
        Implements ISupportInitialize

        Public Event SelectedTabChanged(ByVal sender As Object, ByVal e As TabEventArgs)
        Public Property VisualStyle As TabVisualStyle

        Protected Overrides Sub OnSelectedIndexChanged(ByVal e As EventArgs)
            MyBase.OnSelectedIndexChanged(e)
            RaiseEvent SelectedTabChanged(Me, New TabEventArgs(TryCast(SelectedTab, UITabPage)))
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class UITabPage
        Inherits TabPage
        Public Property Icon As Icon
    End Class

End Namespace
