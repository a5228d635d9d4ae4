// Stand-in for the report generator: the arguments of the domestic overheating (TM59) report.
using System.Collections.Generic;

namespace CYDAFEN.ReportGenerator
{
    public class pnlDomOverheatArgClass
    {
        public int selectedCatInt;
        public string selectedCat;
        public bool dayByDayBreakdown;
        public bool showWeatherTable;
        public bool customWindSpeeds;
        public Dictionary<string, pnlDomOverheat.ZoneItem> model = new Dictionary<string, pnlDomOverheat.ZoneItem>();
    }
}
