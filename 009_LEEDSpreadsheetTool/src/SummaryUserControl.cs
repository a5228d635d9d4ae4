using System.Windows.Forms;

namespace LEEDSpreadsheetTool
{
    /// <summary>
    /// The wizard's last page: the lines logged while the workbook was written.
    /// </summary>
    public class SummaryUserControl : PnlBase
    {
        private TextBox tbSummary;

        public SummaryUserControl()
        {
            tbSummary = new TextBox();
            tbSummary.Multiline = true;
            tbSummary.ReadOnly = true;
            tbSummary.ScrollBars = ScrollBars.Both;
            tbSummary.Dock = DockStyle.Fill;
            Controls.Add(tbSummary);
        }

        public void setSummaryStrings(string[] summaryStrings)
        {
            tbSummary.Lines = summaryStrings;
        }
    }
}
