// Stand-in for Word automation: Microsoft.Office.Interop.Word.Application as CreateObject("Word.Application")
// finds it (Mono's CreateObject looks the ProgId up among the classes of the assemblies beside the
// program). Word is not rebuilt: a document holds its text and tables, and SaveAs writes them as a
// Word (Open XML) file with DocumentFormat.OpenXml. Tables and cells count from 1, as in Word.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using DocumentFormat.OpenXml;
using DocumentFormat.OpenXml.Packaging;
using W = DocumentFormat.OpenXml.Wordprocessing;

namespace Microsoft.Office.Interop.Word
{
    [ProgId("Word.Application")]
    public class Application
    {
        public Application()
        {
            Documents = new Documents();
        }

        public bool Visible { get; set; }
        public bool DisplayAlerts { get; set; } = true;
        public Documents Documents { get; }

        public void Quit(object SaveChanges = null)
        {
            // SaveChanges is ignored, so open documents are dropped unsaved; Word can save them or
            // prompt.
            Documents.Items.Clear();
        }
    }

    public class Documents
    {
        internal List<Document> Items { get; } = new List<Document>();

        public int Count { get { return Items.Count; } }

        public Document Add(object Template = null)
        {
            var document = new Document();
            Items.Add(document);
            return document;
        }
    }

    public class Document
    {
        internal string Text = string.Empty;
        internal List<Table> TableList { get; } = new List<Table>();

        public Document()
        {
            Tables = new Tables(this);
        }

        public Tables Tables { get; }

        /// <summary>The whole content of the document.</summary>
        public Range Range(object Start = null, object End = null)
        {
            // Start and End are ignored; Word would give only that part of the document.
            return new Range(this, null);
        }

        public void SaveAs(object FileName, object FileFormat = null)
        {
            string path = Path.GetFullPath(Convert.ToString(FileName));
            // FileFormat is ignored: this stub always writes a .docx package, whatever the
            // extension; Word saves in the requested format.
            using (WordprocessingDocument package = WordprocessingDocument.Create(path, WordprocessingDocumentType.Document))
            {
                MainDocumentPart main = package.AddMainDocumentPart();
                var body = new W.Body();
                foreach (string line in Text.Replace("\r\n", "\n").Split('\n'))
                {
                    if (line.Length > 0) body.Append(new W.Paragraph(new W.Run(new W.Text(line) { Space = SpaceProcessingModeValues.Preserve })));
                }
                // This stub writes all the text first and then every table, whatever Range was
                // passed to Tables.Add; Word places each table at its range.
                foreach (Table table in TableList) body.Append(table.ToOpenXml());
                body.Append(new W.Paragraph());
                main.Document = new W.Document(body);
                main.Document.Save();
            }
        }

        /// <summary>
        /// This stub does nothing here: SaveChanges is ignored and the document stays in Documents;
        /// Word closes it and removes it from the collection.
        /// </summary>
        public void Close(object SaveChanges = null)
        {
        }
    }

    public class Tables
    {
        private readonly Document _document;

        internal Tables(Document document)
        {
            _document = document;
        }

        public int Count { get { return _document.TableList.Count; } }

        public Table Add(Range Range, int NumRows, int NumColumns)
        {
            if (NumRows < 1 || NumColumns < 1) throw new COMException("The number must be between 1 and 32767.");
            var table = new Table(NumRows, NumColumns);
            _document.TableList.Add(table);
            return table;
        }
    }

    public class Table
    {
        private readonly string[,] _cells;
        private readonly double[] _widths;

        internal Table(int rows, int columns)
        {
            _cells = new string[rows, columns];
            _widths = new double[columns];
        }

        /// <summary>Cell(row, column), both counted from 1.</summary>
        public Cell Cell(int Row, int Column)
        {
            if (Row < 1 || Row > _cells.GetLength(0) || Column < 1 || Column > _cells.GetLength(1))
                throw new COMException("The requested member of the collection does not exist.");
            return new Cell(this, Row - 1, Column - 1);
        }

        internal string Get(int row, int column) { return _cells[row, column] ?? string.Empty; }
        internal void Set(int row, int column, string text) { _cells[row, column] = text; }
        internal void SetWidth(int column, double points) { _widths[column] = points; }

        internal W.Table ToOpenXml()
        {
            var table = new W.Table(new W.TableProperties(new W.TableBorders(
                new W.TopBorder { Val = W.BorderValues.Single, Size = 4 }, new W.BottomBorder { Val = W.BorderValues.Single, Size = 4 },
                new W.LeftBorder { Val = W.BorderValues.Single, Size = 4 }, new W.RightBorder { Val = W.BorderValues.Single, Size = 4 },
                new W.InsideHorizontalBorder { Val = W.BorderValues.Single, Size = 4 }, new W.InsideVerticalBorder { Val = W.BorderValues.Single, Size = 4 })));
            for (int r = 0; r < _cells.GetLength(0); r++)
            {
                var row = new W.TableRow();
                for (int c = 0; c < _cells.GetLength(1); c++)
                {
                    var cell = new W.TableCell(new W.Paragraph(new W.Run(new W.Text(Get(r, c)) { Space = SpaceProcessingModeValues.Preserve })));
                    if (_widths[c] > 0) cell.Append(new W.TableCellProperties(new W.TableCellWidth { Type = W.TableWidthUnitValues.Dxa, Width = ((int)(_widths[c] * 20)).ToString() }));
                    row.Append(cell);
                }
                table.Append(row);
            }
            return table;
        }
    }

    public class Cell
    {
        private readonly Table _table;
        private readonly int _row, _column;

        internal Cell(Table table, int row, int column)
        {
            _table = table;
            _row = row;
            _column = column;
        }

        /// <summary>The cell's text range; assigning a text sets the cell's text, as Word's default member does.</summary>
        public object Range
        {
            get { return new Range(null, this); }
            set { Text = value is Range range ? range.Text : Convert.ToString(value); }
        }

        internal string Text
        {
            get { return _table.Get(_row, _column); }
            set { _table.Set(_row, _column, value); }
        }

        /// <summary>Width in points.</summary>
        public double Width
        {
            set { _table.SetWidth(_column, value); }
        }
    }

    public class Range
    {
        private readonly Document _document;
        private readonly Cell _cell;

        internal Range(Document document, Cell cell)
        {
            _document = document;
            _cell = cell;
        }

        public string Text
        {
            get { return _cell != null ? _cell.Text : _document.Text; }
            set { if (_cell != null) _cell.Text = value; else _document.Text = value ?? string.Empty; }
        }

        /// <summary>Turns the document's text into a table: rows at line breaks, columns at the separator.</summary>
        public Table ConvertToTable(object Separator = null)
        {
            if (_document == null) throw new COMException("Only document text can be converted to a table.");
            char separator = Separator == null ? '\t' : Convert.ToString(Separator)[0];
            List<string[]> lines = _document.Text.Replace("\r\n", "\n").Split('\n')
                                            .Where(line => line.Length > 0).Select(line => line.Split(separator)).ToList();
            if (lines.Count == 0) throw new COMException("There is no text to convert.");
            var table = new Table(lines.Count, lines.Max(line => line.Length));
            for (int r = 0; r < lines.Count; r++)
                for (int c = 0; c < lines[r].Length; c++) table.Set(r, c, lines[r][c]);
            _document.Text = string.Empty;
            _document.TableList.Add(table);
            return table;
        }
    }
}
