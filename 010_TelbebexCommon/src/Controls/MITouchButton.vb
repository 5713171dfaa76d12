Namespace Controls

    ''' <summary>
    ''' A large button of the touch screen. Besides its caption it shows two small texts (the
    ''' touch screen puts the item code in Field1 at the top and the price in Field2 at the bottom).
    ''' </summary>
    Public Class MITouchButton
        Inherits Button

        ''' <summary>The edge of the button a text field stands at.</summary>
        ''' <remarks>Takes Common.CommonModule.TGravity by value (Top = 0, Bottom = 1).</remarks>
        Public Enum TextGravity
            Top = 0
            Bottom = 1
        End Enum

        ''' <summary>A small text drawn on the button.</summary>
        Public Class TextField
            Public Property Text As String
            Public Property Font As Font
            Public Property Visible As Boolean = True
            Public Property Gravity As TextGravity
        End Class

        Private m_field1 As New TextField()
        Private m_field2 As New TextField() With {.Gravity = TextGravity.Bottom}

        Public Property Field1 As TextField
            Get
                Return m_field1
            End Get
            Set(ByVal value As TextField)
                m_field1 = value
                Invalidate()
            End Set
        End Property

        Public Property Field2 As TextField
            Get
                Return m_field2
            End Get
            Set(ByVal value As TextField)
                m_field2 = value
                Invalidate()
            End Set
        End Property

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            DrawField(e.Graphics, m_field1)
            DrawField(e.Graphics, m_field2)
        End Sub

        Private Sub DrawField(ByVal g As Graphics, ByVal field As TextField)
            If field Is Nothing OrElse Not field.Visible OrElse String.IsNullOrEmpty(field.Text) Then Return
            Dim flags As TextFormatFlags = TextFormatFlags.HorizontalCenter Or TextFormatFlags.SingleLine Or
                If(field.Gravity = TextGravity.Bottom, TextFormatFlags.Bottom, TextFormatFlags.Top)
            TextRenderer.DrawText(g, field.Text, If(field.Font, Font), Rectangle.Inflate(ClientRectangle, -3, -3), ForeColor, flags)
        End Sub
    End Class

End Namespace
