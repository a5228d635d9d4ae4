/*
 * Chooses whether a progress bar shows its percentage or custom text.
 */
using DaylightAnalysisWizard.Properties;
using System.Windows.Forms;

namespace DaylightAnalysisWizard.WizardControls
{
    public enum ProgressBarDisplayText
    {
        Percentage,
        CustomText
    }
}
