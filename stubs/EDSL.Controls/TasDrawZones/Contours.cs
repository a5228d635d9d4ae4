// Stand-in for the maker's controls library (EDSL.Controls): TasDrawZones.Contours, the contour settings of a zone plan.
using System.Collections.Generic;

namespace EDSL.Controls.TasDrawZones
{
    public class Contours
    {
        public ContourPlotMode ContourMode { get; set; }
        public int ContourThickness { get; set; } = 1;
        public List<ContourLevel> ContourLevels { get; set; } = new List<ContourLevel>();
    }
}
