// Stand-in for the ProEssentials graph: a chart of series over evenly spaced points.
namespace Gigasoft.ProEssentials
{
    public class Pego : PeChart
    {
        public Props.PlotProps<Enums.GraphPlottingMethod> PePlot { get; } = new Props.PlotProps<Enums.GraphPlottingMethod>();
    }
}
