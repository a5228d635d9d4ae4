/*
 * Settings type that adds a HideZoneSummary flag to the inherited hide flags.
 */
namespace DaylightAnalysisResults.ReportCode.ReportSettings
{
    public class rptSettings_APSH : rptSettings_Base
    {
        public bool HideZoneSummary;
    }
}
