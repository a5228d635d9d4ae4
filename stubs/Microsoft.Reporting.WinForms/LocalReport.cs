// Stand-in for the report viewer: a local report holding its data sources and definition name.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text.RegularExpressions;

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

        internal override IEnumerable<ReportDataSource> DataSourcesToRender { get { return dataSources.Concat(SubreportDataSources()); } }

        /// <summary>
        /// Both overloads ignore the definition in this stub, unlike the report viewer, which loads
        /// it, so subreports are found only through ReportEmbeddedResource or ReportPath.
        /// </summary>
        public void LoadReportDefinition(Stream definition) { }
        public void LoadReportDefinition(TextReader definition) { }

        public void ReleaseSandboxAppDomain() { }

        internal void OnSubreportProcessing(SubreportProcessingEventArgs e)
        {
            SubreportProcessing?.Invoke(this, e);
        }

        /// <summary>Asks for the data of each subreport that the definition names, as a renderer does; each source is
        /// named after its subreport.</summary>
        private IEnumerable<ReportDataSource> SubreportDataSources()
        {
            string definition = null;
            if (!string.IsNullOrEmpty(ReportEmbeddedResource))
                foreach (Assembly a in AppDomain.CurrentDomain.GetAssemblies().Where(x => !x.IsDynamic))
                    using (Stream s = a.GetManifestResourceStream(ReportEmbeddedResource))
                        if (s != null) { definition = new StreamReader(s).ReadToEnd(); break; }
            if (definition == null && File.Exists(ReportPath ?? ""))
                definition = File.ReadAllText(ReportPath);
            if (definition == null) yield break;
            foreach (Match m in Regex.Matches(definition, "<Subreport\\b.*?<ReportName>(.*?)</ReportName>", RegexOptions.Singleline))
            {
                SubreportProcessingEventArgs e = new SubreportProcessingEventArgs(m.Groups[1].Value, Parameters);
                OnSubreportProcessing(e);
                foreach (ReportDataSource ds in e.DataSources.Where(d => d != null))
                    yield return new ReportDataSource(m.Groups[1].Value + ": " + ds.Name, ds.Value);
            }
        }
    }
}
