// Stand-in for the report viewer control: its server report (settings only; the stand-in renders local reports).
namespace Microsoft.Reporting.WinForms
{
    public partial class ReportViewer
    {
        private readonly ServerReport serverReport = new ServerReport();

        public ServerReport ServerReport { get { return serverReport; } }
    }
}
