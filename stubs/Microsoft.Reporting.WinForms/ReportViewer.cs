// Stand-in for the report viewer control: shows its local report's parameters and data sources in plain grids.
using System;
using System.Collections;
using System.ComponentModel;
using System.Linq;
using System.Windows.Forms;

namespace Microsoft.Reporting.WinForms
{
    public partial class ReportViewer : UserControl
    {
        private readonly TabControl tabs = new TabControl { Dock = DockStyle.Fill };
        private LocalReport localReport = new LocalReport();

        public ReportViewer()
        {
            Controls.Add(tabs);
            ShowToolBar = true;
            ZoomMode = ZoomMode.Percent;
            ZoomPercent = 100;
        }

        public LocalReport LocalReport { get { return localReport; } }
        /// <summary>
        /// ProcessingMode, the zoom settings and the Show switches are only stored. RefreshReport
        /// always shows the local report and reads none of them, whereas the real control uses them
        /// for its view and toolbar.
        /// </summary>
        public ProcessingMode ProcessingMode { get; set; }
        public ZoomMode ZoomMode { get; set; }
        public int ZoomPercent { get; set; }
        public DisplayMode DisplayMode { get; private set; }

        public bool ShowBackButton { get; set; }
        public bool ShowContextMenu { get; set; }
        public bool ShowCredentialPrompts { get; set; }
        public bool ShowDocumentMapButton { get; set; }
        public bool ShowExportButton { get; set; }
        public bool ShowFindControls { get; set; }
        public bool ShowPageNavigationControls { get; set; }
        public bool ShowParameterPrompts { get; set; }
        public bool ShowPrintButton { get; set; }
        public bool ShowProgress { get; set; }
        public bool ShowPromptAreaButton { get; set; }
        public bool ShowRefreshButton { get; set; }
        public bool ShowStopButton { get; set; }
        public bool ShowToolBar { get; set; }
        public bool ShowZoomControl { get; set; }

        public void SetDisplayMode(DisplayMode mode) { DisplayMode = mode; }

        public void Reset()
        {
            localReport = new LocalReport();
            tabs.TabPages.Clear();
        }

        /// <summary>Shows the parameters on the first tab and each data source in a grid of its own.</summary>
        public void RefreshReport()
        {
            // The real control renders the report definition in the background. This fills plain
            // grids at once and raises RenderingComplete before returning.
            tabs.TabPages.Clear();
            DataGridView prm = NewGrid();
            prm.Columns.Add("Name", "Name");
            prm.Columns.Add("Value", "Value");
            foreach (ReportParameter p in localReport.Parameters)
                prm.Rows.Add(p.Name, string.Join("; ", p.Values.Cast<string>()));
            AddTab(string.IsNullOrEmpty(localReport.DisplayName) ? "Report" : localReport.DisplayName, prm);

            foreach (ReportDataSource ds in localReport.DataSourcesToRender)
            {
                DataGridView grid = NewGrid();
                IList rows = PlainRenderer.Rows(ds.Value);
                PropertyDescriptorCollection cols = PlainRenderer.Columns(rows);
                foreach (PropertyDescriptor c in cols) grid.Columns.Add(c.Name, c.DisplayName);
                if (cols.Count > 0)
                    foreach (object row in rows)
                        grid.Rows.Add(cols.Cast<PropertyDescriptor>().Select(c => (object)PlainRenderer.Cell(PlainRenderer.SafeValue(c, row))).ToArray());
                AddTab(ds.Name ?? "", grid);
            }
            OnRenderingComplete();
        }

        private static DataGridView NewGrid()
        {
            return new DataGridView { Dock = DockStyle.Fill, ReadOnly = true, AllowUserToAddRows = false, AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells };
        }

        private void AddTab(string title, Control content)
        {
            TabPage page = new TabPage(title);
            page.Controls.Add(content);
            tabs.TabPages.Add(page);
        }
    }
}
