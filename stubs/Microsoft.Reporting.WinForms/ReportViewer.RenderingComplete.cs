// Stand-in for the report viewer control: the rest of ReportViewer as 026 uses it: emptying the view, and the event
// after a report is shown.
using System;

namespace Microsoft.Reporting.WinForms
{
    public partial class ReportViewer
    {
        public event RenderingCompleteEventHandler RenderingComplete;

        private void OnRenderingComplete()
        {
            if (RenderingComplete != null) RenderingComplete(this, new RenderingCompleteEventArgs());
        }

        /// <summary>Empties the view; the report and its data sources stay.</summary>
        public void Clear()
        {
            tabs.TabPages.Clear();
        }
    }
}
