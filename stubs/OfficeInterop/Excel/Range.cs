// Stand-in for Excel automation: a block of cells of a worksheet (rows and columns from 1) with the
// value and format members the program sets, applied to the NPOI sheet.
using System;
using System.Runtime.InteropServices;
using System.Text.RegularExpressions;
using NPOI.HSSF.UserModel;
using NPOI.HSSF.Util;
using NPOI.SS.UserModel;
using NPOI.XSSF.UserModel;

namespace Microsoft.Office.Interop.Excel
{
    public class Range
    {
        private readonly Worksheet _sheet;

        internal Range(Worksheet sheet, int row, int column, int lastRow, int lastColumn)
        {
            _sheet = sheet;
            Row = row;
            Column = column;
            LastRow = lastRow;
            LastColumn = lastColumn;
        }

        public int Row { get; }
        public int Column { get; }
        internal int LastRow { get; }
        internal int LastColumn { get; }
        public Worksheet Worksheet { get { return _sheet; } }
        public int Count { get { return (LastRow - Row + 1) * (LastColumn - Column + 1); } }

        internal static int MaxRows(Worksheet sheet)
        {
            return sheet.Book.Book is HSSFWorkbook ? 65536 : 1048576;
        }

        internal static int MaxColumns(Worksheet sheet)
        {
            return sheet.Book.Book is HSSFWorkbook ? 256 : 16384;
        }

        /// <summary>"G5", "$A$1", "A1:C3", "C:C" or "3:3".</summary>
        internal static Range Parse(Worksheet sheet, string address)
        {
            string[] parts = address.Replace("$", string.Empty).Split(':');
            int[] first = Cell(sheet, parts[0], true);
            int[] last = parts.Length > 1 ? Cell(sheet, parts[1], false) : Cell(sheet, parts[0], false);
            return new Range(sheet, first[0], first[1], last[0], last[1]);
        }

        private static int[] Cell(Worksheet sheet, string text, bool start)
        {
            Match match = Regex.Match(text.Trim(), "^([A-Za-z]*)([0-9]*)$");
            if (!match.Success || (match.Groups[1].Length == 0 && match.Groups[2].Length == 0))
                throw new COMException("'" + text + "' is not a cell reference.");
            int column = 0;
            foreach (char c in match.Groups[1].Value.ToUpperInvariant()) column = column * 26 + (c - 'A' + 1);
            if (column == 0) column = start ? 1 : MaxColumns(sheet);
            int row = match.Groups[2].Length > 0 ? int.Parse(match.Groups[2].Value) : (start ? 1 : MaxRows(sheet));
            return new[] { row, column };
        }

        /// <summary>Item(row, column): the cell at that place, counted from this range's first cell.</summary>
        public object this[object RowIndex, object ColumnIndex = null]
        {
            get
            {
                int row = Row + Convert.ToInt32(RowIndex) - 1;
                int column = ColumnIndex == null ? Column : Column + Convert.ToInt32(ColumnIndex) - 1;
                return new Range(_sheet, row, column, row, column);
            }
            set
            {
                var cell = (Range)this[RowIndex, ColumnIndex];
                cell.Value = value is Range range ? range.Value : value;
            }
        }

        public Range Cells { get { return this; } }

        public Range EntireRow
        {
            get { return new Range(_sheet, Row, 1, LastRow, MaxColumns(_sheet)); }
        }

        /// <summary>One cell gives its value; a block gives a 1-based array of values. Setting fills every cell.</summary>
        public object Value
        {
            get
            {
                if (Count == 1) return Read(Row, Column);
                var values = (object[,])Array.CreateInstance(typeof(object), new[] { LastRow - Row + 1, LastColumn - Column + 1 }, new[] { 1, 1 });
                for (int r = Row; r <= LastRow; r++)
                    for (int c = Column; c <= LastColumn; c++) values[r - Row + 1, c - Column + 1] = Read(r, c);
                return values;
            }
            set
            {
                if (value is object[,] values)
                {
                    int rowBase = values.GetLowerBound(0), columnBase = values.GetLowerBound(1);
                    for (int r = 0; r < values.GetLength(0) && Row + r <= LastRow; r++)
                        for (int c = 0; c < values.GetLength(1) && Column + c <= LastColumn; c++)
                            WriteValue(Row + r, Column + c, values[rowBase + r, columnBase + c]);
                    return;
                }
                ForEachCell(true, cell => SetCell(cell, value));
            }
        }

