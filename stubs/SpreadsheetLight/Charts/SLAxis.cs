// Replacement for SpreadsheetLight: an axis of an SLChart (gridline switch only).
namespace SpreadsheetLight.Charts
{
    public class SLAxis
    {
        public bool ShowMajorGridlines { get; set; } = true;
    }
}
