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

        ''' <summary>
        ''' The height of the items; as under .NET, items the system draws (DrawMode Normal) keep the height of their
        ''' font (Mono draws them blank at the height the designers set).
        ''' </summary>
        Public Shadows Property ItemHeight As Integer
            Get
                Return MyBase.ItemHeight
            End Get
            Set(ByVal value As Integer)
                If DrawMode <> DrawMode.Normal Then MyBase.ItemHeight = value
            End Set
        End Property

        ''' <summary>Draws an item of an owner-drawn list as the system draws it (no form draws them itself).</summary>
        Protected Overrides Sub OnDrawItem(ByVal e As DrawItemEventArgs)
            e.DrawBackground()
            If e.Index >= 0 Then TextRenderer.DrawText(e.Graphics, GetItemText(Items(e.Index)), e.Font, e.Bounds, e.ForeColor, TextFormatFlags.Left Or TextFormatFlags.VerticalCenter)
            e.DrawFocusRectangle()
            MyBase.OnDrawItem(e)
        End Sub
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

        ''' <summary>The picture of the menu item, drawn in the check place of an owner-drawn item.</summary>
        Public Property MenuIcon As Image

        ''' <summary>
        ''' Draws an owner-drawn item (the forms' option menus set OwnerDraw) as a plain menu draws its own: the check
        ''' or the picture, then the text; the menu measures it by its text.
        ''' </summary>
        Protected Overrides Sub OnDrawItem(ByVal e As DrawItemEventArgs)
            MyBase.OnDrawItem(e)
            ' A hidden item is laid out with no room; Mono asks it to draw all the same.
            If Not Visible Then Return
            Dim selected As Boolean = (e.State And DrawItemState.Selected) = DrawItemState.Selected
            e.Graphics.FillRectangle(If(selected, SystemBrushes.Highlight, SystemBrushes.Menu), e.Bounds)
            Dim mark As New Rectangle(e.Bounds.Left + 2, e.Bounds.Top + 2, e.Bounds.Height - 4, e.Bounds.Height - 4)
            If MenuIcon IsNot Nothing Then
                e.Graphics.DrawImage(MenuIcon, mark)
            ElseIf Checked Then
                ControlPaint.DrawMenuGlyph(e.Graphics, mark, If(RadioCheck, MenuGlyph.Bullet, MenuGlyph.Checkmark))
            End If
            Dim color As Color = If(Not Enabled, SystemColors.GrayText, If(selected, SystemColors.HighlightText, SystemColors.MenuText))
            TextRenderer.DrawText(e.Graphics, Text, If(e.Font, SystemInformation.MenuFont),
                                  New Rectangle(mark.Right + 4, e.Bounds.Top, e.Bounds.Right - mark.Right - 4, e.Bounds.Height), color,
                                  TextFormatFlags.Left Or TextFormatFlags.VerticalCenter)
        End Sub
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
