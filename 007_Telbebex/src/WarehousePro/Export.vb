' Exports the rows of a DataGridView whose DataSource is a DataView to Excel, Word, XML, HTML or
' boxed text files, or mails them as an HTML table. Callers enter through ExportToFile, which
' stores the grid in a shared field and picks a writer from the file extension, or through
' SendDataViaEmail. Every writer then reads the grid and its DataView from shared fields, so those
' fields must be set before a writer runs. Init fills the shared column count, header texts,
' alignment and row buffer that the text, HTML, Word and older Excel writers use. Each writer
' reports its own errors through ErrorReport, and most then open the produced file with its
' associated program.
Imports Telbebex.WarehousePro
Imports Telbebex.Controls
Imports System.Data.OleDb
Imports System.IO
Imports System.Data
Imports Telbebex.Common
Imports Telbebex.Resources
Imports System.ComponentModel

Namespace WarehousePro
''' <summary>
''' All export state lives in Shared fields and all export methods are Shared. The instance only
''' carries the Dispose pattern, which has nothing to release.
''' </summary>
Public Class Export : Implements IDisposable
    ''' <summary>
    ''' The grid being exported. ExportToFile and SendDataViaEmail set it, and every writer and Init
    ''' read it, so a writer called without one of those entry points first would use whatever grid
    ''' was stored last.
    ''' </summary>
    Private Shared m_ExportDataGridView As DataGridView
    ''' <summary>
    ''' One value for the whole export, not one per column. Init overwrites it for each column whose
    ''' alignment is one of the three middle alignments, so it ends up holding the last such
    ''' column's value.
    ''' </summary>
    Private Shared m_alignment As Integer
    ''' <summary>
    ''' Header texts indexed like the grid's columns. ExportToTextFile may shorten entries in place,
    ''' and Init rebuilds them on every export.
    ''' </summary>
    Private Shared m_ColHeaders() As String
    Private Shared m_ColCount As Integer = 0
    Private Shared m_DataView As DataView
    ''' <summary>
    ''' Per-row buffer for one column at a time, sized by Init to the view's row count and reused
    ''' column after column by ExportToExcel.
    ''' </summary>
    Private Shared m_RowContent() As String
    Private Shared m_ColumnIndex As Integer

    Private Shared Sub Init()

        Try
            ' DataGridViewElementStates.None applies no state filter, so hidden columns are
            ' counted as well.
            m_ColCount = m_ExportDataGridView.Columns.GetColumnCount(DataGridViewElementStates.None)
            ' With zero columns this becomes ReDim(-1), which gives an empty array rather than an
            ' error.
            ReDim m_ColHeaders(m_ColCount - 1)
            ' DirectCast throws InvalidCastException if the grid is bound to anything other than a
            ' DataView; the Catch below reports it, and the shared fields stay partly filled.
            m_DataView = DirectCast(m_ExportDataGridView.DataSource, DataView)
            ReDim m_RowContent(m_DataView.Count - 1)

            Dim i As Integer
            For i = 0 To m_ColCount - 1

                ' Alignments other than MiddleLeft, MiddleCenter and MiddleRight match no Case and
                ' leave m_alignment at its previous value.
                Select Case m_ExportDataGridView.Columns(i).DefaultCellStyle.Alignment
                    Case DataGridViewContentAlignment.MiddleLeft : m_alignment = 1
                    Case DataGridViewContentAlignment.MiddleCenter : m_alignment = 3
                    Case DataGridViewContentAlignment.MiddleRight : m_alignment = 4
                End Select

                m_ColHeaders(i) = m_ExportDataGridView.Columns(i).HeaderText
            Next


        Catch ex As Exception
            ErrorReport.ShowError(ex, "Export.Init ", "")
        End Try
    End Sub

#Region " IDisposable Support "
    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean).
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        ' Standard Dispose pattern: the managed branch is empty and the flag only records that
        ' Dispose ran.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    Private disposed As Boolean = False
    ' IDisposable
    Private Overloads Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposed Then
            If disposing Then

            End If
        End If
        Me.disposed = True
    End Sub

