// Stand-in for Excel automation: Microsoft.Office.Interop.Excel.Application, found by early binding
// and by CreateObject("Excel.Application") (Mono's CreateObject looks the ProgId up among the classes
// of the assemblies beside the program). Excel is not rebuilt: workbooks are read and written with
// NPOI, VBA macros do not run (Run throws), and PrintOut writes the workbook with a record of the
// printer and copies to the output folder: the EXCEL_OUTPUT environment variable, or "Excel" in the
// temporary folder.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Runtime.InteropServices;

namespace Microsoft.Office.Interop.Excel
{
    public enum XlSheetVisibility
    {
        xlSheetVisible = -1,
        xlSheetHidden = 0,
        xlSheetVeryHidden = 2
    }

    [ProgId("Excel.Application")]
    [Guid("00024500-0000-0000-C000-000000000046")]
    public class Application
    {
        public Application()
        {
            Workbooks = new Workbooks(this);
        }

        public bool Visible { get; set; }
        public bool DisplayAlerts { get; set; } = true;
        public Workbooks Workbooks { get; }

        public Workbook ActiveWorkbook
        {
            get { return Workbooks.Count == 0 ? null : Workbooks.Active; }
        }

        public Worksheet ActiveSheet
        {
            get { return ActiveWorkbook?.ActiveSheet; }
        }

        public Sheets Sheets
        {
            get { return Required().Sheets; }
        }

        public Sheets Worksheets
        {
            get { return Required().Sheets; }
        }

        public Range Cells
        {
            get { return Required().ActiveSheet.Cells; }
        }

        public Range Range(object cell1, object cell2 = null)
        {
            return Required().ActiveSheet.Range(cell1, cell2);
        }

        /// <summary>Runs a VBA macro of the workbook: the stand-in has no VBA, so this always fails.</summary>
        public object Run(object macro, object arg1 = null, object arg2 = null, object arg3 = null, object arg4 = null, object arg5 = null)
        {
            throw new COMException("The macro '" + macro + "' cannot be run: macros do not run without Excel.");
        }

        public void Quit()
        {
            Workbooks.Close();
        }

        private Workbook Required()
        {
            Workbook book = ActiveWorkbook;
            if (book == null) throw new COMException("No workbook is open.");
            return book;
        }

        /// <summary>The folder PrintOut writes to.</summary>
        internal static string OutputFolder
        {
            get
            {
                string folder = Environment.GetEnvironmentVariable("EXCEL_OUTPUT");
                if (string.IsNullOrEmpty(folder)) folder = Path.Combine(Path.GetTempPath(), "Excel");
                return folder;
            }
        }
    }

    public class Workbooks : IEnumerable
    {
        private readonly Application _application;
        private readonly List<Workbook> _books = new List<Workbook>();

        internal Workbooks(Application application)
        {
            _application = application;
        }

        internal Workbook Active { get; private set; }

        public int Count { get { return _books.Count; } }

        /// <summary>Workbooks(1) is the first one opened.</summary>
        public Workbook this[object index]
        {
            get
            {
                if (index is string name) return _books.Find(b => string.Equals(b.Name, name, StringComparison.OrdinalIgnoreCase)) ?? throw new COMException("No workbook " + name + ".");
                int i = Convert.ToInt32(index);
                if (i < 1 || i > _books.Count) throw new COMException("No workbook " + i + ".");
                return _books[i - 1];
            }
        }

        public Workbook Open(string Filename, object UpdateLinks = null, object ReadOnly = null, object Format = null, object Password = null)
        {
            if (!File.Exists(Filename)) throw new COMException("'" + Filename + "' could not be found.");
            return Added(new Workbook(_application, Filename));
        }

        public Workbook Add(object Template = null)
        {
            return Added(new Workbook(_application, null));
        }

        internal void Close()
        {
            _books.Clear();
            Active = null;
        }

        internal void Remove(Workbook book)
        {
            _books.Remove(book);
            if (Active == book) Active = _books.Count > 0 ? _books[_books.Count - 1] : null;
        }

        private Workbook Added(Workbook book)
        {
            _books.Add(book);
            Active = book;
            return book;
        }

        public IEnumerator GetEnumerator()
        {
            return _books.GetEnumerator();
        }
    }
}
