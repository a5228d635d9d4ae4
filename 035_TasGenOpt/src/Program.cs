/*
 * Main only sets Windows Forms visual style and text rendering defaults; it opens no window
 * itself.
 */
using System;
using System.Windows.Forms;

namespace TasGenOpt
{
    static class Program
    {
        [STAThread]
        static void Main(string[] args)
        {
            System.Windows.Forms.Application.EnableVisualStyles();
            System.Windows.Forms.Application.SetCompatibleTextRenderingDefault(false);
        }
    }
}
