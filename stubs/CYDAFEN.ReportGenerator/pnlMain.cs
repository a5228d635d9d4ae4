// Stand-in for the report generator's report panel: collects named data sources, rows and parameters,
// shows them in its viewer and writes them plainly (PDF text lines or CSV) when exported.
using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;
using Microsoft.Reporting.WinForms;

namespace CYDAFEN.ReportGenerator
{
    public class pnlMain : UserControl
    {
        private readonly object sync = new object();
        private readonly List<KeyValuePair<string, List<object>>> sources = new List<KeyValuePair<string, List<object>>>();
        private readonly List<ReportParameter> parameters = new List<ReportParameter>();
        private readonly ReportViewer viewer = new ReportViewer { Dock = DockStyle.Fill };

        public pnlMain()
        {
            Controls.Add(viewer);
        }

        public ReportViewer ReportViewer { get { return viewer; } }

        public reportEnums.ReportType ReportType { get; private set; }

        /// <summary>Makes this panel the one the generator's own report code fills.</summary>
        public void SetActive()
        {
            reportGlobals.ActivePanel = this;
        }

        public void SetReportType(reportEnums.ReportType type)
        {
            ReportType = type;
            SetActive();
        }

        /// <summary>Adds a named data source; AddDataSourceItem numbers them from 1 in this order.</summary>
        public void AddDataSource(string name)
        {
            lock (sync) sources.Add(new KeyValuePair<string, List<object>>(name, new List<object>()));
        }

        internal int DataSourceCount
        {
            get { lock (sync) return sources.Count; }
        }

        public void AddDataSourceItem(int index, object item)
        {
            lock (sync) sources[index - 1].Value.Add(item);
        }

        public void AddParameter(string name, string value)
        {
            lock (sync)
            {
                parameters.RemoveAll(p => p.Name == name);
                parameters.Add(new ReportParameter(name, value));
            }
        }

        public void ClearDataSources()
        {
            lock (sync) sources.Clear();
        }

        public void ClearParameters()
        {
            lock (sync) parameters.Clear();
        }

        /// <summary>A report holding the collected sources and parameters, under the viewer's display name.</summary>
        private LocalReport Prepare(LocalReport report)
        {
            lock (sync)
            {
                report.DisplayName = string.IsNullOrEmpty(viewer.LocalReport.DisplayName) ? ReportType.ToString() : viewer.LocalReport.DisplayName;
                foreach (KeyValuePair<string, List<object>> s in sources)
                    report.DataSources.Add(new ReportDataSource(s.Key, new List<object>(s.Value)));
                report.SetParameters(parameters.ToArray());
            }
            return report;
        }

        public void ShowReport()
        {
            string name = viewer.LocalReport.DisplayName;
            viewer.Reset();
            viewer.LocalReport.DisplayName = name;
            Prepare(viewer.LocalReport);
            viewer.RefreshReport();
        }

        public void refreshReportView()
        {
            viewer.RefreshReport();
        }

        public void ExportReportAsPDF(string path, bool fitToPage)
        {
            File.WriteAllBytes(path, Prepare(new LocalReport()).Render("PDF"));
        }

        public void ExportReportAsXLS(string path)
        {
            File.WriteAllBytes(path, Prepare(new LocalReport()).Render("Excel"));
        }
    }
}