        public string Text
        {
            // Excel's Text gives the value as the cell displays it, with its number format
            // applied; this stub gives the raw value converted to a string, so a number stored as
            // 0.5 comes back as "0.5" even under a percent format.
            get { return Convert.ToString(Read(Row, Column)) ?? string.Empty; }
        }

        public Font Font { get { return new Font(this); } }
        public Interior Interior { get { return new Interior(this); } }
        public Borders Borders { get { return new Borders(this); } }

        /// <summary>1 general, 2 or -4131 left, 3 or -4108 center, 4 or -4152 right, 5 fill, 6 or -4130 justify.</summary>
        public object HorizontalAlignment
        {
            // This stub always gives 1 (general), whatever alignment was set; Excel reports the
            // range's actual alignment.
            get { return 1; }
            set
            {
                HorizontalAlignment alignment;
                switch (Convert.ToInt32(value))
                {
                    case 2: case -4131: alignment = NPOI.SS.UserModel.HorizontalAlignment.Left; break;
                    case 3: case -4108: alignment = NPOI.SS.UserModel.HorizontalAlignment.Center; break;
                    case 4: case -4152: alignment = NPOI.SS.UserModel.HorizontalAlignment.Right; break;
                    case 5: alignment = NPOI.SS.UserModel.HorizontalAlignment.Fill; break;
                    case 6: case -4130: alignment = NPOI.SS.UserModel.HorizontalAlignment.Justify; break;
                    default: alignment = NPOI.SS.UserModel.HorizontalAlignment.General; break;
                }
                Format("align" + alignment, (style, font) => style.Alignment = alignment);
            }
        }

        /// <summary>The width of the first column, in characters.</summary>
        public double ColumnWidth
        {
            get { return _sheet.Sheet.GetColumnWidth(Column - 1) / 256.0; }
            set
            {
                for (int c = Column; c <= LastColumn && c <= MaxColumns(_sheet); c++)
                    _sheet.Sheet.SetColumnWidth(c - 1, (int)Math.Min(255 * 256, Math.Max(0, value * 256)));
            }
        }

        /// <summary>The width of the range in points.</summary>
        public double Width
        {
            get
            {
                double points = 0;
                for (int c = Column; c <= LastColumn; c++) points += _sheet.Sheet.GetColumnWidthInPixels(c - 1) * 0.75;
                return points;
            }
        }

        /// <summary>Shifts the rows of this range and all below it down by the range's height.</summary>
        public void Insert(object Shift = null, object CopyOrigin = null)
        {
            ISheet sheet = _sheet.Sheet;
            int count = LastRow - Row + 1;
            // This stub ignores Shift and CopyOrigin and always moves whole sheet rows down; Excel
            // can shift cells right, and when shifting down it moves only the range's own columns.
            if (sheet.LastRowNum >= Row - 1) sheet.ShiftRows(Row - 1, sheet.LastRowNum, count);
        }

        public void Clear()
        {
            // Unlike Excel, this leaves the cell formats in place.
            ForEachCell(false, cell => cell.SetBlank());
        }

        internal void Format(string change, Action<ICellStyle, IFont> apply)
        {
            ForEachCell(true, cell => cell.CellStyle = _sheet.Book.Style(cell.CellStyle, change, apply));
        }

        private void ForEachCell(bool create, Action<ICell> action)
        {
            ISheet sheet = _sheet.Sheet;
            int lastRow = create ? LastRow : Math.Min(LastRow, sheet.LastRowNum + 1);
            for (int r = Row; r <= lastRow; r++)
            {
                IRow row = sheet.GetRow(r - 1) ?? (create ? sheet.CreateRow(r - 1) : null);
                if (row == null) continue;
                int lastColumn = create ? LastColumn : Math.Min(LastColumn, Math.Max((int)row.LastCellNum, 0));
                for (int c = Column; c <= lastColumn; c++)
                {
                    ICell cell = row.GetCell(c - 1) ?? (create ? row.CreateCell(c - 1) : null);
                    if (cell != null) action(cell);
                }
            }
        }

