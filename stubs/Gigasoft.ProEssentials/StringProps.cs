// Stand-in for the ProEssentials chart controls: the titles and labels of a chart.
namespace Gigasoft.ProEssentials.Props
{
    public class StringProps
    {
        public string MainTitle { get; set; } = "";
        public string SubTitle { get; set; } = "";
        public string XAxisLabel { get; set; } = "";
        public string YAxisLabel { get; set; } = "";
        public string RYAxisLabel { get; set; } = "";
        public PeArray<string> SubsetLabels { get; } = new PeArray<string>();
        public PeArray<string> PointLabels { get; } = new PeArray<string>();
    }
}
