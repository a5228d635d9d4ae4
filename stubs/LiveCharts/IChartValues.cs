// Stand-in for LiveCharts: the values of one series.
using System.Collections;

namespace LiveCharts
{
    public interface IChartValues : IList
    {
    }
}
