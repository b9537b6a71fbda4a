' Stand-in for Janus.Windows.EditControls (UIGroupBox, UIButton, UICheckBox, UIRadioButton, UIComboBox) on the Windows Forms controls.
Namespace Janus.Windows.EditControls

    Public Enum BackgroundStyle
        [Default]
        Panel
        PanelGroup
        ControlContainer
    End Enum

    Public Enum FrameStyle
        [Default]
        None
    End Enum

    Public Enum ComboStyle
        Combo
        DropDownList
    End Enum

    Public Class UIGroupBox
        Inherits GroupBox
        Implements ISupportInitialize
        Public Property BackgroundStyle As BackgroundStyle
        Public Property FrameStyle As FrameStyle
        Public Property VisualStyle As Janus.Windows.UI.Dock.PanelVisualStyle
        Public Property ImageList As ImageList
        Public Property ImageIndex As Integer = -1
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class UIButton
        Inherits Button
        Public Property VisualStyle As Janus.Windows.UI.VisualStyle
    End Class

    Public Class UICheckBox
        Inherits CheckBox
        Public Property VisualStyle As Janus.Windows.UI.VisualStyle
    End Class

    Public Class UIRadioButton
        Inherits RadioButton
        Public Property VisualStyle As Janus.Windows.UI.VisualStyle
    End Class

    Public Class UIComboBox
        Inherits ComboBox
        Public Property VisualStyle As Janus.Windows.UI.VisualStyle
        Public Property ComboStyle As ComboStyle
            Get
                Return If(DropDownStyle = ComboBoxStyle.DropDownList, ComboStyle.DropDownList, ComboStyle.Combo)
            End Get
            Set(ByVal value As ComboStyle)
                DropDownStyle = If(value = ComboStyle.DropDownList, ComboBoxStyle.DropDownList, ComboBoxStyle.DropDown)
            End Set
        End Property
    End Class

    Public Class UIComboBoxItem
        Public Property Text As String
        Public Property Value As Object
        Public ReadOnly Property FormatStyle As New ItemFormatStyle
        Public Overrides Function ToString() As String
            Return Text
        End Function
    End Class

    Public Class ItemFormatStyle
        Public Property Alpha As Integer
    End Class

End Namespace
