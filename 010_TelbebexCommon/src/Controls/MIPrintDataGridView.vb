Imports System.Drawing.Printing

Namespace Controls

    ''' <summary>
    ''' A grid as a printable document (CashBookForm prints its entries and totals with it): the
    ''' title, then the visible columns with their header texts, then the rows the currency manager
    ''' shows, in the grid's order and formatting, page after page.
    ''' </summary>
    Public Class MIPrintDataGridView
        Inherits PrintDocument

        Private ReadOnly m_grid As DataGridView
        Private ReadOnly m_manager As CurrencyManager
        Private ReadOnly m_title As String
        ''' <summary>
        ''' Index of the first grid row not yet printed; it carries over from one OnPrintPage call
        ''' to the next, so each page goes on where the last one stopped.
        ''' </summary>
        Private m_nextRow As Integer

        Public Sub New(ByVal grid As DataGridView, ByVal manager As CurrencyManager, ByVal title As String)
            m_grid = grid
            m_manager = manager
            m_title = title
            DocumentName = title
        End Sub

        Protected Overrides Sub OnBeginPrint(ByVal e As PrintEventArgs)
            MyBase.OnBeginPrint(e)
            ' Reset at the start of every print run; without it a second run of the same document
            ' would begin past the last row and print only the title and header.
            m_nextRow = 0
        End Sub

        Protected Overrides Sub OnPrintPage(ByVal e As PrintPageEventArgs)
            MyBase.OnPrintPage(e)
            Dim columns As List(Of DataGridViewColumn) = m_grid.Columns.Cast(Of DataGridViewColumn)() _
                .Where(Function(c) c.Visible).OrderBy(Function(c) c.DisplayIndex).ToList()
            Dim bounds As Rectangle = e.MarginBounds
            ' Math.Max keeps the divisor at least 1, so a grid with no visible columns gives no
            ' division by zero.
            Dim totalWidth As Integer = Math.Max(1, columns.Sum(Function(c) c.Width))
            ' Columns are stretched or shrunk in proportion to fill the margin width; for example,
            ' columns of 100 and 300 pixels on a 650-wide margin give scale 1.625, drawn 162.5 and
            ' 487.5 wide.
            Dim scale As Single = CSng(bounds.Width / totalWidth)
            Dim font As Font = m_grid.Font
            Dim lineHeight As Single = font.GetHeight(e.Graphics) + 4
            Dim y As Single = bounds.Top

            ' The title and the column headers are drawn again at the top of every page, before
            ' that page's rows.
            Using titleFont As New Font(font.FontFamily, font.Size + 4, FontStyle.Bold), headerFont As New Font(font, FontStyle.Bold)
                e.Graphics.DrawString(m_title, titleFont, Brushes.Black, bounds.Left, y)
                y += titleFont.GetHeight(e.Graphics) + 6
                DrawLine(e.Graphics, columns, scale, bounds.Left, y, headerFont, Function(c) c.HeaderText)
                y += lineHeight
            End Using
            e.Graphics.DrawLine(Pens.Black, bounds.Left, y, bounds.Right, y)

            ' With a currency manager its Count limits the rows; the loop also stops at the grid's
            ' own row count, so no row index past the grid is read.
            Dim rowCount As Integer = If(m_manager IsNot Nothing, m_manager.Count, m_grid.Rows.Count)
            ' A row is printed only if it fits whole above the bottom margin; for example, 7 rows
            ' with room for 3 per page print as rows 0 to 2, 3 to 5, then 6.
            While m_nextRow < rowCount AndAlso m_nextRow < m_grid.Rows.Count AndAlso y + lineHeight <= bounds.Bottom
                Dim row As DataGridViewRow = m_grid.Rows(m_nextRow)
                DrawLine(e.Graphics, columns, scale, bounds.Left, y, font,
                         Function(c) Convert.ToString(row.Cells(c.Index).FormattedValue))
                y += lineHeight
                m_nextRow += 1
            End While
            ' Uses the same limit as the loop, so another page is asked for only while rows
            ' remain.
            e.HasMorePages = m_nextRow < Math.Min(rowCount, m_grid.Rows.Count)
        End Sub

        ''' <summary>
        ''' Lays one line out left to right: each column gets a single-line box as wide as its
        ''' scaled width, and text too long for the box is cut with an ellipsis.
        ''' </summary>
        Private Shared Sub DrawLine(ByVal g As Graphics, ByVal columns As List(Of DataGridViewColumn), ByVal scale As Single,
                                    ByVal left As Single, ByVal y As Single, ByVal font As Font,
                                    ByVal text As Func(Of DataGridViewColumn, String))
            Dim x As Single = left
            For Each column As DataGridViewColumn In columns
                Dim width As Single = column.Width * scale
                Using format As New StringFormat With {.Trimming = StringTrimming.EllipsisCharacter, .FormatFlags = StringFormatFlags.NoWrap}
                    ' Only MiddleRight columns are drawn flush right; every other alignment draws
                    ' from the left.
                    If column.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight Then format.Alignment = StringAlignment.Far
                    g.DrawString(text(column), font, Brushes.Black, New RectangleF(x, y, width, font.GetHeight(g) + 2), format)
                End Using
                x += width
            Next
        End Sub

    End Class

    ''' <summary>The print preview window of the program (maximised by its callers).</summary>
    Public Class MIPrintPreviewDialog
        Inherits PrintPreviewDialog
    End Class

End Namespace
