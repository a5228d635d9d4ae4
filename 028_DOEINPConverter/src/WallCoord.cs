/*
 * Holds four settable float coordinates, x1, x2, y1 and y2, with no behavior.
 */
namespace DOE_INP_Converter
{
    public class WallCoord
    {
        public float x1 { get; set; }
        public float x2 { get; set; }
        public float y1 { get; set; }
        public float y2 { get; set; }

        public WallCoord()
        {

        }
    }
}
