// Stand-in for the report generator: one zone row of the auxiliary energy calculation.
namespace CYDAFEN.ReportGenerator
{
    public class objAuxCalc
    {
        public objAuxCalc() { }

        public string ZoneName { get; set; }
        public string SystemName { get; set; }
        public string SystemType { get; set; }
        public double Area { get; set; }
        public double ActualFPS { get; set; }
        public double ActualPPD { get; set; }
        public double ActualHours { get; set; }
        public double NotionalFPS { get; set; }
        public double NotionalPPD { get; set; }
        public double NotionalHours { get; set; }
        public int Multi { get; set; }
        public bool IsGroupType { get; set; }
    }
}
