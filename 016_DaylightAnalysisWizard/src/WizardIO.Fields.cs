/*
 * Backing fields of WizardIO for the weather year and both models.
 */
using DaylightAnalysis;

namespace DaylightAnalysisWizard
{
    public partial class WizardIO
    {
        private WeatherYear weatherYearField;
        private T3DDocument t3dExistingField;
        private T3DDocument t3dProposedField;
    }
}
