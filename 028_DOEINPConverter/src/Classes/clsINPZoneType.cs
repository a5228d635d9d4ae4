/*
 * Plain holder for a zone type's name, design heating and cooling values and schedule names; its
 * constructor sets nothing.
 */
namespace DOE_INP_Converter.Classes
{
    public class clsINPZoneType
    {
        public string Name { get; set; }

        public string CoolSchedName { get; set; }
        public float DesCool { get; set; }
        public float DesHeat { get; set; }
        public string HeatSchedName { get; set; }

        public clsINPZoneType()
        {
        }
    }
}
