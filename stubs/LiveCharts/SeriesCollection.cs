// Stand-in for LiveCharts: the series a chart shows (a plain list).
using System.Collections.ObjectModel;

namespace LiveCharts
{
    public class SeriesCollection : ObservableCollection<ISeriesView>
    {
    }
}
