// Replacement for SpreadsheetLight: SLDataSeriesOptions, the options of one chart data series.
namespace SpreadsheetLight.Charts
{
    public class SLDataSeriesOptions
    {
        public SLMarker Marker { get; private set; } = new SLMarker();

        internal SLDataSeriesOptions Clone()
        {
            return new SLDataSeriesOptions { Marker = new SLMarker { Symbol = Marker.Symbol } };
        }
    }
}
