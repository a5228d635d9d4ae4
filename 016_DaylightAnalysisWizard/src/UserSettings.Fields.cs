/*
 * Adds six private fields to the partial UserSettings class. Five are of type zoneCalcSettings,
 * and the first zone field is of type EFZZoneCalcSettings.
 */
namespace DaylightAnalysisWizard
{
    public partial class UserSettings
    {
        private zoneCalcSettings AverageDaylightFactorField;
        private zoneCalcSettings DaylightDistributionField;
        private EFZZoneCalcSettings EquivalentFirstZoneField;
        private zoneCalcSettings AnnualProbableSunlightHoursField;
        private zoneCalcSettings VerticalSkyComponentField;
        private zoneCalcSettings PermanentOvershadowingField;
    }
}
