// Replacement for SpreadsheetLight: SLMarker, a data series' marker.
using DocumentFormat.OpenXml.Drawing.Charts;

namespace SpreadsheetLight.Charts
{
    public class SLMarker
    {
        public MarkerStyleValues Symbol { get; set; } = MarkerStyleValues.Auto;
    }
}
