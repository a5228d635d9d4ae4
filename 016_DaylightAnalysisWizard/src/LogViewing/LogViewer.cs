/*
 * Builds a fixed list. The constructor copies, in log order, the full message of each entry whose
 * stage matches. Entries logged afterwards never appear, and Lines exposes the list's items.
 */
using System.Windows.Forms;
using DaylightAnalysis.Logging;

namespace DaylightAnalysisWizard.LogViewing
{
    /// <summary>Lists the log entries of one stage.</summary>
    public class LogViewer : Form
    {
        private readonly ListBox lstEntries = new ListBox { Dock = DockStyle.Fill, HorizontalScrollbar = true };

        public LogViewer(MsgLog log, Stage stage)
        {
            Text = "Messages: " + stage;
            ClientSize = new System.Drawing.Size(600, 300);
            foreach (Entry entry in log.Entries)
            {
                if (entry.Stage == stage)
                {
                    lstEntries.Items.Add(entry.FullMessage());
                }
            }
            Button btnClose = new Button { Text = "Close", DialogResult = DialogResult.OK, Dock = DockStyle.Bottom };
            Controls.Add(lstEntries);
            // WinForms docks the control added last first, so the button takes the bottom strip
            // and the list fills the rest.
            Controls.Add(btnClose);
            AcceptButton = btnClose;
        }

        public ListBox.ObjectCollection Lines { get { return lstEntries.Items; } }
    }
}
