// Stand-in for the report generator: renewable contributions per floor area.
namespace CYDAFEN.ReportGenerator
{
    public class objEPCRenewables
    {
        public objEPCRenewables() { }

        public double Area { get; set; }
        public double PV { get; set; }
        public double Turbines { get; set; }
        public double CHP { get; set; }
        public double SHW { get; set; }
    }
}
