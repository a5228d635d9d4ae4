/*
 * Holds one zone's type and its heating and cooling schedule names, indices and setpoints. The
 * constructor sets both schedule names to "APPLY NO SCHEDULE", cooling to 150, heating to -50 and
 * the type to Unspecified.
 */
namespace DOE_INP_Converter.Classes
{
    public class clsINPZoneINP
    {
        public string Name { get; set; }
        public int CoolSchedIndex { get; set; }
        public string CoolSchedName { get; set; }
        public float CoolT { get; set; }
        public int HeatSchedIndex { get; set; }
        public string HeatSchedName { get; set; }
        public float HeatT { get; set; }
        public int SpaceIndex { get; set; }
        public string SpaceName { get; set; }
        public modEnums.ZoneINPType ZType { get; set; }
        public string ZoneTypeName { get; set; }

        public clsINPZoneINP()
        {
            CoolSchedName = "APPLY NO SCHEDULE";
            HeatSchedName = "APPLY NO SCHEDULE";
            CoolT = 150f;
            HeatT = -50f;
            ZType = modEnums.ZoneINPType.Unspecified;
        }
    }
}
