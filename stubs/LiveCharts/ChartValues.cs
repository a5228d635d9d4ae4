// Stand-in for LiveCharts: a series' values (a plain list).
using System.Collections.ObjectModel;

namespace LiveCharts
{
    public class ChartValues<T> : ObservableCollection<T>, IChartValues
    {
    }
}
