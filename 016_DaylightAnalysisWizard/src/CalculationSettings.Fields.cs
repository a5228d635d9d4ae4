/*
 * Adds four private DaylightSettings fields, named by calculation kind, to the partial
 * CalculationSettings class.
 */
using DaylightAnalysis;

namespace DaylightAnalysisWizard
{
    public partial class CalculationSettings
    {
        private DaylightSettings AverageDaylightFactorSettingsField;
        private DaylightSettings DaylightDistributionSettingsField;
        private DaylightSettings EquivalentFirstZoneSettingsField;
        private DaylightSettings permanentOvershadowingSettingsField;
    }
}
