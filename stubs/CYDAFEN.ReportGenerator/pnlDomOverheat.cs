// Stand-in for the report generator's domestic overheating (TM59) settings: the zone row callers fill.
namespace CYDAFEN.ReportGenerator
{
    public class pnlDomOverheat
    {
        public class ZoneItem
        {
            public bool export { get; set; }
            public string guid { get; set; }
            public string name { get; set; }
            public double windspeed { get; set; }
            public int systemTypeInt { get; set; }
            public string systemType { get; set; }
            public int roomUseInt { get; set; }
            public string roomUse { get; set; }
        }
    }
}
