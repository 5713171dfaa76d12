Namespace Controls

    ''' <summary>A page of WizardControl; its caption names it in the header and the pane.</summary>
    Public Class WizardPage
        Inherits Panel

        ''' <summary>
        ''' Shown in bold in the header while the page is selected, and in the pane's list of pages.
        ''' </summary>
        Public Property Caption As String
    End Class

    ''' <summary>
    ''' A wizard: its pages (WizardPage children, in the order of Pages) are shown one at a time
    ''' under a header with the caption of the page, beside a pane that lists the pages and marks the
    ''' ones done. MoveNext and MovePrevious step through them; each step raises
    ''' SelectedPageChanged with the place of the new page.
    ''' </summary>
    Public Class WizardControl
        Inherits UserControl

        ''' <summary>Where the selected page stands among the pages.</summary>
        Public Enum SelectedPageType
            ''' <summary>
            ''' FirstPage wins when index is 0, so a wizard with a single page reports FirstPage,
            ''' not LastPage.
            ''' </summary>
            FirstPage
            MiddlePage
            LastPage
        End Enum

        ''' <summary>
        ''' Raised only by the SelectedPage setter, and only when the new page differs and is found
        ''' in Pages.
        ''' </summary>
        Public Event SelectedPageChanged(ByVal pageType As SelectedPageType)

        Private Const HeaderHeight As Integer = 60
        Private Const PaneWidth As Integer = 180

        Private ReadOnly m_header As New Panel() With {.Dock = DockStyle.Top, .Height = HeaderHeight}
        Private ReadOnly m_pane As New Panel() With {.Dock = DockStyle.Left, .Width = PaneWidth}
        Private m_pages As WizardPage()
        Private m_selectedPage As WizardPage
        Private m_headerImage As Image
        Private m_completedPageIcon As Image
        Private m_selectedPageIcon As Image
        Private m_showPaneSplitter As Boolean = True

        ''' <summary>
        ''' Pane is added before header, so the header lies further back and docks first, spanning
        ''' the full width with the pane below it; the Panels do not trigger the WizardPage branch
        ''' of OnControlAdded.
        ''' </summary>
        Public Sub New()
            Controls.Add(m_pane)
            Controls.Add(m_header)
            AddHandler m_header.Paint, AddressOf Header_Paint
            AddHandler m_pane.Paint, AddressOf Pane_Paint
        End Sub

#Region "Pages"

        ''' <summary>The pages in the order the wizard goes through them.</summary>
        Public Property Pages As WizardPage()
            Get
                Return m_pages
            End Get
            Set(ByVal value As WizardPage())
                m_pages = value
                ' The current selection is kept if the new array holds it, otherwise the first
                ' page is taken; a Nothing or empty array leaves the selection as it was. No
                ' SelectedPageChanged is raised here.
                If m_pages IsNot Nothing AndAlso m_pages.Length > 0 AndAlso Array.IndexOf(m_pages, m_selectedPage) < 0 Then
                    m_selectedPage = m_pages(0)
                End If
                ' Visibility is set on the WizardPage children in Controls, not on the array, so a
                ' page must also be added as a child to appear.
                ShowSelectedPage()
            End Set
        End Property

        Public Property SelectedPage As WizardPage
            Get
                Return m_selectedPage
            End Get
            Set(ByVal value As WizardPage)
                If value Is m_selectedPage Then Return
                m_selectedPage = value
                ShowSelectedPage()
                ' A page that is not in Pages gets index -1: it is still shown, but no event is
                ' raised.
                Dim index As Integer = SelectedIndex
                If index >= 0 Then
                    RaiseEvent SelectedPageChanged(If(index = 0, SelectedPageType.FirstPage,
                                                      If(index = m_pages.Length - 1, SelectedPageType.LastPage, SelectedPageType.MiddlePage)))
                End If
            End Set
        End Property

        ''' <summary>The place of the selected page in Pages; -1 for none.</summary>
        Public Property SelectedIndex As Integer
            Get
                If m_pages Is Nothing OrElse m_selectedPage Is Nothing Then Return -1
                Return Array.IndexOf(m_pages, m_selectedPage)
            End Get
            Set(ByVal value As Integer)
                ' Indexes the array directly, so a value outside 0 to Length-1 throws.
                SelectedPage = m_pages(value)
            End Set
        End Property

        Public Sub MoveNext()
            ' With nothing selected, SelectedIndex is -1, so MoveNext selects page 0; on the last
            ' page, or with an empty array, it does nothing.
            If m_pages IsNot Nothing AndAlso SelectedIndex < m_pages.Length - 1 Then SelectedIndex += 1
        End Sub

        Public Sub MovePrevious()
            ' Does nothing on the first page or when no page is selected.
            If SelectedIndex > 0 Then SelectedIndex -= 1
        End Sub

        Private Sub ShowSelectedPage()
            For Each child As Control In Controls
                If TypeOf child Is WizardPage Then child.Visible = child Is m_selectedPage
            Next
            m_header.Invalidate()
            m_pane.Invalidate()
        End Sub

        Protected Overrides Sub OnControlAdded(ByVal e As ControlEventArgs)
            MyBase.OnControlAdded(e)
            If TypeOf e.Control Is WizardPage Then
                ' A page added later stays hidden unless it is already the selected one.
                e.Control.Visible = e.Control Is m_selectedPage
                ' The header and the pane take their room before the pages fill the rest.
                m_pane.SendToBack()
                m_header.SendToBack()
            End If
        End Sub

