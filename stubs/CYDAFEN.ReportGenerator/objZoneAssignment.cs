// Stand-in for the report generator: one zone row of the zones and systems report.
namespace CYDAFEN.ReportGenerator
{
    public class objZoneAssignment
    {
        public objZoneAssignment(string zoneName, string internalCondition, string systemName, string heating, string cooling)
        {
            ZoneName = zoneName;
            InternalCondition = internalCondition;
            SystemName = systemName;
            Heating = heating;
            Cooling = cooling;
        }

        public string ZoneName { get; set; }
        public string InternalCondition { get; set; }
        public string SystemName { get; set; }
        public string Heating { get; set; }
        public string Cooling { get; set; }
    }
}
