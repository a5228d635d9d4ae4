/*
 * A panel that holds one label with fixed guidance for choosing the existing and proposed models.
 */
using System.Windows.Forms;

namespace DaylightAnalysisWizard.WizardControls
{
    /// <summary>The hints shown above the file list of the T3D selection page.</summary>
    public class pnlSelectFilesHints : Panel
    {
        public pnlSelectFilesHints()
        {
            // The fill-docked label resizes with the panel, and its text breaks at the newlines.
            Controls.Add(new Label
            {
                Dock = DockStyle.Fill,
                Text = "Double-click a row to choose the existing and the proposed T3D file.\n" +
                       "Both models need at least one assigned zone; zones are paired by name.\n" +
                       "Both models should have the same latitude and longitude."
            });
        }
    }
}
