/*
 * Starts the Windows Forms wizard: enables visual styles, keeps GDI text rendering as the default,
 * and runs WizardMain on an STA thread until that form closes.
 */
using System;
using System.Windows.Forms;

namespace DaylightAnalysisWizard {
  static class Program {
    /// <summary>
    /// The main entry point for the application.
    /// </summary>
    [STAThread]
    static void Main() {
      Application.EnableVisualStyles();
      Application.SetCompatibleTextRenderingDefault(false);
      Application.Run(new WizardMain());
    }

    static void ThreadException(object sender, System.Threading.ThreadExceptionEventArgs e) {
      MessageBox.Show(e.Exception.ToString());
    }
    static void UnhandledException(object sender, UnhandledExceptionEventArgs e) {
      MessageBox.Show(e.ExceptionObject.ToString());
    }
  }
}
