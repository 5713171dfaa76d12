// Stand-in for the Crystal Reports engine: CrystalDecisions.CrystalReports.Engine.ReportDocument and
// the option classes the program sets on it. The engine that lays out and prints .rpt files is not
// rebuilt here. Loading checks that the report file exists, as the engine does, and reads the summary
// of a layout written as XML (see ReadSummary); printing, exporting
// and previewing write a record of what the report was given (file, printer, copies, parameters and
// the data tables) as XML to the output folder: the CRYSTAL_REPORTS_OUTPUT environment variable, or
// "CrystalReports" in the temporary folder.
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Text;
using System.Xml;

namespace CrystalDecisions.Shared
{
    public enum ExportFormatType
    {
        NoFormat = 0,
        CrystalReport = 1,
        RichText = 2,
        WordForWindows = 3,
        Excel = 4,
        PortableDocFormat = 5,
        HTML32 = 6,
        HTML40 = 7,
        ExcelRecord = 8,
        Text = 9,
        Xml = 13
    }
}

namespace CrystalDecisions.CrystalReports.Engine
{
    using CrystalDecisions.Shared;

    /// <summary>Thrown when a report file cannot be loaded.</summary>
    public class LoadSaveReportException : Exception
    {
        public LoadSaveReportException(string message) : base(message) { }
    }

    public class PrintOptions
    {
        /// <summary>Empty means the default printer.</summary>
        public string PrinterName { get; set; } = string.Empty;
    }

    /// <summary>The document properties stored in a report file.</summary>
    public class SummaryInfo
    {
        public string ReportTitle { get; set; } = string.Empty;
        public string ReportSubject { get; set; } = string.Empty;
        public string ReportComments { get; set; } = string.Empty;
        public string KeywordsInReport { get; set; } = string.Empty;
        public string ReportAuthor { get; set; } = string.Empty;
    }

    public class ReportDocument : IDisposable
    {
        private DataSet _data;
        private readonly List<KeyValuePair<string, object>> _parameters = new List<KeyValuePair<string, object>>();

        public string FileName { get; private set; } = string.Empty;
        public PrintOptions PrintOptions { get; } = new PrintOptions();
        public SummaryInfo SummaryInfo { get; } = new SummaryInfo();
        public bool IsLoaded { get; private set; }

        public void Load(string filename)
        {
            if (string.IsNullOrEmpty(filename) || !File.Exists(filename))
                throw new LoadSaveReportException("Load report failed: " + filename);
            FileName = filename;
            IsLoaded = true;
            ReadSummary();
        }

        /// <summary>
        /// A layout that is an XML &lt;Report Title="" Subject="" Comments="" Keywords="" Author=""/&gt;
        /// gives its summary; the summary of any other file stays empty.
        /// </summary>
        private void ReadSummary()
        {
            try
            {
                var layout = new XmlDocument();
                layout.Load(FileName);
                XmlElement report = layout.DocumentElement;
                if (report == null || report.Name != "Report") return;
                SummaryInfo.ReportTitle = report.GetAttribute("Title");
                SummaryInfo.ReportSubject = report.GetAttribute("Subject");
                SummaryInfo.ReportComments = report.GetAttribute("Comments");
                SummaryInfo.KeywordsInReport = report.GetAttribute("Keywords");
                SummaryInfo.ReportAuthor = report.GetAttribute("Author");
            }
            catch (XmlException)
            {
            }
        }

        public void SetDataSource(DataSet dataSet)
        {
            _data = dataSet;
        }

        public void SetDataSource(DataTable dataTable)
        {
            var data = new DataSet();
            data.Tables.Add(dataTable.Copy());
            _data = data;
        }

        public void SetParameterValue(string name, object value)
        {
            _parameters.RemoveAll(p => p.Key == name);
            _parameters.Add(new KeyValuePair<string, object>(name, value));
        }

        public void PrintToPrinter(int nCopies, bool collated, int startPageN, int endPageN)
        {
            CheckLoaded();
            Write("print", nCopies);
        }

        public Stream ExportToStream(ExportFormatType formatType)
        {
            CheckLoaded();
            return new MemoryStream(Encoding.UTF8.GetBytes(Record("export:" + formatType, 1)));
        }

        public void ExportToDisk(ExportFormatType formatType, string fileName)
        {
            CheckLoaded();
            File.WriteAllText(fileName, Record("export:" + formatType, 1), Encoding.UTF8);
        }

        /// <summary>Called by the viewer when it shows the report.</summary>
        internal string Preview()
        {
            CheckLoaded();
            return Write("preview", 1);
        }

        public void Close()
        {
            IsLoaded = false;
        }

        public void Dispose()
        {
            Close();
        }

        private void CheckLoaded()
        {
            if (!IsLoaded) throw new LoadSaveReportException("No report is loaded.");
        }

        /// <summary>The folder the records go to.</summary>
        public static string OutputFolder
        {
            get
            {
                string folder = Environment.GetEnvironmentVariable("CRYSTAL_REPORTS_OUTPUT");
                if (string.IsNullOrEmpty(folder)) folder = Path.Combine(Path.GetTempPath(), "CrystalReports");
                return folder;
            }
        }

        private string Write(string action, int copies)
        {
            string folder = OutputFolder;
            Directory.CreateDirectory(folder);
            string name = string.Format("{0:yyyyMMdd-HHmmss-fffffff}-{1}-{2}.xml", DateTime.Now, action,
                                        Path.GetFileNameWithoutExtension(FileName));
            string path = Path.Combine(folder, name);
            File.WriteAllText(path, Record(action, copies), Encoding.UTF8);
            return path;
        }

        private string Record(string action, int copies)
        {
            var text = new StringBuilder();
            var settings = new XmlWriterSettings { Indent = true, OmitXmlDeclaration = true };
            using (XmlWriter writer = XmlWriter.Create(text, settings))
            {
                writer.WriteStartElement("Report");
                writer.WriteAttributeString("File", FileName);
                writer.WriteAttributeString("Action", action);
                writer.WriteAttributeString("Printer", PrintOptions.PrinterName ?? string.Empty);
                writer.WriteAttributeString("Copies", copies.ToString());
                writer.WriteStartElement("Parameters");
                foreach (var parameter in _parameters)
                {
                    writer.WriteStartElement("Parameter");
                    writer.WriteAttributeString("Name", parameter.Key);
                    writer.WriteString(Convert.ToString(parameter.Value));
                    writer.WriteEndElement();
                }
                writer.WriteEndElement();
                writer.WriteStartElement("Data");
                if (_data != null) _data.WriteXml(writer, XmlWriteMode.IgnoreSchema);
                writer.WriteEndElement();
                writer.WriteEndElement();
            }
            return text.ToString();
        }
    }
}
