// Stand-in for LiveCharts.Wpf: a column series (title and values; plain, compile-only).
namespace LiveCharts.Wpf
{
    public class ColumnSeries : ISeriesView
    {
        public string Title { get; set; }
        public IChartValues Values { get; set; }
    }
}
