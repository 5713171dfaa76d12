Namespace Controls

    ' The program's own kinds of the standard WinForms controls. Its forms are built of these, so
    ' they all look and behave alike; here they draw as plain WinForms and add only the settings
    ' the forms give them.

    Public Class MILabel
        Inherits Label
    End Class

    ''' <summary>The caption line at the top of a form or a panel.</summary>
    Public Class MICaptionLabel
        Inherits Label
    End Class

    Public Class MIButton
        Inherits Button

        ''' <summary>Marks a button that stands beside a combo box and belongs to it.</summary>
        Public Property IsComboButton As Boolean
    End Class

    Public Class MIComboBox
        Inherits ComboBox

        ''' <summary>Marks a field that belongs to the data of an operation (document).</summary>
        Public Property IsOperational As Boolean
    End Class

    Public Class MICheckBox
        Inherits CheckBox
    End Class

    Public Class MIRadioButton
        Inherits RadioButton
    End Class

    Public Class MIGroupBox
        Inherits GroupBox
    End Class

    Public Class MIPanel
        Inherits Panel
    End Class

    Public Class MITableLayoutPanel
        Inherits TableLayoutPanel
    End Class

    Public Class MIMaskedTextBox
        Inherits MaskedTextBox
    End Class

    Public Class MITabControl
        Inherits TabControl
    End Class

    Public Class MISplitter
        Inherits Splitter
    End Class

    Public Class MISplitContainer
        Inherits SplitContainer
    End Class

    Public Class MIToolStripMenuItem
        Inherits ToolStripMenuItem
    End Class

    Public Class MIMenuItem
        Inherits MenuItem

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal text As String, ByVal onClick As EventHandler)
            MyBase.New(text, onClick)
        End Sub

        ''' <summary>The picture of the menu item. A plain menu shows its text only.</summary>
        Public Property MenuIcon As Image
        ''' <summary>Kept for the designers; the item is drawn by the system menu, which shows its text.</summary>
        Public Shadows Property OwnerDraw As Boolean
    End Class

    ''' <summary>A button of MISkinnedToolBar, with the settings its customizing keeps.</summary>
    Public Class MIToolBarButton
        Inherits ToolBarButton

        Public Property Identifier As String
        Public Property CategoryName As String
        Public Property DisplayText As String
        Public Property StatusText As String
        ''' <summary>Whether the button stands on the bar in the default arrangement.</summary>
        Public Property IsDefault As Boolean
        Public Property MITag As Object
    End Class

    ''' <summary>
    ''' A tool bar with the program's colours and a user arrangement of its buttons. It draws as a
    ''' plain tool bar; the colours are kept for the forms that set them.
    ''' </summary>
    Public Class MISkinnedToolBar
        Inherits ToolBar

        Public Property CustomizeModeEnabled As Boolean
        ''' <summary>The identifiers of the buttons in their default order.</summary>
        Public Property DefaultButtonArrangement As String()
        Public Property GradientBorderFromColor As Color
        Public Property GradientBorderToColor As Color
        Public Property HighlightBorderColor As Color
        Public Property SeparatorColor As Color
        Public Property ParentControlDock As DockStyle

        ''' <summary>The buttons in the order they stand on the bar.</summary>
        Public ReadOnly Property MIButtons As ToolBarButtonCollection
            Get
                Return Me.Buttons
            End Get
        End Property
    End Class

    ''' <summary>
    ''' A flow panel that can paint a highlighted area (the touch screen marks the area of its goods
    ''' buttons this way).
    ''' </summary>
    Public Class MIFlowLayoutPanel
        Inherits FlowLayoutPanel

        Private m_selectedRectangle As Rectangle
        Private m_brush As Brush

        Public Property SelectedRectangle As Rectangle
            Get
                Return m_selectedRectangle
            End Get
            Set(ByVal value As Rectangle)
                m_selectedRectangle = value
                Invalidate()
            End Set
        End Property

        ''' <summary>The brush the selected rectangle is painted with; Nothing paints nothing.</summary>
        Public Property Brush As Brush
            Get
                Return m_brush
            End Get
            Set(ByVal value As Brush)
                m_brush = value
                Invalidate()
            End Set
        End Property

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            If m_brush IsNot Nothing AndAlso Not m_selectedRectangle.IsEmpty Then
                e.Graphics.FillRectangle(m_brush, m_selectedRectangle)
            End If
            MyBase.OnPaint(e)
        End Sub
    End Class

End Namespace
