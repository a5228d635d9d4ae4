// Replacement for SpreadsheetLight: the line chart types callers pick.
namespace SpreadsheetLight.Charts
{
    public enum SLLineChartType
    {
        Line
    }
}
