/*
 * Settings type for rptPermenantOvershadowing, which adds nothing to the inherited flags.
 */
namespace DaylightAnalysisResults.ReportCode.ReportSettings
{
    class rptSettings_PO : rptSettings_Base
    {
    }
}
