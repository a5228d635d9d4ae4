using System;
using System.Windows.Forms;

namespace cbdmResultsViewer
{
    static class Program
    {
        /// <summary>
        /// The main entry point for the application.
        /// </summary>
        [STAThread]
        static void Main(string[] args)
        {
            // These two calls must run before the first window is created, so they come before
            // Application.Run.
            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);
            // The command-line arguments go on to frmMain; frmView is not the form that starts
            // here.
            Application.Run(new frmMain(args));
        }
    }
}
