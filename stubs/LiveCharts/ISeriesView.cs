// Stand-in for LiveCharts: a chart series (title and values).
namespace LiveCharts
{
    public interface ISeriesView
    {
        string Title { get; set; }
        IChartValues Values { get; set; }
    }
}
