/*
 * Abstract base for report settings. It holds flags that hide report sections, images and
 * summaries, and every new instance registers itself with the loaded document.
 */
namespace DaylightAnalysisResults.ReportCode.ReportSettings
{
    public abstract class rptSettings_Base
    {
        public bool HideZoneByZoneBreakdown;
        public bool HideResultsSummary;
        public bool HideImages;

        public rptSettings_Base()
        {
            // Each constructed settings object, including a default one created inside a
            // LoadReport, is passed to AddReportSettings on the document.
            var dar = data.DAResultDocument.data;
            dar.AddReportSettings(this);
        }
    }
}
