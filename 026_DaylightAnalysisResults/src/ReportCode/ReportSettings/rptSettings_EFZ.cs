/*
 * Adds no members and carries only the inherited hide flags.
 */
namespace DaylightAnalysisResults.ReportCode.ReportSettings
{
    class rptSettings_EFZ : rptSettings_Base
    {
    }
}
