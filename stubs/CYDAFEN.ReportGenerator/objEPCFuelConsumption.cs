// Stand-in for the report generator: consumption of one fuel source in each building.
namespace CYDAFEN.ReportGenerator
{
    public class objEPCFuelConsumption
    {
        public objEPCFuelConsumption() { }

        public string Name { get; set; }
        public double Actual { get; set; }
        public double Notional { get; set; }
        public double Reference { get; set; }
    }
}
