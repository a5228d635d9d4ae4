// Stand-in for the report generator: end uses per floor area of one building.
namespace CYDAFEN.ReportGenerator
{
    public class objEPCEnergyUse
    {
        public objEPCEnergyUse() { }

        public string Name { get; set; }
        public double Area { get; set; }
        public double Heating { get; set; }
        public double Cooling { get; set; }
        public double Auxiliary { get; set; }
        public double Lighting { get; set; }
        public double DHW { get; set; }
        public double Equipment { get; set; }
        public double DispElec { get; set; }
    }
}
