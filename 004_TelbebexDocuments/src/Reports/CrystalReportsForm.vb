Imports System.Drawing.Printing
Imports CrystalDecisions.Windows.Forms
Imports Telbebex.Controls
Imports Telbebex.Resources.Dictionary

Namespace Global.Telbebex.Reports.CrystalReports

    ''' <summary>
    ''' Preview of a Crystal document. Print sends it to the printers of the print center's setting for
    ''' the document (printer name and copies a row), or to the default printer once.
    ''' </summary>
    Public Class CrystalReportsForm
        Inherits MIForm

        ''' <summary>
        ''' WithEvents is what lets the Handles clause on btnPrint_Click bind to this button's Click
        ''' event.
        ''' </summary>
        Private WithEvents btnPrint As New Button()
        Private viewer As New CrystalReportViewer()
        Private m_document As CrystalReportsDocument
        ''' <summary>
        ''' Rows with "Path" (a printer name) and "Copies". It stays Nothing when the caption
        ''' constructor is used alone, and Print then goes to the default printer.
        ''' </summary>
        Private m_printTable As DataTable

        Public Sub New(ByVal document As CrystalReportsDocument, ByVal caption As String)
            m_document = document
            Me.Text = caption
            Me.Width = 800
            Me.Height = 600
            Me.StartPosition = FormStartPosition.CenterParent
            btnPrint.Text = GetResource("btnPrint.Text")
            btnPrint.Dock = DockStyle.Top
            viewer.Dock = DockStyle.Fill
            ' The viewer is added before the button. Docking lays out the last added control
            ' first, so the button takes the top strip and the viewer fills what is left.
            Me.Controls.Add(viewer)
            Me.Controls.Add(btnPrint)
            viewer.ReportSource = document.ReportDocument
        End Sub

        Public Sub New(ByVal document As CrystalReportsDocument, ByVal printTable As DataTable)
            ' This path leaves the title empty: the caption passed on is String.Empty.
            Me.New(document, String.Empty)
            m_printTable = printTable
        End Sub

        Private Sub btnPrint_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnPrint.Click
            Try
                ' A missing table and an empty one are treated alike. Either way the document
                ' prints once, on the printer that a fresh PrinterSettings names as the default.
                If m_printTable Is Nothing OrElse m_printTable.Rows.Count = 0 Then
                    m_document.PrintDocument(New PrinterSettings().PrinterName, 1)
                Else
                    For Each row As DataRow In m_printTable.Rows
                        ' A row with Copies of 0 or less is skipped. A DBNull in Path or Copies
                        ' fails the conversion and goes to the Catch below.
                        If CInt(row("Copies")) > 0 Then m_document.PrintDocument(CStr(row("Path")), CInt(row("Copies")))
                    Next
                End If
                ' The form is closed only after every row has printed. On an exception it stays
                ' open behind the error report.
                Me.Close()
            Catch ex As Exception
                ErrorReport.ShowError(ex, "Telbebex.Reports.CrystalReportsForm.btnPrint_Click()", GetResource("strErrorPrintingDocument"))
            End Try
        End Sub

    End Class

End Namespace
