// Stand-in for the report viewer control: what the RenderingComplete event hands on (nothing more here).
using System;

namespace Microsoft.Reporting.WinForms
{
    public delegate void RenderingCompleteEventHandler(object sender, RenderingCompleteEventArgs e);

    public class RenderingCompleteEventArgs : EventArgs
    {
    }
}
