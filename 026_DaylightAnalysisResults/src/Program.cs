using System;
using System.Windows.Forms;

namespace DaylightAnalysisResults
{
    static class Program
    {
        /// <summary>Starts the results viewer; a .tda file named on the command line is opened.</summary>
        [STAThread]
        static void Main(string[] args)
        {
            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);
            Application.Run(new frmMain(args.Length > 0 ? args[0] : null));
        }
    }
}