        private object Read(int rowNumber, int columnNumber)
        {
            ICell cell = _sheet.Sheet.GetRow(rowNumber - 1)?.GetCell(columnNumber - 1);
            if (cell == null) return null;
            CellType type = cell.CellType == CellType.Formula ? cell.CachedFormulaResultType : cell.CellType;
            switch (type)
            {
                case CellType.Numeric: return cell.NumericCellValue;
                case CellType.String: return cell.StringCellValue;
                case CellType.Boolean: return cell.BooleanCellValue;
                default: return null;
            }
        }

        private void WriteValue(int rowNumber, int columnNumber, object value)
        {
            IRow row = _sheet.Sheet.GetRow(rowNumber - 1) ?? _sheet.Sheet.CreateRow(rowNumber - 1);
            SetCell(row.GetCell(columnNumber - 1) ?? row.CreateCell(columnNumber - 1), value);
        }

        private static void SetCell(ICell cell, object value)
        {
            if (value == null || value is DBNull) cell.SetBlank();
            else if (value is string text)
            {
                if (text.StartsWith("=")) cell.SetCellFormula(text.Substring(1));
                else cell.SetCellValue(text);
            }
            else if (value is bool flag) cell.SetCellValue(flag);
            else if (value is DateTime date) cell.SetCellValue(date);
            else if (value is IConvertible) cell.SetCellValue(Convert.ToDouble(value));
            else cell.SetCellValue(value.ToString());
        }
    }

    public class Font
    {
        private readonly Range _range;

        internal Font(Range range)
        {
            _range = range;
        }

        public object Bold
        {
            // This stub always gives false; Excel reports the font actually in use.
            get { return false; }
            set { bool bold = Convert.ToBoolean(value); _range.Format("bold" + bold, (style, font) => font.IsBold = bold); }
        }

        public object Italic
        {
            // This stub always gives false; Excel reports the font actually in use.
            get { return false; }
            set { bool italic = Convert.ToBoolean(value); _range.Format("italic" + italic, (style, font) => font.IsItalic = italic); }
        }

        public object Size
        {
            // This stub always gives 10; Excel reports the actual size.
            get { return 10.0; }
            set { double size = Convert.ToDouble(value); _range.Format("size" + size, (style, font) => font.FontHeightInPoints = size); }
        }

        public object Name
        {
            // This stub always gives an empty name; Excel reports the actual font name.
            get { return string.Empty; }
            set { string name = Convert.ToString(value); _range.Format("name" + name, (style, font) => font.FontName = name); }
        }
    }

    public class Interior
    {
        private readonly Range _range;

        internal Interior(Range range)
        {
            _range = range;
        }

        /// <summary>An RGB value as VB's RGB gives it (red + green * 256 + blue * 65536).</summary>
        public object Color
        {
            // This stub always gives white; Excel reports the cell's actual fill colour.
            get { return 0xFFFFFF; }
            set
            {
                int rgb = Convert.ToInt32(value);
                byte red = (byte)(rgb & 0xFF), green = (byte)((rgb >> 8) & 0xFF), blue = (byte)((rgb >> 16) & 0xFF);
                _range.Format("fill" + rgb, (style, font) =>
                {
                    style.FillPattern = FillPattern.SolidForeground;
                    if (style is XSSFCellStyle xssf) xssf.SetFillForegroundColor(new XSSFColor(new[] { red, green, blue }));
                    else
                    {
                        var book = (HSSFWorkbook)_range.Worksheet.Book.Book;
                        HSSFColor color = book.GetCustomPalette().FindSimilarColor(red, green, blue);
                        style.FillForegroundColor = color == null ? HSSFColor.Grey25Percent.Index : color.Indexed;
                    }
                });
            }
        }
    }

    public class Borders
    {
        private readonly Range _range;

        internal Borders(Range range)
        {
            _range = range;
        }

        /// <summary>1 hairline, 2 thin, -4138 medium, 4 thick: all four edges of every cell.</summary>
        public object Weight
        {
            // This stub always gives 2 (thin); Excel reports the borders actually set.
            get { return 2; }
            set
            {
                BorderStyle border;
                switch (Convert.ToInt32(value))
                {
                    case 1: border = BorderStyle.Hair; break;
                    case -4138: border = BorderStyle.Medium; break;
                    case 4: border = BorderStyle.Thick; break;
                    default: border = BorderStyle.Thin; break;
                }
                _range.Format("border" + border, (style, font) =>
                {
                    style.BorderTop = border;
                    style.BorderBottom = border;
                    style.BorderLeft = border;
                    style.BorderRight = border;
                });
            }
        }
    }
}
