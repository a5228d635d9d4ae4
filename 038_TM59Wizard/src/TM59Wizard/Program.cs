/*
 * Launches the wizard window and may be entered more than once per process, since
 * TM59WizardApp.RunTM59Wizard calls Main again. A static DataStorage flag picks first-run setup or
 * a reset of the previous run's simulation state before the culture is set and frmHost runs.
 */
using System;
using System.Windows.Forms;
using System.Threading;
using System.Globalization;
using TM59Wizard.Other;
using TM59Wizard.Data;

namespace TM59Wizard
{
    static class Program
    {
        
        /// <summary>
        /// The main entry point for the application.
        /// </summary>
        [STAThread]
        public static void Main()
        {
            try
            {
                Application.EnableVisualStyles();
                if (!DataStorage.alreadyRun)
                {
                    // Windows Forms only allows this before the first window exists, so a second
                    // call would throw.
                    Application.SetCompatibleTextRenderingDefault(false);
                    DataStorage.alreadyRun = true;
                }
                else
                {
                    DataStorage.simulateList.Clear();
                    DataStorage.simulationNumber = 0;
                    DataStorage.simulationsComplete = 0;
                    DataStorage.anySimError = false;
                    DataStorage.failedSimList.Clear();
                }
                
                Thread.CurrentThread.CurrentUICulture = CultureInfo.GetCultureInfo(RM.OurLanguage());
                Application.Run(new frmHost());
            }
            catch(Exception exce)
            {
                MessageBox.Show(exce.Message.ToString());
            }
        }
    }
}
