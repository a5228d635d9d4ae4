// Stand-in for the report viewer: a local report holding its data sources and definition name.
using System.Collections.Generic;
using System.IO;

namespace Microsoft.Reporting.WinForms
{
    public sealed class LocalReport : Report
    {
        private readonly ReportDataSourceCollection dataSources = new ReportDataSourceCollection();

        public ReportDataSourceCollection DataSources { get { return dataSources; } }
        public string ReportEmbeddedResource { get; set; }
        public string ReportPath { get; set; }
        public bool EnableExternalImages { get; set; }
        public bool EnableHyperlinks { get; set; }

        public event SubreportProcessingEventHandler SubreportProcessing;

        internal override IEnumerable<ReportDataSource> DataSourcesToRender { get { return dataSources; } }

        public void LoadReportDefinition(Stream definition) { }
        public void LoadReportDefinition(TextReader definition) { }

        public void ReleaseSandboxAppDomain() { }

        internal void OnSubreportProcessing(SubreportProcessingEventArgs e)
        {
            SubreportProcessing?.Invoke(this, e);
        }
    }
}
