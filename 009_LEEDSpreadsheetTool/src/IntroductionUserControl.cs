/*
 * Builds the first page from a single label that fills the control inside 30 pixels of padding on
 * every side. It overrides nothing from PnlBase, so the inherited Validate lets the wizard leave
 * the page at once.
 */
using System.Windows.Forms;

namespace LEEDSpreadsheetTool
{
    /// <summary>
    /// The wizard's first page: what the tool does.
    /// </summary>
    public class IntroductionUserControl : PnlBase
    {
        private Label lblIntroduction;

        public IntroductionUserControl()
        {
            lblIntroduction = new Label();
            lblIntroduction.Dock = DockStyle.Fill;
            lblIntroduction.Padding = new Padding(30);
            // Each \r\n pair breaks a line inside the label, and the doubled pair leaves a blank
            // line between the two paragraphs.
            lblIntroduction.Text = "This tool reads a 90.1 studio project (.npo) with its proposed and baseline models and results, " +
                "and writes them into a copy of the LEED Minimum Energy Performance Calculator workbook.\r\n\r\n" +
                "Press Next to choose the project, the workbook and the units.";
            Controls.Add(lblIntroduction);
        }
    }
}
