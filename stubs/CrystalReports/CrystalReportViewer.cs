// Stand-in for the report viewer control of Crystal Reports (CrystalDecisions.Windows.Forms).
// It shows the pages that the stand-in ReportDocument renders as plain text, one after another.
using System.Drawing;
using System.Windows.Forms;
using CrystalDecisions.CrystalReports.Engine;

namespace CrystalDecisions.Windows.Forms
{
    public class CrystalReportViewer : UserControl
    {
        private readonly TextBox pageView = new TextBox();
        private object reportSource;

        public CrystalReportViewer()
        {
            pageView.Multiline = true;
            pageView.ReadOnly = true;
            pageView.TabStop = false;
            pageView.ScrollBars = ScrollBars.Both;
            pageView.WordWrap = false;
            pageView.Font = new Font(FontFamily.GenericMonospace, 9F);
            pageView.BackColor = Color.White;
            pageView.Dock = DockStyle.Fill;
            Controls.Add(pageView);
        }

        /// <summary>The ReportDocument to show.</summary>
        public object ReportSource
        {
            get { return reportSource; }
            set { reportSource = value; ShowReport(); }
        }

        public override void Refresh()
        {
            ShowReport();
            base.Refresh();
        }

        private void ShowReport()
        {
            ReportDocument report = reportSource as ReportDocument;
            pageView.Text = report == null ? "" : string.Join("\r\n\r\n" + new string('-', 80) + "\r\n\r\n", report.Render());
        }
    }
}
