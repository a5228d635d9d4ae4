// Stand-in for the maker's controls library (EDSL.Controls): TasDrawZones.ContourLevel, a value at which a plan draws a contour line, and its colour.
using System.Drawing;

namespace EDSL.Controls.TasDrawZones
{
    public class ContourLevel
    {
        public ContourLevel(float value, Color colour)
        {
            Value = value;
            Colour = colour;
        }

        public float Value { get; }
        public Color Colour { get; }
    }
}
