// Stand-in for Excel automation: a workbook and its sheets, kept in an NPOI workbook (HSSF for .xls,
// XSSF for .xlsx).
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Runtime.InteropServices;
using System.Text;
using System.Xml;
using NPOI.HSSF.UserModel;
using NPOI.SS.UserModel;
using NPOI.XSSF.UserModel;

namespace Microsoft.Office.Interop.Excel
{
    public class Workbook
    {
        private readonly Dictionary<string, ICellStyle> _styles = new Dictionary<string, ICellStyle>();

        internal Workbook(Application application, string fileName)
        {
            Application = application;
            if (fileName == null)
            {
                Book = new HSSFWorkbook();
                for (int i = 1; i <= 3; i++) Book.CreateSheet("Sheet" + i);
                FullName = string.Empty;
                Name = "Book1";
            }
            else
            {
                using (var stream = new FileStream(fileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
                {
                    Book = WorkbookFactory.Create(stream);
                }
                FullName = Path.GetFullPath(fileName);
                Name = Path.GetFileName(fileName);
            }
            Sheets = new Sheets(this);
        }

        internal IWorkbook Book { get; }
        public Application Application { get; }
        public string Name { get; private set; }
        public string FullName { get; private set; }
        public Sheets Sheets { get; }
        public Sheets Worksheets { get { return Sheets; } }

        public Worksheet ActiveSheet
        {
            get { return Book.NumberOfSheets == 0 ? null : new Worksheet(this, Book.GetSheetAt(Book.ActiveSheetIndex)); }
        }

        public void Save()
        {
            if (string.IsNullOrEmpty(FullName)) throw new COMException("The workbook has no file name: use SaveAs.");
            Write(FullName);
        }

        public void SaveAs(object Filename, object FileFormat = null, object Password = null, object WriteResPassword = null,
                           object ReadOnlyRecommended = null, object CreateBackup = null)
        {
            // FileFormat, Password and the other options are ignored, so the file is written in
            // the workbook's own NPOI format whatever its extension; Excel converts to the
            // requested format.
            string path = Path.GetFullPath(Convert.ToString(Filename));
            Write(path);
            FullName = path;
            Name = Path.GetFileName(path);
        }

        public void Close(object SaveChanges = null, object Filename = null, object RouteWorkbook = null)
        {
            // If SaveChanges is omitted or false, this stub drops unsaved changes without asking;
            // Excel prompts the user while alerts are shown.
            if (SaveChanges is bool save && save)
            {
                if (Filename != null) SaveAs(Filename); else Save();
            }
            Application.Workbooks.Remove(this);
        }

        /// <summary>
        /// Printing is not rebuilt: each copy would come out of the printer as the workbook stands, so
        /// the workbook is written to the output folder beside a record of printer and copies.
        /// </summary>
        public void PrintOut(object From = null, object To = null, object Copies = null, object Preview = null,
                             object ActivePrinter = null, object PrintToFile = null, object Collate = null, object PrToFileName = null)
        {
            // From, To, Preview, PrintToFile, Collate and PrToFileName are ignored, and nothing
            // reaches a printer.
            string folder = Application.OutputFolder;
            Directory.CreateDirectory(folder);
            string stem = Path.Combine(folder, string.Format("{0:yyyyMMdd-HHmmss-fffffff}-print-{1}", DateTime.Now,
                                                             Path.GetFileNameWithoutExtension(Name)));
            string copy = stem + (Book is XSSFWorkbook ? ".xlsx" : ".xls");
            Write(copy);
            var settings = new XmlWriterSettings { Indent = true, OmitXmlDeclaration = true };
            using (XmlWriter writer = XmlWriter.Create(stem + ".xml", settings))
            {
                writer.WriteStartElement("Workbook");
                writer.WriteAttributeString("File", FullName);
                writer.WriteAttributeString("Action", "print");
                writer.WriteAttributeString("Printer", Convert.ToString(ActivePrinter) ?? string.Empty);
                writer.WriteAttributeString("Copies", Copies == null ? "1" : Convert.ToString(Copies));
                writer.WriteAttributeString("Printed", copy);
                writer.WriteEndElement();
            }
        }

        private void Write(string path)
        {
            using (var stream = new FileStream(path, FileMode.Create, FileAccess.Write))
            {
                Book.Write(stream, true);
            }
        }

        /// <summary>One style per distinct look, so that formatting many cells stays within the format's limit.</summary>
        internal ICellStyle Style(ICellStyle baseStyle, string change, Action<ICellStyle, IFont> apply)
        {
            string key = baseStyle.Index + "|" + change;
            if (_styles.TryGetValue(key, out ICellStyle style)) return style;
            style = Book.CreateCellStyle();
            style.CloneStyleFrom(baseStyle);
            IFont baseFont = baseStyle.GetFont(Book);
            IFont font = Book.CreateFont();
            font.FontName = baseFont.FontName;
            font.FontHeightInPoints = baseFont.FontHeightInPoints;
            font.IsBold = baseFont.IsBold;
            font.IsItalic = baseFont.IsItalic;
            font.Color = baseFont.Color;
            font.Underline = baseFont.Underline;
            style.SetFont(font);
            apply(style, font);
            _styles[key] = style;
            return style;
        }
    }

    public class Sheets : IEnumerable
    {
        private readonly Workbook _book;

        internal Sheets(Workbook book)
        {
            _book = book;
        }

        public int Count { get { return _book.Book.NumberOfSheets; } }

        /// <summary>Sheets(1) is the first sheet; a name finds the sheet of that name.</summary>
        public Worksheet this[object index]
        {
            get
            {
                ISheet sheet;
                if (index is string name) sheet = _book.Book.GetSheet(name);
                else
                {
                    int i = Convert.ToInt32(index);
                    sheet = i >= 1 && i <= Count ? _book.Book.GetSheetAt(i - 1) : null;
                }
                if (sheet == null) throw new COMException("No sheet " + index + ".");
                return new Worksheet(_book, sheet);
            }
        }

        /// <summary>Adds a sheet before the active one and makes it active, as Excel does.</summary>
        public Worksheet Add(object Before = null, object After = null, object Count = null, object Type = null)
        {
            // This stub ignores Before, After, Count and Type and always adds one worksheet before
            // the active sheet; Excel honours those arguments.
            IWorkbook book = _book.Book;
            int n = book.NumberOfSheets + 1;
            while (book.GetSheet("Sheet" + n) != null) n++;
            ISheet sheet = book.CreateSheet("Sheet" + n);
            int position = book.NumberOfSheets == 1 ? 0 : book.ActiveSheetIndex;
            book.SetSheetOrder(sheet.SheetName, position);
            book.SetActiveSheet(position);
            book.SetSelectedTab(position);
            return new Worksheet(_book, sheet);
        }

        public IEnumerator GetEnumerator()
        {
            var sheets = new List<Worksheet>();
            for (int i = 0; i < Count; i++) sheets.Add(new Worksheet(_book, _book.Book.GetSheetAt(i)));
            return sheets.GetEnumerator();
        }
    }

    public class Worksheet
    {
        internal Worksheet(Workbook book, ISheet sheet)
        {
            Book = book;
            Sheet = sheet;
        }

        internal Workbook Book { get; }
        internal ISheet Sheet { get; }
        public Workbook Parent { get { return Book; } }
        public Application Application { get { return Book.Application; } }

        private int Index { get { return Book.Book.GetSheetIndex(Sheet); } }

        public string Name
        {
            get { return Sheet.SheetName; }
            set { Book.Book.SetSheetName(Index, value); }
        }

        public XlSheetVisibility Visible
        {
            get
            {
                if (Book.Book.IsSheetVeryHidden(Index)) return XlSheetVisibility.xlSheetVeryHidden;
                return Book.Book.IsSheetHidden(Index) ? XlSheetVisibility.xlSheetHidden : XlSheetVisibility.xlSheetVisible;
            }
            set
            {
                SheetState state = value == XlSheetVisibility.xlSheetHidden ? SheetState.Hidden
                                 : value == XlSheetVisibility.xlSheetVeryHidden ? SheetState.VeryHidden
                                 : SheetState.Visible;
                Book.Book.SetSheetHidden(Index, state);
            }
        }

        /// <summary>All cells of the sheet.</summary>
        public Range Cells
        {
            get { return new Range(this, 1, 1, Interop.Excel.Range.MaxRows(this), Interop.Excel.Range.MaxColumns(this)); }
        }

        /// <summary>The cells from A1 to the last used row and column.</summary>
        public Range UsedRange
        {
            get
            {
                // Unlike Excel, whose used range starts at the first used cell, this range always
                // starts at A1.
                int lastColumn = 1;
                for (int r = Sheet.FirstRowNum; r <= Sheet.LastRowNum; r++)
                {
                    IRow row = Sheet.GetRow(r);
                    if (row != null && row.LastCellNum > lastColumn) lastColumn = row.LastCellNum;
                }
                return new Range(this, 1, 1, Sheet.LastRowNum + 1, lastColumn);
            }
        }

        /// <summary>Range("A1"), Range("A1:C3") or Range("A1", "C3").</summary>
        public Range Range(object Cell1, object Cell2 = null)
        {
            Range first = Cell1 as Range ?? Interop.Excel.Range.Parse(this, Convert.ToString(Cell1));
            if (Cell2 == null) return first;
            Range last = Cell2 as Range ?? Interop.Excel.Range.Parse(this, Convert.ToString(Cell2));
            return new Range(this, Math.Min(first.Row, last.Row), Math.Min(first.Column, last.Column),
                             Math.Max(first.LastRow, last.LastRow), Math.Max(first.LastColumn, last.LastColumn));
        }

        public void Activate()
        {
            Book.Book.SetActiveSheet(Index);
        }

        public void Delete()
        {
            // This stub only counts sheets and deletes without asking; Excel also refuses to
            // delete the last visible sheet and asks for confirmation while alerts are on.
            if (Book.Book.NumberOfSheets == 1) throw new COMException("A workbook must contain at least one visible worksheet.");
            Book.Book.RemoveSheetAt(Index);
        }
    }
}
