Namespace Controls

    ''' <summary>Text measuring for the layout of grids and labels (column minimum widths, label sizes).</summary>
    Public NotInheritable Class GraphicsHelper

        Private Sub New()
        End Sub

        ''' <summary>The size the text takes when drawn in the given font.</summary>
        Public Shared Function MeasureString(ByVal text As String, ByVal font As Font) As SizeF
            Using bmp As New Bitmap(1, 1), g As Graphics = Graphics.FromImage(bmp)
                Return g.MeasureString(If(text, String.Empty), font)
            End Using
        End Function

    End Class

End Namespace
