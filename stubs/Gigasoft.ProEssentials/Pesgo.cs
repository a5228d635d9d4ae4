// Stand-in for the ProEssentials scientific graph: a chart of x/y series.
namespace Gigasoft.ProEssentials
{
    public class Pesgo : PeChart
    {
        public Props.PlotProps<Enums.SGraphPlottingMethod> PePlot { get; } = new Props.PlotProps<Enums.SGraphPlottingMethod>();
    }
}
