' Stand-in for xlsgen, a COM engine that reads and writes Excel workbooks without Excel: the engine,
' workbook, worksheet, range and style members the program calls, over NPOI. A workbook opened from a
' file (a .csv file as one sheet of text) is read in memory; one made by New is written to its file when it is closed. A style applied
' to a worksheet formats the cells written after it; one applied to a range formats that range.
Option Explicit On
Imports System.IO
Imports System.Text.RegularExpressions
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel
Imports NPOI.XSSF.UserModel

Namespace xlsgen

    Public Enum enumExcelTargetVersion
        xlExcelVersion97 = 1
        xlExcelVersion2003 = 2
        xlExcelVersion2007 = 3
        xlExcelVersion2008 = 4
        xlExcelVersion2010 = 5
    End Enum

    ''' <summary>The kind of value a cell holds.</summary>
    Public Enum enumDataType
        DATETIME = 0
        XTYPE_FLOAT = 1
        XTYPE_LONG = 2
        XTYPE_STR = 3
    End Enum

    Public Enum enumHorizontalAlignment
        halign_general = 0
        halign_left = 1
        halign_center = 2
        halign_right = 3
    End Enum

    Public Interface IXlsWorkbook
        ReadOnly Property WorksheetCount As Integer
        ReadOnly Property IsUsing1904Dates As Boolean
        Function WorksheetByIndex(ByVal index As Integer) As IXlsWorksheet
        Function WorksheetByName(ByVal name As String) As IXlsWorksheet
        Function AddWorksheet(ByVal name As String) As IXlsWorksheet
        Sub Close()
    End Interface

    Public Interface IXlsWorksheet
        Property Name As String
        Property Label(ByVal row As Integer, ByVal column As Integer) As String
        Property Float(ByVal row As Integer, ByVal column As Integer) As Double
        Property Number(ByVal row As Integer, ByVal column As Integer) As Integer
        ReadOnly Property CellType(ByVal row As Integer, ByVal column As Integer) As enumDataType
        ReadOnly Property UsedRange As IXlsRange
        ReadOnly Property Columns(ByVal range As String) As IXlsColumns
        Function NewRange(ByVal range As String) As IXlsRange
        Function NewStyle() As IXlsStyle
    End Interface

    Public Interface IXlsRange
        ReadOnly Property Style As IXlsStyle
        ''' <summary>The range as "Sheet!R1C1:R9C4".</summary>
        ReadOnly Property FullRange As String
        Sub Apply()
    End Interface

    Public Interface IXlsStyle
        ReadOnly Property Font As IXlsFont
        ReadOnly Property Pattern As IXlsPattern
        Property Format As String
        Property HorizontalAlignment As enumHorizontalAlignment
        Sub Apply()
    End Interface

    Public Interface IXlsFont
        Property Size As Double
        Property Bold As Boolean
        Property Italic As Boolean
    End Interface

    Public Interface IXlsPattern
        ''' <summary>An RGB value as VB's RGB gives it.</summary>
        Property BackgroundColor As Integer
    End Interface

    Public Interface IXlsColumns
        Property AutoFit As Boolean
    End Interface

    Public Class XlsHelpers
        ''' <summary>The in-memory store OpenInMemory reads through; the stand-in needs none of its own.</summary>
        Public Function ILockBytes_New() As Object
            Return New MemoryStream()
        End Function
    End Class

    Public Class CoXlsEngine
        Public ReadOnly Property helpers As New XlsHelpers()

        ''' <summary>A new workbook, written to filename when it is closed.</summary>
        Public Function [New](ByVal filename As String) As IXlsWorkbook
            Dim book As IWorkbook
            If filename.EndsWith("x", StringComparison.OrdinalIgnoreCase) Then
                book = New XSSFWorkbook()
            Else
                book = New HSSFWorkbook()
            End If
            Return New XlsWorkbook(book, filename)
        End Function

        ''' <summary>Reads an existing workbook; the output file is not written.</summary>
        Public Function Open(ByVal filename As String, ByVal outputFilename As String) As IXlsWorkbook
            Return Read(filename)
        End Function

        Public Function OpenInMemory(ByVal filename As String, ByVal lockBytes As Object, ByVal version As enumExcelTargetVersion) As IXlsWorkbook
            Return Read(filename)
        End Function

        Private Shared Function Read(ByVal filename As String) As IXlsWorkbook
            If Not File.Exists(filename) Then Throw New FileNotFoundException("File not found.", filename)
            If Path.GetExtension(filename).Equals(".csv", StringComparison.OrdinalIgnoreCase) Then Return ReadCsv(filename)
            Using stream As New FileStream(filename, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                Return New XlsWorkbook(WorkbookFactory.Create(stream), Nothing)
            End Using
        End Function

        ''' <summary>A file of separated values (a bank statement): one sheet, its cells as text.</summary>
        Private Shared Function ReadCsv(ByVal filename As String) As IXlsWorkbook
            Dim book As New HSSFWorkbook()
            Dim sheet As ISheet = book.CreateSheet("Sheet1")
            Dim lines() As String = File.ReadAllLines(filename)
            Dim first As String = If(lines.Length > 0, lines(0), String.Empty)
            Dim separator As Char = If(first.Contains(";"c), ";"c, If(first.Contains(ControlChars.Tab), ControlChars.Tab, ","c))
            For r As Integer = 0 To lines.Length - 1
                Dim values() As String = lines(r).Split(separator)
                Dim row As IRow = sheet.CreateRow(r)
                For c As Integer = 0 To values.Length - 1
                    row.CreateCell(c).SetCellValue(values(c).Trim().Trim(ControlChars.Quote))
                Next
            Next
            Return New XlsWorkbook(book, Nothing)
        End Function
    End Class

    Public Class CoXlsEngineClass
        Inherits CoXlsEngine
    End Class

    Friend Class XlsWorkbook
        Implements IXlsWorkbook

        Private ReadOnly m_book As IWorkbook
        Private ReadOnly m_target As String

        Public Sub New(ByVal book As IWorkbook, ByVal target As String)
            m_book = book
            m_target = target
        End Sub

        Public ReadOnly Property WorksheetCount As Integer Implements IXlsWorkbook.WorksheetCount
            Get
                Return m_book.NumberOfSheets
            End Get
        End Property

        Public ReadOnly Property IsUsing1904Dates As Boolean Implements IXlsWorkbook.IsUsing1904Dates
            Get
                Dim hssf As HSSFWorkbook = TryCast(m_book, HSSFWorkbook)
                If hssf IsNot Nothing Then Return hssf.InternalWorkbook.IsUsing1904DateWindowing
                Dim xssf As XSSFWorkbook = TryCast(m_book, XSSFWorkbook)
                Return xssf IsNot Nothing AndAlso xssf.IsDate1904()
            End Get
        End Property

        ''' <summary>Sheets count from 1.</summary>
        Public Function WorksheetByIndex(ByVal index As Integer) As IXlsWorksheet Implements IXlsWorkbook.WorksheetByIndex
            If index < 1 OrElse index > m_book.NumberOfSheets Then Throw New ArgumentOutOfRangeException(NameOf(index))
            Return New XlsWorksheet(m_book, m_book.GetSheetAt(index - 1))
        End Function

        Public Function WorksheetByName(ByVal name As String) As IXlsWorksheet Implements IXlsWorkbook.WorksheetByName
            Dim sheet As ISheet = m_book.GetSheet(name)
            If sheet Is Nothing Then Throw New ArgumentException("No worksheet " & name & ".", NameOf(name))
            Return New XlsWorksheet(m_book, sheet)
        End Function

        Public Function AddWorksheet(ByVal name As String) As IXlsWorksheet Implements IXlsWorkbook.AddWorksheet
            Return New XlsWorksheet(m_book, m_book.CreateSheet(name))
        End Function

        Public Sub Close() Implements IXlsWorkbook.Close
            If m_target IsNot Nothing Then
                Using stream As New FileStream(m_target, FileMode.Create, FileAccess.Write)
                    m_book.Write(stream, True)
                End Using
            End If
        End Sub
    End Class

    Friend Class XlsWorksheet
        Implements IXlsWorksheet

        Private ReadOnly m_book As IWorkbook
        Private ReadOnly m_sheet As ISheet
        Friend CurrentStyle As ICellStyle

        Public Sub New(ByVal book As IWorkbook, ByVal sheet As ISheet)
            m_book = book
            m_sheet = sheet
        End Sub

        Friend ReadOnly Property Book As IWorkbook
            Get
                Return m_book
            End Get
        End Property

        Friend ReadOnly Property Sheet As ISheet
            Get
                Return m_sheet
            End Get
        End Property

        Public Property Name As String Implements IXlsWorksheet.Name
            Get
                Return m_sheet.SheetName
            End Get
            Set(ByVal value As String)
                m_book.SetSheetName(m_book.GetSheetIndex(m_sheet), value)
            End Set
        End Property

        ''' <summary>The text of a cell as shown; rows and columns count from 1.</summary>
        Public Property Label(ByVal row As Integer, ByVal column As Integer) As String Implements IXlsWorksheet.Label
            Get
                Dim cell As ICell = GetCell(row, column, False)
                If cell Is Nothing Then Return String.Empty
                Return New DataFormatter().FormatCellValue(cell, m_book.GetCreationHelper().CreateFormulaEvaluator())
            End Get
            Set(ByVal value As String)
                Written(row, column).SetCellValue(value)
            End Set
        End Property

        Public Property Float(ByVal row As Integer, ByVal column As Integer) As Double Implements IXlsWorksheet.Float
            Get
                Return NumberOf(GetCell(row, column, False))
            End Get
            Set(ByVal value As Double)
                Written(row, column).SetCellValue(value)
            End Set
        End Property

        Public Property Number(ByVal row As Integer, ByVal column As Integer) As Integer Implements IXlsWorksheet.Number
            Get
                Return CInt(Math.Truncate(NumberOf(GetCell(row, column, False))))
            End Get
            Set(ByVal value As Integer)
                Written(row, column).SetCellValue(value)
            End Set
        End Property

        Public ReadOnly Property CellType(ByVal row As Integer, ByVal column As Integer) As enumDataType Implements IXlsWorksheet.CellType
            Get
                Dim cell As ICell = GetCell(row, column, False)
                If cell Is Nothing Then Return enumDataType.XTYPE_STR
                Dim type As NPOI.SS.UserModel.CellType = If(cell.CellType = NPOI.SS.UserModel.CellType.Formula, cell.CachedFormulaResultType, cell.CellType)
                If type <> NPOI.SS.UserModel.CellType.Numeric Then Return enumDataType.XTYPE_STR
                If DateUtil.IsCellDateFormatted(cell) Then Return enumDataType.DATETIME
                If cell.NumericCellValue = Math.Truncate(cell.NumericCellValue) Then Return enumDataType.XTYPE_LONG
                Return enumDataType.XTYPE_FLOAT
            End Get
        End Property

        Public ReadOnly Property UsedRange As IXlsRange Implements IXlsWorksheet.UsedRange
            Get
                Dim lastColumn As Integer = 1
                For r As Integer = m_sheet.FirstRowNum To m_sheet.LastRowNum
                    Dim row As IRow = m_sheet.GetRow(r)
                    If row IsNot Nothing AndAlso row.LastCellNum > lastColumn Then lastColumn = row.LastCellNum
                Next
                Return New XlsRange(Me, m_sheet.FirstRowNum + 1, 1, m_sheet.LastRowNum + 1, lastColumn)
            End Get
        End Property

        Public ReadOnly Property Columns(ByVal range As String) As IXlsColumns Implements IXlsWorksheet.Columns
            Get
                Return New XlsColumns(Me, XlsRange.Parse(Me, range))
            End Get
        End Property

        Public Function NewRange(ByVal range As String) As IXlsRange Implements IXlsWorksheet.NewRange
            Return XlsRange.Parse(Me, range)
        End Function

        Public Function NewStyle() As IXlsStyle Implements IXlsWorksheet.NewStyle
            Return New XlsStyle(Me, Nothing)
        End Function

        Friend Function GetCell(ByVal row As Integer, ByVal column As Integer, ByVal create As Boolean) As ICell
            Dim sheetRow As IRow = m_sheet.GetRow(row - 1)
            If sheetRow Is Nothing Then
                If Not create Then Return Nothing
                sheetRow = m_sheet.CreateRow(row - 1)
            End If
            Dim cell As ICell = sheetRow.GetCell(column - 1)
            If cell Is Nothing AndAlso create Then cell = sheetRow.CreateCell(column - 1)
            Return cell
        End Function

        Private Function Written(ByVal row As Integer, ByVal column As Integer) As ICell
            Dim cell As ICell = GetCell(row, column, True)
            If CurrentStyle IsNot Nothing Then cell.CellStyle = CurrentStyle
            Return cell
        End Function

        Private Function NumberOf(ByVal cell As ICell) As Double
            If cell Is Nothing Then Return 0
            Dim type As NPOI.SS.UserModel.CellType = If(cell.CellType = NPOI.SS.UserModel.CellType.Formula, cell.CachedFormulaResultType, cell.CellType)
            If type = NPOI.SS.UserModel.CellType.Numeric Then Return cell.NumericCellValue
            Dim value As Double
            If Double.TryParse(cell.ToString(), Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, value) Then Return value
            Return 0
        End Function
    End Class

    Friend Class XlsRange
        Implements IXlsRange

        Private ReadOnly m_sheet As XlsWorksheet
        Private ReadOnly m_style As XlsStyle
        Friend ReadOnly FirstRow, FirstColumn, LastRow, LastColumn As Integer

        Public Sub New(ByVal sheet As XlsWorksheet, ByVal firstRow As Integer, ByVal firstColumn As Integer, ByVal lastRow As Integer, ByVal lastColumn As Integer)
            m_sheet = sheet
            Me.FirstRow = firstRow
            Me.FirstColumn = firstColumn
            Me.LastRow = lastRow
            Me.LastColumn = lastColumn
            m_style = New XlsStyle(sheet, Me)
        End Sub

        ''' <summary>"B3:B8", "A1" or "C3:F3".</summary>
        Friend Shared Function Parse(ByVal sheet As XlsWorksheet, ByVal text As String) As XlsRange
            Dim parts() As String = text.Replace("$", String.Empty).Split(":"c)
            Dim first() As Integer = Cell(parts(0))
            Dim last() As Integer = If(parts.Length > 1, Cell(parts(1)), first)
            Return New XlsRange(sheet, first(0), first(1), last(0), last(1))
        End Function

        Private Shared Function Cell(ByVal text As String) As Integer()
            Dim match As Match = Regex.Match(text.Trim(), "^([A-Za-z]+)([0-9]+)$")
            If Not match.Success Then Throw New ArgumentException("'" & text & "' is not a cell reference.")
            Dim column As Integer = 0
            For Each c As Char In match.Groups(1).Value.ToUpperInvariant()
                column = column * 26 + (AscW(c) - AscW("A"c) + 1)
            Next
            Return New Integer() {Integer.Parse(match.Groups(2).Value), column}
        End Function

        Public ReadOnly Property Style As IXlsStyle Implements IXlsRange.Style
            Get
                Return m_style
            End Get
        End Property

        Public ReadOnly Property FullRange As String Implements IXlsRange.FullRange
            Get
                Return String.Format("{0}!R{1}C{2}:R{3}C{4}", m_sheet.Name, FirstRow, FirstColumn, LastRow, LastColumn)
            End Get
        End Property

        Public Sub Apply() Implements IXlsRange.Apply
            m_style.Apply()
        End Sub

        Friend Sub Format(ByVal style As ICellStyle)
            For r As Integer = FirstRow To LastRow
                For c As Integer = FirstColumn To LastColumn
                    m_sheet.GetCell(r, c, True).CellStyle = style
                Next
            Next
        End Sub
    End Class

    Friend Class XlsStyle
        Implements IXlsStyle, IXlsFont, IXlsPattern

        Private ReadOnly m_sheet As XlsWorksheet
        Private ReadOnly m_range As XlsRange
        Private m_size As Double = 10
        Private m_bold, m_italic As Boolean
        Private m_color As Integer = -1
        Private m_format As String = String.Empty
        Private m_alignment As enumHorizontalAlignment = enumHorizontalAlignment.halign_general

        Public Sub New(ByVal sheet As XlsWorksheet, ByVal range As XlsRange)
            m_sheet = sheet
            m_range = range
        End Sub

        Public ReadOnly Property Font As IXlsFont Implements IXlsStyle.Font
            Get
                Return Me
            End Get
        End Property

        Public ReadOnly Property Pattern As IXlsPattern Implements IXlsStyle.Pattern
            Get
                Return Me
            End Get
        End Property

        Public Property Format As String Implements IXlsStyle.Format
            Get
                Return m_format
            End Get
            Set(ByVal value As String)
                m_format = If(value, String.Empty)
            End Set
        End Property

        Public Property HorizontalAlignment As enumHorizontalAlignment Implements IXlsStyle.HorizontalAlignment
            Get
                Return m_alignment
            End Get
            Set(ByVal value As enumHorizontalAlignment)
                m_alignment = value
            End Set
        End Property

        Public Property Size As Double Implements IXlsFont.Size
            Get
                Return m_size
            End Get
            Set(ByVal value As Double)
                m_size = value
            End Set
        End Property

        Public Property Bold As Boolean Implements IXlsFont.Bold
            Get
                Return m_bold
            End Get
            Set(ByVal value As Boolean)
                m_bold = value
            End Set
        End Property

        Public Property Italic As Boolean Implements IXlsFont.Italic
            Get
                Return m_italic
            End Get
            Set(ByVal value As Boolean)
                m_italic = value
            End Set
        End Property

        Public Property BackgroundColor As Integer Implements IXlsPattern.BackgroundColor
            Get
                Return m_color
            End Get
            Set(ByVal value As Integer)
                m_color = value
            End Set
        End Property

        ''' <summary>On a range: formats its cells. On a worksheet: formats the cells written from now on.</summary>
        Public Sub Apply() Implements IXlsStyle.Apply
            Dim book As IWorkbook = m_sheet.Book
            Dim style As ICellStyle = book.CreateCellStyle()
            Dim font As IFont = book.CreateFont()
            font.FontHeightInPoints = m_size
            font.IsBold = m_bold
            font.IsItalic = m_italic
            style.SetFont(font)
            If m_format <> String.Empty Then style.DataFormat = book.CreateDataFormat().GetFormat(m_format)
            Select Case m_alignment
                Case enumHorizontalAlignment.halign_left : style.Alignment = NPOI.SS.UserModel.HorizontalAlignment.Left
                Case enumHorizontalAlignment.halign_center : style.Alignment = NPOI.SS.UserModel.HorizontalAlignment.Center
                Case enumHorizontalAlignment.halign_right : style.Alignment = NPOI.SS.UserModel.HorizontalAlignment.Right
            End Select
            If m_color >= 0 Then
                style.FillPattern = FillPattern.SolidForeground
                Dim red As Byte = CByte(m_color And &HFF), green As Byte = CByte((m_color >> 8) And &HFF), blue As Byte = CByte((m_color >> 16) And &HFF)
                Dim hssf As HSSFWorkbook = TryCast(book, HSSFWorkbook)
                If hssf IsNot Nothing Then
                    Dim color As NPOI.HSSF.Util.HSSFColor = hssf.GetCustomPalette().FindSimilarColor(red, green, blue)
                    If color IsNot Nothing Then style.FillForegroundColor = color.Indexed
                Else
                    DirectCast(style, XSSFCellStyle).SetFillForegroundColor(New XSSFColor(New Byte() {red, green, blue}))
                End If
            End If
            If m_range Is Nothing Then
                m_sheet.CurrentStyle = style
            Else
                m_range.Format(style)
            End If
        End Sub
    End Class

    Friend Class XlsColumns
        Implements IXlsColumns

        Private ReadOnly m_sheet As XlsWorksheet
        Private ReadOnly m_range As XlsRange
        Private m_autoFit As Boolean

        Public Sub New(ByVal sheet As XlsWorksheet, ByVal range As XlsRange)
            m_sheet = sheet
            m_range = range
        End Sub

        ''' <summary>Setting True sizes the columns of the range to their contents.</summary>
        Public Property AutoFit As Boolean Implements IXlsColumns.AutoFit
            Get
                Return m_autoFit
            End Get
            Set(ByVal value As Boolean)
                m_autoFit = value
                If value Then
                    For c As Integer = m_range.FirstColumn To m_range.LastColumn
                        m_sheet.Sheet.AutoSizeColumn(c - 1)
                    Next
                End If
            End Set
        End Property
    End Class

End Namespace
