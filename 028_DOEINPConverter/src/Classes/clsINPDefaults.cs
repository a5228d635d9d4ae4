/*
 * Groups one default object each for activity, exterior wall, space, window, zone and floor, plus
 * a list of special defaults; only the list is created here, and the others stay null until
 * assigned.
 */
namespace DOE_INP_Converter.Classes
{
    public class clsINPDefaults
    {
        public clsINPActivity Activity { get; set; }
        public clsINPSurface ExtWall { get; set; }
        public clsINPSpace Space { get; set; }
        public System.Collections.Generic.List<clsINPSpecialDefault> SpecialDefaults { get; }
        public clsINPWindow Window { get; set; }
        public clsINPZoneINP Zone { get; set; }
        public clsINPFloor Floor { get; set; }

        public clsINPDefaults()
        {
            SpecialDefaults = new System.Collections.Generic.List<clsINPSpecialDefault>();
        }
    }
}
