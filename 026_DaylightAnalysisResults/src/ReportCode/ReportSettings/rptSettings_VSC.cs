/*
 * Settings type read by rptVSC, which adds nothing to the inherited flags.
 */
namespace DaylightAnalysisResults.ReportCode.ReportSettings
{
    class rptSettings_VSC : rptSettings_Base
    {
    }
}
