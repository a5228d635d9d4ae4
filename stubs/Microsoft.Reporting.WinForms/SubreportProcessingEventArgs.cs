// Stand-in for the report viewer: the arguments with which a subreport asks for its data.
using System;
using System.Collections.Generic;

namespace Microsoft.Reporting.WinForms
{
    public delegate void SubreportProcessingEventHandler(object sender, SubreportProcessingEventArgs e);

    public class SubreportProcessingEventArgs : EventArgs
    {
        public SubreportProcessingEventArgs(string reportPath, IList<ReportParameter> parameters)
        {
            ReportPath = reportPath;
            Parameters = parameters;
            DataSources = new ReportDataSourceCollection();
        }

        public string ReportPath { get; private set; }
        public IList<ReportParameter> Parameters { get; private set; }
        public ReportDataSourceCollection DataSources { get; private set; }
    }
}
