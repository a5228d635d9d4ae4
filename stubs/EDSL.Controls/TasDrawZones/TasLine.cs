// Stand-in for the maker's controls library (EDSL.Controls): TasDrawZones.TasLine, one line of a zone plan (plan coordinates in metres).
namespace EDSL.Controls.TasDrawZones
{
    public class TasLine
    {
        public TasLine(float x0, float y0, float x1, float y1)
        {
            X0 = x0; Y0 = y0; X1 = x1; Y1 = y1;
        }

        public float X0 { get; set; }
        public float Y0 { get; set; }
        public float X1 { get; set; }
        public float Y1 { get; set; }
    }
}
