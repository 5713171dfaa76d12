Imports System.ComponentModel
Imports System.Globalization

Namespace Controls

    ''' <summary>
    ''' The text box of the program's forms: it can take numbers only, be kept from staying empty,
    ''' show a cue while empty and carry a browse button.
    ''' </summary>
    Public Class MITextBox
        Inherits TextBox

        Private m_hasBrowseButton As Boolean
        Private m_browseButton As Button
        Private m_cue As String
        Private m_cueLabel As Label

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal container As IContainer)
            Me.New()
            If container IsNot Nothing Then container.Add(Me)
        End Sub

        ''' <summary>
        ''' Typed characters other than digits are refused; one decimal separator is let through,
        ''' so sums can be typed too.
        ''' </summary>
        Public Property NumbersOnly As Boolean

        ''' <summary>
        ''' Lets a numbers-only box be left empty. Without it, an empty numbers-only box is given 0
        ''' when it is left.
        ''' </summary>
        Public Property EnableEmpty As Boolean

        ''' <summary>Marks a field that belongs to the data of an operation (document).</summary>
        Public Property IsOperational As Boolean

        ''' <summary>The grey hint shown while the box is empty and has no focus.</summary>
        Public Property Cue As String
            Get
                Return m_cue
            End Get
            Set(ByVal value As String)
                m_cue = value
                UpdateCue()
            End Set
        End Property

        ''' <summary>
        ''' Shows a "..." button at the right of the box. Clicking it acts as a double click on the
        ''' box, where the forms open their choosers (calendar, nomenclatures).
        ''' </summary>
        Public Property BrowseButton As Boolean
            Get
                Return m_hasBrowseButton
            End Get
            Set(ByVal value As Boolean)
                m_hasBrowseButton = value
                If value AndAlso m_browseButton Is Nothing Then
                    Browse_Button = New Button() With {.Text = "...", .Width = 20, .TabStop = False, .Cursor = Cursors.Default,
                                                       .BackColor = SystemColors.Control, .Padding = Padding.Empty}
                End If
                If m_browseButton IsNot Nothing Then m_browseButton.Visible = value
                PlaceParts()
            End Set
        End Property

        ''' <summary>The button shown by BrowseButton; Nothing until one is needed.</summary>
        Public Property Browse_Button As Button
            Get
                Return m_browseButton
            End Get
            Set(ByVal value As Button)
                If m_browseButton IsNot Nothing Then
                    RemoveHandler m_browseButton.Click, AddressOf BrowseButton_Click
                    Controls.Remove(m_browseButton)
                End If
                m_browseButton = value
                If value IsNot Nothing Then
                    value.Visible = m_hasBrowseButton
                    AddHandler value.Click, AddressOf BrowseButton_Click
                    Controls.Add(value)
                    PlaceParts()
                End If
            End Set
        End Property

        ''' <summary>
        ''' Keeps the browse button at the right edge, as high as the box, and the cue over the rest.
        ''' </summary>
        Private Sub PlaceParts()
            Dim buttonWidth As Integer = 0
            If m_browseButton IsNot Nothing AndAlso m_hasBrowseButton Then
                buttonWidth = m_browseButton.Width
                m_browseButton.SetBounds(Math.Max(ClientSize.Width - buttonWidth, 0), 0, buttonWidth, ClientSize.Height)
            End If
            If m_cueLabel IsNot Nothing Then
                m_cueLabel.SetBounds(0, 0, Math.Max(ClientSize.Width - buttonWidth, 0), ClientSize.Height)
            End If
        End Sub

        Protected Overrides Sub OnSizeChanged(ByVal e As EventArgs)
            MyBase.OnSizeChanged(e)
            PlaceParts()
        End Sub

        Private Sub BrowseButton_Click(ByVal sender As Object, ByVal e As EventArgs)
            Focus()
            OnDoubleClick(EventArgs.Empty)
            OnMouseDoubleClick(New MouseEventArgs(MouseButtons.Left, 2, 0, 0, 0))
        End Sub

        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
            MyBase.OnKeyPress(e)
            ' Checked after the form's own handlers, so a handler that lets every key through
            ' does not let letters into a numbers-only box.
            If NumbersOnly AndAlso Not IsNumberInput(e.KeyChar) Then
                e.Handled = True
            End If
        End Sub

        Private Function IsNumberInput(ByVal c As Char) As Boolean
            If Char.IsControl(c) OrElse Char.IsDigit(c) Then Return True
            If c = "."c OrElse c = ","c OrElse CStr(c) = CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator Then
                ' One separator only; the selected text is about to be replaced.
                Dim rest As String = Text.Remove(SelectionStart, SelectionLength)
                Return rest.IndexOfAny(New Char() {"."c, ","c}) < 0
            End If
            Return False
        End Function

        Protected Overrides Sub OnLeave(ByVal e As EventArgs)
            If NumbersOnly AndAlso Not EnableEmpty AndAlso Text.Trim().Length = 0 Then
                Text = "0"
            End If
            MyBase.OnLeave(e)
        End Sub

        Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
            MyBase.OnTextChanged(e)
            UpdateCue()
        End Sub

        Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
            MyBase.OnGotFocus(e)
            UpdateCue()
        End Sub

        Protected Overrides Sub OnLostFocus(ByVal e As EventArgs)
            MyBase.OnLostFocus(e)
            UpdateCue()
        End Sub

        Private Sub UpdateCue()
            Dim showCue As Boolean = Not String.IsNullOrEmpty(m_cue) AndAlso TextLength = 0 AndAlso Not Focused
            If showCue AndAlso m_cueLabel Is Nothing Then
                m_cueLabel = New Label() With {.AutoSize = False, .Cursor = Cursors.IBeam}
                AddHandler m_cueLabel.Click, Sub(sender As Object, e As EventArgs) Focus()
                Controls.Add(m_cueLabel)
                PlaceParts()
            End If
            If m_cueLabel IsNot Nothing Then
                m_cueLabel.Text = m_cue
                m_cueLabel.Font = Font
                m_cueLabel.ForeColor = SystemColors.GrayText
                m_cueLabel.BackColor = BackColor
                m_cueLabel.Visible = showCue
            End If
        End Sub
    End Class

End Namespace
