// Stand-in for the report generator's host form: generates one report over a list of files and writes it plainly.
using System;
using System.Collections.Generic;
using System.IO;
using System.Threading;
using System.Windows.Forms;
using Microsoft.Reporting.WinForms;

namespace CYDAFEN.ReportGenerator
{
    public class frmHost : Form
    {
        private readonly List<string> files = new List<string>();

        public bool useDetailsField;
        public string projnamefield = "";
        public string clientnamefield = "";
        public string companynamefield = "";
        public string engineernamefield = "";
        public bool bRegField;

        /// <summary>Raised once the report file is written.</summary>
        public event EventHandler ExportComplete;

        public void SetFilesList(List<string> list)
        {
            files.Clear();
            if (list != null) files.AddRange(list);
        }

        /// <summary>
        /// Writes the report of the given type on the files set before: the details (when used) as
        /// parameters and one row per file, as PDF text lines or as CSV.
        /// </summary>
        public void ForceGenerate(reportEnums.ReportType type, string path, reportEnums.OutputType output)
        {
            LocalReport report = new LocalReport { DisplayName = type.ToString() + (bRegField ? " (regulated)" : "") };
            List<ReportParameter> prms = new List<ReportParameter>();
            if (useDetailsField)
            {
                prms.Add(new ReportParameter("ProjectName", projnamefield));
                prms.Add(new ReportParameter("ClientName", clientnamefield));
                prms.Add(new ReportParameter("CompanyName", companynamefield));
                prms.Add(new ReportParameter("EngineerName", engineernamefield));
            }
            report.SetParameters(prms);
            List<ReportFile> rows = new List<ReportFile>();
            foreach (string f in files) rows.Add(new ReportFile(f));
            report.DataSources.Add(new ReportDataSource("Files", rows));

            File.WriteAllBytes(path, report.Render(output == reportEnums.OutputType.PDF ? "PDF" : "Excel"));

            // Completion is announced after the caller's current step, as a background export would.
            SynchronizationContext context = SynchronizationContext.Current;
            if (context != null)
                context.Post(_ => OnExportComplete(), null);
            else
                OnExportComplete();
        }

        private void OnExportComplete()
        {
            EventHandler h = ExportComplete;
            if (h != null) h(this, EventArgs.Empty);
        }

        /// <summary>One file the report is made from.</summary>
        public class ReportFile
        {
            public ReportFile(string path)
            {
                FileName = Path.GetFileName(path);
                FilePath = path;
                Found = File.Exists(path);
            }

            public string FileName { get; private set; }
            public string FilePath { get; private set; }
            public bool Found { get; private set; }
        }
    }
}
