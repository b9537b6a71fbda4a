' Stand-in for Janus.Windows.GridEX (GridEX on DataGridView; EditBox and NumericEditBox on TextBox).
Namespace Janus.Windows.GridEX

    Public Enum VisualStyle
        Standard
        Office2003
        VS2005
    End Enum

    Public Enum TextAlignment
        Near
        Center
        Far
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

    Public Enum ButtonAppearance
        [Default]
        Regular
    End Enum

    Public Enum GroupMode
        [Default]
        Collapsed
    End Enum

    Public Enum GroupTotals
        [Default]
        Always
    End Enum

    Public Enum NumericEditValueType
        [Decimal]
        Int32
    End Enum

    Public Enum NumericEditNullBehavior
        Zero
        Empty
    End Enum

    Public Class GridEXLayout
        Public Property LayoutString As String
    End Class

    Public Class GridEXControlStyle
        Public Property ButtonAppearance As ButtonAppearance
    End Class

    Public Class GridEXFormatStyle
        Public Property FontBold As TriState
    End Class

    Public Class GridEX
        Inherits DataGridView
        Public Property VisualStyle As VisualStyle
        Public Property DesignTimeLayout As GridEXLayout
        Public Property GroupByBoxVisible As Boolean
        Public Property GroupMode As GroupMode
        Public Property GroupTotals As GroupTotals
        Public Property TotalRow As InheritableBoolean
        Public Property TreeLines As Boolean
        Public ReadOnly Property ControlStyle As New GridEXControlStyle
        Public ReadOnly Property EditorsControlStyle As New GridEXControlStyle
        Public ReadOnly Property TotalRowFormatStyle As New GridEXFormatStyle

        Public Property AllowEdit As InheritableBoolean
            Get
                Return If([ReadOnly], InheritableBoolean.False, InheritableBoolean.True)
            End Get
            Set(ByVal value As InheritableBoolean)
                [ReadOnly] = value = InheritableBoolean.False
            End Set
        End Property

        Public Property ColumnAutoResize As Boolean
            Get
                Return AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            End Get
            Set(ByVal value As Boolean)
                AutoSizeColumnsMode = If(value, DataGridViewAutoSizeColumnsMode.Fill, DataGridViewAutoSizeColumnsMode.None)
            End Set
        End Property

        Public Sub SetDataBinding(ByVal dataSource As Object, ByVal dataMember As String)
            Me.DataSource = Nothing
            Me.DataMember = If(dataMember, "")
            Me.DataSource = dataSource
        End Sub

        ' Columns come from the bound source.
        Public Sub RetrieveStructure()
            AutoGenerateColumns = True
        End Sub
    End Class

End Namespace

Namespace Janus.Windows.GridEX.EditControls

    Public Class EditBox
        Inherits TextBox
        Public Property VisualStyle As VisualStyle
        Public Property AutoScrollMargin As Size
        Public Property AutoScrollMinSize As Size

        Public Property TextAlignment As TextAlignment
            Get
                Return If(TextAlign = HorizontalAlignment.Right, TextAlignment.Far, If(TextAlign = HorizontalAlignment.Center, TextAlignment.Center, TextAlignment.Near))
            End Get
            Set(ByVal value As TextAlignment)
                TextAlign = If(value = TextAlignment.Far, HorizontalAlignment.Right, If(value = TextAlignment.Center, HorizontalAlignment.Center, HorizontalAlignment.Left))
            End Set
        End Property
    End Class

    Public Class NumericEditBox
        Inherits EditBox
        Public Property ValueType As NumericEditValueType
        Public Property NullBehavior As NumericEditNullBehavior
    End Class

End Namespace