#End Region

#Region "Header and pane"

        Public Property HeaderImage As Image
            Get
                Return m_headerImage
            End Get
            Set(ByVal value As Image)
                m_headerImage = value
                m_header.Invalidate()
            End Set
        End Property

        ''' <summary>The mark of the pages already passed, in the pane.</summary>
        Public Property CompletedPageIcon As Image
            Get
                Return m_completedPageIcon
            End Get
            Set(ByVal value As Image)
                m_completedPageIcon = value
                m_pane.Invalidate()
            End Set
        End Property

        ''' <summary>The mark of the selected page, in the pane.</summary>
        Public Property SelectedPageIcon As Image
            Get
                Return m_selectedPageIcon
            End Get
            Set(ByVal value As Image)
                m_selectedPageIcon = value
                m_pane.Invalidate()
            End Set
        End Property

        Public Property ShowHeader As Boolean
            Get
                Return m_header.Visible
            End Get
            Set(ByVal value As Boolean)
                m_header.Visible = value
            End Set
        End Property

        Public Property ShowPane As Boolean
            Get
                Return m_pane.Visible
            End Get
            Set(ByVal value As Boolean)
                m_pane.Visible = value
            End Set
        End Property

        ''' <summary>Draws a line between the pane and the page.</summary>
        Public Property ShowPaneSplitter As Boolean
            Get
                Return m_showPaneSplitter
            End Get
            Set(ByVal value As Boolean)
                m_showPaneSplitter = value
                m_pane.Invalidate()
            End Set
        End Property

        Private Sub Header_Paint(ByVal sender As Object, ByVal e As PaintEventArgs)
            Dim textRight As Integer = m_header.Width - 8
            If m_headerImage IsNot Nothing Then
                ' The image fits inside a 4-pixel border, keeping its proportions; a 100x80 image
                ' in the 60-high header gets height 52 and width 65, drawn at x = Width-69, and
                ' the caption's right edge moves left by 69.
                Dim height As Integer = Math.Min(m_headerImage.Height, m_header.Height - 8)
                Dim width As Integer = CInt(m_headerImage.Width * height / Math.Max(m_headerImage.Height, 1))
                e.Graphics.DrawImage(m_headerImage, m_header.Width - width - 4, 4, width, height)
                textRight -= width + 4
            End If
            If m_selectedPage IsNot Nothing Then
                ' The caption font is 2 points larger and bold, and is disposed after each paint.
                Using captionFont As New Font(Font.FontFamily, Font.Size + 2, FontStyle.Bold)
                    ' Text runs from x 8 to the image's left edge; Math.Max keeps the width from
                    ' going negative in a narrow header.
                    TextRenderer.DrawText(e.Graphics, m_selectedPage.Caption, captionFont,
                                          New Rectangle(8, 0, Math.Max(textRight - 8, 0), m_header.Height), ForeColor,
                                          TextFormatFlags.VerticalCenter Or TextFormatFlags.WordBreak)
                End Using
            End If
            e.Graphics.DrawLine(SystemPens.ControlDark, 0, m_header.Height - 1, m_header.Width, m_header.Height - 1)
        End Sub

        Private Sub Pane_Paint(ByVal sender As Object, ByVal e As PaintEventArgs)
            If m_pages IsNot Nothing Then
                Dim selected As Integer = SelectedIndex
                ' Captions are listed every 24 pixels from top 12; page index 2 stands at 60.
                Dim top As Integer = 12
                For i As Integer = 0 To m_pages.Length - 1
                    ' Pages before the selected one get the completed icon and the selected one
                    ' its own icon; later pages get none, as do all pages when nothing is selected
                    ' (-1).
                    Dim icon As Image = If(i < selected, m_completedPageIcon, If(i = selected, m_selectedPageIcon, Nothing))
                    If icon IsNot Nothing Then e.Graphics.DrawImage(icon, 6, top, 16, 16)
                    Using pageFont As New Font(Font, If(i = selected, FontStyle.Bold, FontStyle.Regular))
                        TextRenderer.DrawText(e.Graphics, m_pages(i).Caption, pageFont, New Point(26, top + 1), ForeColor)
                    End Using
                    top += 24
                Next
            End If
            If m_showPaneSplitter Then
                ' Drawn on the pane's last pixel column, between it and the page.
                e.Graphics.DrawLine(SystemPens.ControlDark, m_pane.Width - 1, 0, m_pane.Width - 1, m_pane.Height)
            End If
        End Sub

#End Region

    End Class

End Namespace
