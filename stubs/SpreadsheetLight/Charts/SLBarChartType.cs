// Replacement for SpreadsheetLight: the bar chart types callers pick.
namespace SpreadsheetLight.Charts
{
    public enum SLBarChartType
    {
        StackedBar
    }
}