#End Region

#Region " Export " 

    Public Overloads Shared Sub ExportToFile(ByVal FullPath As String, ByVal dg As DataGridView)
        Dim i As Integer
        ' The extension is taken from FileInfo below, so this index does not affect which writer
        ' is chosen.
        i = FullPath.IndexOf(".")

        m_ExportDataGridView = dg

        Dim myFile As System.IO.FileInfo
        myFile = New System.IO.FileInfo(FullPath)

        ' Busy is switched off in Finally, so the busy state is cleared even when a writer throws
        ' past its own handler.
        Common.CommonModule.Busy(True)
        Try
        ' The Extension value includes the leading dot, so "report.csv" gives ".csv". An extension
        ' matching no Case writes nothing. Both ".txt" and ".csv" produce the same fixed-width
        ' boxed table.
        Select Case myFile.Extension
            Case ".xls"
                ExportToExcel_New(FullPath)
            Case ".doc" : ExportToWord(FullPath)
            Case ".xml"
                ExportToXML(FullPath)
            Case ".txt" : ExportToTextFile(FullPath)
            Case ".csv" : ExportToTextFile(FullPath)
            Case ".html" : ExportToHTML(FullPath)
        End Select
        Catch ex As Exception
            ErrorReport.ShowError(ex, "Export.ExportToFile", "")
        Finally
        Common.CommonModule.Busy(False)
        End Try
    End Sub

    Public Shared Sub ExportToExcel_New(ByVal fullPath As String)

        Dim s_xls As xlsgen.CoXlsEngine = Nothing
        Dim s_book As xlsgen.IXlsWorkbook = Nothing
        Dim ws As xlsgen.IXlsWorksheet

        ' Column codes are character codes passed to GetEXCELColumn, so 66 gives "B" and the table
        ' starts in the second sheet column.
        Dim offset As Integer = 66 ' == B

        Try

            s_xls = New xlsgen.CoXlsEngine
            s_book = s_xls.[New](fullPath)

            ws = s_book.AddWorksheet("Telbebex")

            ' Repeats Init's column count and DataView lookup, because this writer is public and
            ' does not call Init.
            m_ColCount = m_ExportDataGridView.Columns.GetColumnCount(DataGridViewElementStates.None)
            m_DataView = DirectCast(m_ExportDataGridView.DataSource, DataView)

            ReDim m_ColHeaders(m_ColCount - 1)
            ' One alignment per column is built here, unlike the single shared m_alignment of the
            ' older writers.
            Dim m_RowAlignment(m_ColCount - 1) As xlsgen.enumHorizontalAlignment
            For i As Integer = 0 To m_ColCount - 1

                Select Case m_ExportDataGridView.Columns(i).DefaultCellStyle.Alignment
                    Case DataGridViewContentAlignment.MiddleLeft : m_RowAlignment(i) = xlsgen.enumHorizontalAlignment.halign_left
                    Case DataGridViewContentAlignment.MiddleCenter : m_RowAlignment(i) = xlsgen.enumHorizontalAlignment.halign_center
                    Case DataGridViewContentAlignment.MiddleRight : m_RowAlignment(i) = xlsgen.enumHorizontalAlignment.halign_right
                End Select

            Next
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

            Dim table_end As Integer = offset + m_ColCount


            Dim titleStyle As xlsgen.IXlsStyle = ws.NewStyle
            titleStyle.Font.Size = 14
            titleStyle.Font.Bold = 1
            titleStyle.Apply()

            If Not IsNothing(m_ExportDataGridView.Parent.Parent) Then
                ' The grid's grandparent control text, such as a form or tab caption, becomes the
                ' sheet title in row 1, column 1.
                ws.Label(1, 1) = m_ExportDataGridView.Parent.Parent.Text
            End If

            Dim Index As Integer = 0
            ' Loops over the DataTable's columns, not the grid's, so output order follows the
            ' table, and table columns that the grid lacks are skipped.
            For column As Integer = offset To offset + m_DataView.Table.Columns.Count - 1
                If m_ExportDataGridView.Columns.Contains(m_DataView.Table.Columns(column - offset).ColumnName) Then

                    ' Index counts only exported columns, so skipped table columns leave no gaps.
                    ' For example, if table columns 0 and 2 are in the grid, they land in B and C.
                    Dim columnRange As xlsgen.IXlsRange

                    ' Range covers the header row 3 down to row 3 + Count. With 5 rows and Index 0
                    ' it is "B3:B8".
                    columnRange = ws.NewRange(GetEXCELColumn(offset + Index) + "3" + ":" + GetEXCELColumn(offset + Index) + CStr(3 + m_DataView.Count))
                    ' Format and header come from the grid column whose name matches the table
                    ' column. DirectCast
                    ' throws if that column is not an MIDataGridViewTextBoxColumn.
                    columnRange.Style.Format = (DirectCast(m_ExportDataGridView.Columns(m_DataView.Table.Columns(column - offset).ColumnName), MIDataGridViewTextBoxColumn)).DefaultCellStyle.Format
                    columnRange.Style.Apply()

                    ' Label column Index + 2 equals offset + Index mapped to a letter: Index 0 is
                    ' column 2, which is "B".
                    ws.Label(3, Index + 2) = m_ExportDataGridView.Columns(m_DataView.Table.Columns(column - offset).ColumnName).HeaderText

                    For row As Integer = 0 To m_DataView.Count - 1

                        ' Data rows start at row 4, one below the header. Int32 and Double values
                        ' go in as numbers so the column format applies; any other type is written
                        ' as text through CType to String.
                        If Not IsDBNull(m_DataView(row)(column - offset)) Then
                            If m_DataView.Table.Columns(column - offset).DataType Is GetType(System.Int32) Then
                                ws.Number(3 + 1 + row, Index + 2) = CType(m_DataView(row)(column - offset), Integer)

                            ElseIf m_DataView.Table.Columns(column - offset).DataType Is GetType(System.Double) Then
                                ws.Float(3 + 1 + row, Index + 2) = CType(m_DataView(row)(column - offset), Double)

                            Else
                                ws.Label(3 + 1 + row, Index + 2) = CType(m_DataView(row)(column - offset), String)
                            End If
                        Else
                            ' Null cells still get a typed placeholder: 0 for Int32, 0.0 for
                            ' Double and a single space for text, so no cell in the block is left
                            ' empty.
                            If m_DataView.Table.Columns(column - offset).DataType Is GetType(System.Int32) Then
                                ws.Number(3 + 1 + row, Index + 2) = 0
                            ElseIf m_DataView.Table.Columns(column - offset).DataType Is GetType(System.Double) Then
                                ws.Float(3 + 1 + row, Index + 2) = 0.0
                            Else
                                ws.Label(3 + 1 + row, Index + 2) = " "
                            End If
                        End If
                    Next row

                    Index += 1
                End If
            Next column

            Dim headerRange As xlsgen.IXlsRange
            ' table_end is offset + column count, so the last header letter is table_end - 1.
            ' Three columns give "B3:D3".
            headerRange = ws.NewRange(GetEXCELColumn(offset) + "3:" + GetEXCELColumn(table_end - 1) + "3")
            headerRange.Style.Font.Bold = True
            headerRange.Style.Font.Size = 12
            headerRange.Style.Pattern.BackgroundColor = RGB(192, 192, 192)
            headerRange.Apply()

            Dim dataRange As xlsgen.IXlsRange
            dataRange = ws.NewRange(GetEXCELColumn(offset) + CStr(3 + 1) + ":" + GetEXCELColumn(table_end - 1) + CStr(3 + m_DataView.Count))
            dataRange.Style.Font.Size = 10
            dataRange.Style.Font.Bold = False
            dataRange.Apply()

            ws.Columns(GetEXCELColumn(offset) + "3:" + GetEXCELColumn(table_end) + "3").AutoFit = True

        Catch ex As Exception
            ErrorReport.ShowError(ex, "ExportToExcel_New", "")
        Finally

            ' The workbook is closed even after a failure, before the file is opened below.
            If Not s_book Is Nothing Then
                s_book.Close()
            End If

            If Not s_xls Is Nothing Then
                s_xls = Nothing
            End If

        End Try

        Try
            ' Runs even when the export failed. A Win32Exception, for example when no program is
            ' registered for the extension, shows the Excel warning instead of an error report.
            System.Diagnostics.Process.Start(fullPath)
        Catch ex As System.ComponentModel.Win32Exception
            MIMessageBox.Show(Resources.Dictionary.GetResource("strExcelError"), Resources.Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
        Catch ex As Exception
            ErrorReport.ShowError(ex, "ExportToExcel_New", Resources.Dictionary.GetResource("strExportError"))
        End Try
    End Sub

    ''' <summary>
    ''' Older Excel export through COM late binding. It needs Excel installed and depends on Init
    ''' having filled the shared headers and row buffer.
    ''' </summary>
    Private Shared Sub ExportToExcel(ByVal FullPath As String)

        Dim rowCount As Integer

        Dim ColStartIndex As Integer
        Dim ColEndIndex As Integer

        Dim ExcelApplication As System.Object = Nothing
        Dim ExcelSheet As System.Object
        Dim ExcelBook As System.Object
        Dim i As Integer
        Dim CurrentCulture As Globalization.CultureInfo = Nothing
        Dim ColName As String
        Try

            ' The thread culture is switched to en-US for the COM calls and restored on both the
            ' success and failure paths.
            CurrentCulture = Threading.Thread.CurrentThread.CurrentCulture
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-US")
            Init()
            ExcelApplication = CreateObject("Excel.Application")
            ExcelBook = ExcelApplication.Workbooks.Add()
            ' Stops at Count - 1, so the last worksheet is never deleted. Alerts are turned off
            ' only around each delete so Excel does not ask for confirmation.
            For i = 1 To (ExcelBook.Worksheets.Count - 1)
                If ExcelBook.Sheets(i).name.substring(0, 5).ToLowerInvariant() = "sheet" Then
                    ExcelApplication.DisplayAlerts = False
                    ExcelBook.sheets(i).delete()
                    ExcelApplication.DisplayAlerts = True
                End If
            Next

            ExcelSheet = ExcelBook.ActiveSheet
            ColStartIndex = 66
            ' Column codes run from 66 ("B") for as many columns as the grid has; with 4 columns
            ' they cover B through E.
            ColEndIndex = ColStartIndex + m_ColCount - 1

            ExcelSheet.Range("A1").Font.Size = 14
            ExcelSheet.Range("A1").Font.Bold = True

            If Not IsNothing(m_ExportDataGridView.Parent.Parent) Then
                ExcelSheet.Range("A1").Value = m_ExportDataGridView.Parent.Parent.Text
            End If

            m_ColumnIndex = 0
            For i = ColStartIndex To ColEndIndex
                ColName = GetEXCELColumn(i)
                With ExcelSheet.Range(ColName & "3")
                    .HorizontalAlignment = m_alignment
                    ' Scales the sheet column by the ratio of the grid column's pixel width to the
                    ' cell's current width, then adds 2 as a margin.
                    .ColumnWidth = (m_ExportDataGridView.Columns(m_ColumnIndex).Width / .Width) * .ColumnWidth + 2
                    .font.bold = True
                    .font.size = 12
                    .interior.color = RGB(192, 192, 192)
                    .value = m_ColHeaders(m_ColumnIndex)
                    .borders.weight = 2
                End With


                For rowCount = 0 To m_DataView.Count - 1
                    ' Values are read by the grid column's DataPropertyName, so grid order decides
                    ' sheet order. Nulls become a single space.
                    If IsDBNull(m_DataView(rowCount)(m_ExportDataGridView.Columns(m_ColumnIndex).DataPropertyName)) Then
                        m_RowContent(rowCount) = " "
                    Else
                        m_RowContent(rowCount) = CType(m_DataView(rowCount)(m_ExportDataGridView.Columns(m_ColumnIndex).DataPropertyName), String)
                    End If
                Next
                For rowCount = 0 To m_DataView.Count - 1

                    With ExcelSheet.Range(ColName & CType((3 + rowCount + 1), String))
                        .font.size = 10
                        .value = m_RowContent(rowCount)
                        .HorizontalAlignment = m_alignment
                        ' The second grid column is always left-aligned with the value 1, the same
                        ' value Init uses for MiddleLeft.
                        If m_ColumnIndex = 1 Then
                            .HorizontalAlignment = 1
                        End If
                        .borders.weight = 2

                    End With

                Next
                m_ColumnIndex = m_ColumnIndex + 1
            Next

            ' Alerts stay off so SaveAs does not stop on an overwrite prompt.
            ExcelApplication.DisplayAlerts = False
            ExcelBook.SaveAs(FullPath)

            If Not IsNothing(ExcelApplication) Then
                ExcelApplication.Quit()
                ' Quit, ReleaseComObject and GC.Collect together let the Excel process end instead
                ' of staying in memory.
                System.Runtime.InteropServices.Marshal.ReleaseComObject(ExcelApplication)
                ExcelSheet = Nothing
                ExcelBook = Nothing
                ExcelApplication = Nothing

            End If
            GC.Collect()
            Threading.Thread.CurrentThread.CurrentCulture = CurrentCulture
            System.Diagnostics.Process.Start(FullPath)

        Catch ex As Exception
            ' The Catch uses ExcelApplication without a null check, so it assumes the failure
            ' happened after Excel was created.
            ExcelApplication.DisplayAlerts = False
            MIMessageBox.Show(Resources.Dictionary.GetResource("strExcelError"), Resources.Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
            If Not IsNothing(ExcelApplication) Then
                ExcelApplication.Quit()
                System.Runtime.InteropServices.Marshal.ReleaseComObject(ExcelApplication)
                ExcelSheet = Nothing
                ExcelBook = Nothing
                ExcelApplication = Nothing
            End If
            GC.Collect()
            Threading.Thread.CurrentThread.CurrentCulture = CurrentCulture
        End Try

    End Sub

    Private Shared Sub ExportToWord(ByVal FullPath As String)
        Dim objApp As Object
        Dim objDoc As Object
        Dim Rng As Object
        Dim Tbl As Object
        Dim rowCount As Integer
        Dim ColumnCount As Integer
        Dim Text As String = String.Empty
        Try
            Init()

            ' Word is started through COM late binding and left visible and open at the end, so
            ' the user sees the document and the file is not opened again.
            objApp = CreateObject("Word.Application")
            objDoc = objApp.Documents.Add()
            Rng = objDoc.Range
            Tbl = objDoc.Tables.Add(Rng, m_DataView.Count - 1, m_ColCount - 1)

            ' Builds tab-separated header text. The last column gets no trailing tab, so every
            ' line has the same number of fields.
            For ColumnCount = 0 To m_ColCount - 1
                If ColumnCount = m_ColCount - 1 Then
                    Text += m_ColHeaders(ColumnCount)
                    Tbl.Cell(0, ColumnCount).Range = m_ColHeaders(ColumnCount)
                    Tbl.Cell(0, ColumnCount).Width = 40
                Else
                    Tbl.Cell(0, ColumnCount).Range = m_ColHeaders(ColumnCount)
                    Tbl.Cell(0, ColumnCount).Width = 40
                    Text += m_ColHeaders(ColumnCount) + ControlChars.Tab
                End If
            Next

            Text += ControlChars.CrLf

            For rowCount = 0 To m_DataView.Count - 1
                For ColumnCount = 0 To m_ColCount - 1
                    If ColumnCount = m_ColCount - 1 Then
                        ' Values are concatenated through &, so a DBNull cell adds nothing and
                        ' that field stays empty.
                        Text &= m_DataView(rowCount)(m_ExportDataGridView.Columns(ColumnCount).DataPropertyName)
                    Else
                        Text &= m_DataView(rowCount)(m_ExportDataGridView.Columns(ColumnCount).DataPropertyName) & ControlChars.Tab
                    End If
                Next
                Text &= ControlChars.CrLf
            Next

            ' Replacing the whole range text and converting it with the tab separator gives a
            ' table with one row per line and one column per tab-separated field.
            Rng.Text = Text
            Rng.ConvertToTable(ControlChars.Tab)

            objApp.DisplayAlerts = True
            objDoc.SaveAs(FullPath)
            objApp.Visible = True

        Catch ex As Exception
            ErrorReport.ShowError(ex, "Export.ExportToWord", "")
        End Try

    End Sub

    Private Shared Sub ExportToHTML(ByVal FullPath As String)
        ' The stream is created outside the Try, so a bad path or locked file throws to
        ' ExportToFile's handler instead of this method's.
        Dim fs As New FileStream(FullPath, FileMode.Create, FileAccess.Write)
        Dim bs As New BufferedStream(fs)
        Dim sw As New StreamWriter(bs)
        Dim rowCount As Integer
        Dim ColumnCount As Integer
        Dim m_Width As Integer

        Try
            Init()
            sw.WriteLine("<html>")
            sw.WriteLine("<head>")
            sw.WriteLine("<title>")
            sw.WriteLine("Test")
            sw.WriteLine("</title>")
            sw.WriteLine("</head>")
            sw.WriteLine("<body>")
            sw.WriteLine("<table border=1>")
            sw.WriteLine("<tr>")
            For ColumnCount = 0 To m_ColCount - 1
                ' Width is the column's share of the grid width as a percentage. A 150-pixel
                ' column in a 600-pixel grid gives 25, and CType rounds fractions to the nearest
                ' whole number.
                m_Width = CType(m_ExportDataGridView.Columns(ColumnCount).Width / _
                    m_ExportDataGridView.Width * 100, Integer)
                sw.WriteLine("<td width={0}%><b>{1}</b></td>", m_Width, _
                        m_ColHeaders(ColumnCount))
            Next
            sw.WriteLine("</tr>")
            sw.WriteLine()

            For rowCount = 0 To m_DataView.Count - 1
                sw.WriteLine("<tr>")
                For ColumnCount = 0 To m_ColCount - 1
                    m_Width = CType(m_ExportDataGridView.Columns(ColumnCount).Width / _
                        m_ExportDataGridView.Width * 100, Integer)
                    ' Cells that are empty or only whitespace after Trim become "&nbsp", so the
                    ' table cell still draws its border.
                    sw.WriteLine("<td width={0}%>{1}</td>", _
                        m_Width, IIf(Trim(m_DataView(rowCount) _
                        (m_ExportDataGridView.Columns(ColumnCount).DataPropertyName).ToString()) = _
                        String.Empty, "&nbsp", _
                        m_DataView(rowCount) _
                        (m_ExportDataGridView.Columns(ColumnCount).DataPropertyName)))
                Next
                sw.WriteLine("</tr>")
                sw.WriteLine()
            Next
            sw.WriteLine("</table>")
            sw.WriteLine("</hr>")
            sw.WriteLine("</body>")
            sw.WriteLine("</html>")
        Catch ex As Exception
            ErrorReport.ShowError(ex, "Export.ExportToHTML", "")
        Finally
            ' Closing the writer flushes the buffered and file streams. The file is then opened
            ' even if the writing failed partway.
            sw.Close()
            System.Diagnostics.Process.Start(FullPath)
        End Try
    End Sub

    Private Shared Sub ExportToXML(ByVal fullpath As String)
        Dim dtset As New DataSet("DataGridExport")
        Try
            m_DataView = DirectCast(m_ExportDataGridView.DataSource, DataView)
            ' Writes the DataSet that owns the view, so every table and row in it is saved, not
            ' only the rows the view's filter shows or the columns the grid displays.
            m_DataView.DataViewManager.DataSet.WriteXml(fullpath)
        Catch ex As Exception
            ErrorReport.ShowError(ex, "Export.ExportToXML", "")
        Finally
            ' Opens the file even after a failed write; if nothing was written, Process.Start
            ' throws to ExportToFile's handler.
            System.Diagnostics.Process.Start(fullpath)
        End Try
    End Sub


    Private Shared Sub ExportToTextFile(ByVal FullPath As String)
        Dim fs As New FileStream(FullPath, FileMode.Create, FileAccess.Write)
        Dim sw As New StreamWriter(fs)
        Dim rowCount As Integer
        Dim colCount As Integer
        Try
            Init()
            ' Each column takes 20 characters plus one separator. With 3 columns the rule line is
            ' 63 characters and then a closing "|".
            sw.Write(StrDup(20 * m_ColCount + m_ColCount, Chr(151)))
            sw.WriteLine("|")
            For colCount = 0 To m_ColCount - 1
                If (colCount = 0) Then
                    sw.Write("|")
                End If
                ' Text longer than 19 characters is cut to 16 and given "...", which totals 19.
                ' For example, a 25-character header becomes 19 characters followed by one space
                ' of padding.
                If m_ColHeaders(colCount).Length > 19 Then
                    ' The shortened header is stored back into the shared array, which Init
                    ' rebuilds on the next export.
                    m_ColHeaders(colCount) = m_ColHeaders(colCount).Substring(0, 16) + "..."
                End If
                sw.Write(m_ColHeaders(colCount) + Space(20 - m_ColHeaders(colCount).Length) + "|")
            Next
            sw.WriteLine()
            sw.Write(StrDup(20 * m_ColCount + m_ColCount, Chr(151)))
            sw.WriteLine("|")

            For rowCount = 0 To m_DataView.Count - 1
                For colCount = 0 To m_ColCount - 1
                    If (colCount = 0) Then
                        sw.Write("|")
                    End If
                    Dim temp As String
                    If Not IsDBNull(m_DataView(rowCount)(m_ExportDataGridView.Columns(colCount).DataPropertyName)) Then
                        temp = CType(m_DataView(rowCount)(m_ExportDataGridView.Columns(colCount).DataPropertyName), String)
                    Else
                        temp = " "
                    End If
                    If temp.Length > 19 Then
                        temp = temp.Substring(0, 16) + "..."
                    End If
                    ' Space(20 - Length) pads every value to 20 characters, so the "|" separators
                    ' line up down the file.
                    sw.Write(temp + Space(20 - temp.Length) + "|")
                Next
                sw.WriteLine()
            Next
            sw.Write(StrDup(20 * m_ColCount + m_ColCount, Chr(151)))

            sw.WriteLine("|")
        Catch ex As Exception
            ErrorReport.ShowError(ex, "Export.ExportToTextFile", "")
        Finally
            ' The writer and the stream are both closed before the file is opened, so the viewer
            ' reads the complete content.
            sw.Close()
            fs.Close()
            System.Diagnostics.Process.Start(FullPath)
        End Try

    End Sub

    ''' <summary>
    ''' Builds the same kind of table as ExportToHTML, but in a string, and sends it as the HTML
    ''' body of a message with a fixed subject through the given SMTP host.
    ''' </summary>
    Public Shared Sub SendDataViaEmail(ByVal dg As DataGridView, ByVal ToMail As String, ByVal From As String, ByVal smtpServer As String)
        Dim row As Integer
        Dim col As Integer
        Dim width As Integer
        m_ExportDataGridView = dg
        Try
            Init()
            Dim html As String
            html = String.Empty
            html = html + "<html>" + ControlChars.CrLf
            html = html + ControlChars.Tab + "<head>" + ControlChars.CrLf
            html = html + ControlChars.Tab + ControlChars.Tab + "<title>"
            html = html + "Test"
            html = html + ControlChars.Tab + ControlChars.Tab + "</title>" + ControlChars.CrLf
            html = html + ControlChars.Tab + "</head>" + ControlChars.CrLf
            html = html + ControlChars.Tab + "<body>" + ControlChars.CrLf
            html = html + ControlChars.Tab + ControlChars.Tab + "<table border=1>" + ControlChars.CrLf
            html = html + ControlChars.Tab + ControlChars.Tab + ControlChars.Tab + "<tr>" + ControlChars.CrLf
            ' Header cells are appended without tabs or line breaks, so the whole header row sits
            ' on one line of the body.
            For col = 0 To m_ColCount - 1
                width = CType(m_ExportDataGridView.Columns(col).Width / _
                    m_ExportDataGridView.Width * 100, Integer)
                html += "<td width=" & width & "%><b>" & m_ColHeaders(col) & "</b></td>"
            Next
            html = html + ControlChars.Tab + ControlChars.Tab + ControlChars.Tab + "</tr>" + ControlChars.CrLf

            For row = 0 To m_DataView.Count - 1
                html = html + ControlChars.Tab + ControlChars.Tab + ControlChars.Tab + "<tr>" + ControlChars.CrLf
                For col = 0 To m_ColCount - 1
                    width = CType(m_ExportDataGridView.Columns(col).Width / _
                        m_ExportDataGridView.Width * 100, Integer)
                    Dim cellText As String
                    ' DBNull converts to an empty string and so becomes "&nbsp". Unlike the HTML
                    ' file, whitespace-only values are not trimmed here and are kept as they are.
                    cellText = IIf(m_DataView(row) _
                        (m_ExportDataGridView.Columns(col).DataPropertyName).ToString() = _
                                    String.Empty, "&nbsp", _
                                    m_DataView(row) _
                                    (m_ExportDataGridView.Columns(col).DataPropertyName))
                    html += "<td width=" & width & "%>" & cellText & "</td>"
                Next
                html = html + ControlChars.Tab + ControlChars.Tab + ControlChars.Tab + "</tr>" + ControlChars.CrLf
            Next
            html = html + ControlChars.Tab + ControlChars.Tab + "</table>" + ControlChars.CrLf
            html = html + ControlChars.Tab + "</body>" + ControlChars.CrLf
            html = html + "</html>" + ControlChars.CrLf

            ' MailMessage(From, To, subject, body) parses both addresses, so a malformed address
            ' throws here and is reported by the Catch.
            Dim mail As New System.Net.Mail.MailMessage(From, ToMail, "Telbebex Warehouse Report", html)
            mail.IsBodyHtml = True
            Dim smtp As New System.Net.Mail.SmtpClient(smtpServer)
            smtp.Send(mail)
        Catch ex As Exception
            ErrorReport.ShowError(ex, "Export.SendDataViaEmail", "")
        End Try
    End Sub

    ''' <summary>
    ''' Converts a character-code column number to a sheet column name. 65 to 90 give "A" to "Z"
    ''' directly; higher codes give two letters.
    ''' </summary>
    Private Shared Function GetEXCELColumn(ByVal ASCII_ltr As Integer) As String

        '### Declare the local vars ###
        Dim sCOL_NAME As String
        Dim firstLetterIndex As Integer

        sCOL_NAME = Chr(ASCII_ltr)

        If ASCII_ltr > 90 Then

            ' Counts how many whole runs of 26 the code is past 90. For example, 91 and 116 give
            ' 0, and 117 gives 1.
            firstLetterIndex = (ASCII_ltr - 90 - 1) \ 26

            ' For example, 91 gives "A" & Chr(65) = "AA", 116 gives "AZ", and 117 gives "B" &
            ' Chr(65) = "BA".
            sCOL_NAME = Chr(65 + firstLetterIndex) & Chr(65 + ASCII_ltr - 90 - 1 - (26 * firstLetterIndex))

        End If

        Return (sCOL_NAME)

    End Function

#End Region


End Class
End Namespace
