// Stand-in for LiveCharts: the point a chart click reports.
namespace LiveCharts
{
    public class ChartPoint
    {
        public double X { get; set; }
        public double Y { get; set; }
    }
}
