// Stand-in for the ProEssentials chart controls: the series data (subsets by points) a chart holds.
namespace Gigasoft.ProEssentials.Props
{
    public class DataProps
    {
        public int Subsets { get; set; }
        public int Points { get; set; }
        public PeArray<float> X { get; } = new PeArray<float>();
        public PeArray<double> Xii { get; } = new PeArray<double>();
        public PeArray<float> Y { get; } = new PeArray<float>();
        public PeArray<float> Z { get; } = new PeArray<float>();
        public PeArray<int> SubsetsToShow { get; } = new PeArray<int>();
        public bool UsingXDataii { get; set; }
        public bool DateTimeMode { get; set; }
        public double NullDataValue { get; set; } = -99999;
        public Enums.DataPrecision Precision { get; set; }
    }
}
