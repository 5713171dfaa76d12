// Stand-in for CrystalDecisions.Windows.Forms.CrystalReportViewer, the Crystal Reports preview
// control. It renders nothing: given a report, it writes the report's record (see ReportDocument)
// and shows that text.
using System.IO;
using System.Windows.Forms;
using CrystalDecisions.CrystalReports.Engine;

namespace CrystalDecisions.Windows.Forms
{
    public class CrystalReportViewer : UserControl
    {
        private readonly TextBox _text = new TextBox { Multiline = true, ReadOnly = true, ScrollBars = ScrollBars.Both, Dock = DockStyle.Fill };
        private object _source;

        public CrystalReportViewer()
        {
            Controls.Add(_text);
        }

        public object ReportSource
        {
            get { return _source; }
            set
            {
                _source = value;
                var report = value as ReportDocument;
                _text.Text = report == null ? string.Empty : File.ReadAllText(report.Preview());
            }
        }
    }
}
