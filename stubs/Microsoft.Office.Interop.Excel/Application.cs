// Replacement for Excel's interop assembly: Application, the Excel session (ProgId "Excel.Application").
using System.Runtime.InteropServices;

namespace Microsoft.Office.Interop.Excel
{
    [ProgId("Excel.Application")]
    public class Application
    {
        public Application() { Workbooks = new Workbooks(this); }

        public Workbooks Workbooks { get; private set; }

        public bool Interactive { get; set; } = true;
        public bool ScreenUpdating { get; set; } = true;
        public bool DisplayAlerts { get; set; } = true;
        public bool EnableEvents { get; set; } = true;

        /// <summary>Workbook macros cannot run here: the call does nothing and returns null.</summary>
        public object Run(object Macro, params object[] Args) { return null; }

        /// <summary>Ends the session: its workbooks are closed unsaved.</summary>
        public void Quit() { Workbooks.Close(); }
    }
}
