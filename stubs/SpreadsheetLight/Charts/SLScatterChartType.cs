// Replacement for SpreadsheetLight: the scatter chart types callers pick.
namespace SpreadsheetLight.Charts
{
    public enum SLScatterChartType
    {
        ScatterWithStraightLinesAndMarkers
    }
}
