// Stand-in for the report viewer: a report's name, parameters and plain rendering.
using System.Collections.Generic;
using System.Text;

namespace Microsoft.Reporting.WinForms
{
    public abstract class Report
    {
        private readonly List<ReportParameter> parameters = new List<ReportParameter>();

        public string DisplayName { get; set; }

        internal IList<ReportParameter> Parameters { get { return parameters; } }

        public void SetParameters(ReportParameter parameter)
        {
            SetParameters(new[] { parameter });
        }

        /// <summary>
        /// Any name is kept in this stub, as no definition is read, unlike the report viewer, which
        /// rejects a parameter its definition does not declare.
        /// </summary>
        public void SetParameters(IEnumerable<ReportParameter> newParameters)
        {
            if (newParameters == null) return;
            foreach (ReportParameter p in newParameters)
            {
                parameters.RemoveAll(x => string.Equals(x.Name, p.Name, System.StringComparison.OrdinalIgnoreCase));
                parameters.Add(p);
            }
        }

        /// <summary>
        /// Does nothing in this stub, unlike the report viewer, whose Refresh processes the report
        /// again.
        /// </summary>
        public virtual void Refresh() { }

        internal abstract IEnumerable<ReportDataSource> DataSourcesToRender { get; }

        public byte[] Render(string format)
        {
            return Render(format, null);
        }

        public byte[] Render(string format, string deviceInfo)
        {
            string mimeType, encoding, extension;
            string[] streams;
            Warning[] warnings;
            return Render(format, deviceInfo, out mimeType, out encoding, out extension, out streams, out warnings);
        }

        /// <summary>Writes the parameters and data sources plainly: PDF as text lines, Excel as CSV, anything else as text.</summary>
        public byte[] Render(string format, string deviceInfo, out string mimeType, out string encoding,
            out string fileNameExtension, out string[] streams, out Warning[] warnings)
        {
            streams = new string[0];
            warnings = new Warning[0];
            encoding = "utf-8";
            string f = (format ?? "").ToUpperInvariant();
            if (f == "PDF")
            {
                mimeType = "application/pdf";
                fileNameExtension = "pdf";
                return PlainRenderer.ToPdf(PlainRenderer.ToLines(DisplayName, parameters, DataSourcesToRender, " | "));
            }
            if (f.StartsWith("EXCEL"))
            {
                mimeType = "text/csv";
                fileNameExtension = "csv";
                return Encoding.UTF8.GetBytes(string.Join("\r\n", PlainRenderer.ToLines(DisplayName, parameters, DataSourcesToRender, ",")));
            }
            mimeType = "text/plain";
            fileNameExtension = "txt";
            return Encoding.UTF8.GetBytes(string.Join("\r\n", PlainRenderer.ToLines(DisplayName, parameters, DataSourcesToRender, "\t")));
        }
    }
}
