Imports System.Drawing.Drawing2D

Namespace My.Resources

    ''' <summary>
    ''' The pictures of the program's forms (My.Resources). The image files are not part of the
    ''' sources, so each picture is drawn here once, small and plain, and then reused.
    ''' </summary>
    Friend Module Resources

        ''' <summary>
        ''' Pictures already drawn, keyed by name; entries are only ever added here, so every later
        ''' use of a property returns the same Bitmap object.
        ''' </summary>
        Private ReadOnly s_pictures As New Dictionary(Of String, Bitmap)

        ''' <summary>
        ''' Returns the cached picture for name, or draws a new size-by-size one with draw and keeps
        ''' it; once a name is cached, a later call's size and draw are ignored.
        ''' </summary>
        Private Function Picture(ByVal name As String, ByVal size As Integer, ByVal draw As Action(Of Graphics, Integer)) As Bitmap
            ' The lock keeps two threads from both drawing the same name and storing different
            ' bitmaps.
            SyncLock s_pictures
                Dim result As Bitmap = Nothing
                ' When the name is found, TryGetValue has already put the cached bitmap in result.
                If Not s_pictures.TryGetValue(name, result) Then
                    result = New Bitmap(size, size)
                    Using g As Graphics = Graphics.FromImage(result)
                        g.SmoothingMode = SmoothingMode.AntiAlias
                        ' Clearing to transparent leaves every pixel that draw doesn't paint
                        ' see-through behind the icon.
                        g.Clear(Color.Transparent)
                        draw(g, size)
                    End Using
                    ' The bitmap is stored only after its Graphics is disposed, so a cached
                    ' picture is always fully drawn.
                    s_pictures(name) = result
                End If
                Return result
            End SyncLock
        End Function

        ''' <summary>
        ''' Points are fractions of size, so the mark scales; at 16 the pen is about 2.67 wide
        ''' through (2.4, 8.8), (6.4, 12.8), (13.6, 3.2).
        ''' </summary>
        Private Sub DrawCheck(ByVal g As Graphics, ByVal size As Integer, ByVal color As Color)
            Using pen As New Pen(color, size / 6.0F)
                g.DrawLines(pen, New PointF() {New PointF(size * 0.15F, size * 0.55F), New PointF(size * 0.4F, size * 0.8F), New PointF(size * 0.85F, size * 0.2F)})
            End Using
        End Sub

        ''' <summary>A right arrow (the current page of a wizard).</summary>
        Friend ReadOnly Property ArrowRight() As Bitmap
            Get
                ' A triangle with its point at the right middle; at 16 its corners are (3.2, 2.4),
                ' (13.6, 8) and (3.2, 13.6).
                Return Picture("ArrowRight", 16, Sub(g, s)
                                                     Using brush As New SolidBrush(Color.RoyalBlue)
                                                         g.FillPolygon(brush, New PointF() {New PointF(s * 0.2F, s * 0.15F), New PointF(s * 0.85F, s * 0.5F), New PointF(s * 0.2F, s * 0.85F)})
                                                     End Using
                                                 End Sub)
            End Get
        End Property

        ''' <summary>A blue check mark (a completed page of a wizard).</summary>
        Friend ReadOnly Property BlueCheck() As Bitmap
            Get
                Return Picture("BlueCheck", 16, Sub(g, s) DrawCheck(g, s, Color.RoyalBlue))
            End Get
        End Property

        ''' <summary>A green check mark (the item exists in the warehouse).</summary>
        Friend ReadOnly Property ExistingGood() As Bitmap
            Get
                Return Picture("ExistingGood", 16, Sub(g, s) DrawCheck(g, s, Color.ForestGreen))
            End Get
        End Property

        ''' <summary>A red cross (the item is not in the warehouse).</summary>
        Friend ReadOnly Property NotExistingGood() As Bitmap
            Get
                ' Two diagonals spanning 20% to 80% of the square cross at its centre.
                Return Picture("NotExistingGood", 16, Sub(g, s)
                                                          Using pen As New Pen(Color.Firebrick, s / 6.0F)
                                                              g.DrawLine(pen, s * 0.2F, s * 0.2F, s * 0.8F, s * 0.8F)
                                                              g.DrawLine(pen, s * 0.8F, s * 0.2F, s * 0.2F, s * 0.8F)
                                                          End Using
                                                      End Sub)
            End Get
        End Property

        ''' <summary>A circular arrow (refresh).</summary>
        Friend ReadOnly Property Refresh() As Bitmap
            Get
                Return Picture("Refresh", 16, Sub(g, s)
                                                  Using pen As New Pen(Color.ForestGreen, s / 8.0F)
                                                      ' GDI+ angles run clockwise from the x axis, so
                                                      ' starting at 30 and sweeping 300 leaves a 60-degree
                                                      ' gap at the upper right; at 16 the box is 9.6
                                                      ' square at (3.2, 3.2).
                                                      g.DrawArc(pen, s * 0.2F, s * 0.2F, s * 0.6F, s * 0.6F, 30, 300)
                                                  End Using
                                                  Using brush As New SolidBrush(Color.ForestGreen)
                                                      ' The arrowhead sits at the top right, beside the
                                                      ' gap in the arc.
                                                      g.FillPolygon(brush, New PointF() {New PointF(s * 0.62F, s * 0.05F), New PointF(s * 0.95F, s * 0.3F), New PointF(s * 0.6F, s * 0.42F)})
                                                  End Using
                                              End Sub)
            End Get
        End Property

        ''' <summary>A dashed frame with an arrow into it (drop a file here).</summary>
        Friend ReadOnly Property DragAndDrop() As Bitmap
            Get
                ' Unlike the others, the frame's pen stays 2 wide at any size; at 48 the frame
                ' spans (4.8, 16.8) to (43.2, 43.2).
                Return Picture("DragAndDrop", 48, Sub(g, s)
                                                      Using pen As New Pen(Color.Gray, 2) With {.DashStyle = DashStyle.Dash}
                                                          g.DrawRectangle(pen, s * 0.1F, s * 0.35F, s * 0.8F, s * 0.55F)
                                                      End Using
                                                      Using brush As New SolidBrush(Color.RoyalBlue)
                                                          g.FillRectangle(brush, s * 0.44F, s * 0.05F, s * 0.12F, s * 0.3F)
                                                          ' The shaft ends at 0.35 of the size, where the head
                                                          ' starts, so the head's tip at 0.6 reaches inside
                                                          ' the frame's top edge.
                                                          g.FillPolygon(brush, New PointF() {New PointF(s * 0.3F, s * 0.35F), New PointF(s * 0.7F, s * 0.35F), New PointF(s * 0.5F, s * 0.6F)})
                                                      End Using
                                                  End Sub)
            End Get
        End Property

    End Module

End Namespace
