// Stand-in for the report generator: one zone row of the system summary.
namespace CYDAFEN.ReportGenerator
{
    public class objEPCSysSum
    {
        public objEPCSysSum() { }

        public string ZoneName { get; set; }
        public double Area { get; set; }
        public double MinFA { get; set; }
        public string Name { get; set; }
        public string Type { get; set; }
    }
}
