// Stand-in for the maker's controls library (EDSL.Controls): TasDrawZones.ZoneData, what a zone plan draws: walls, windows, labels and result grids.
using System.Collections;
using System.Collections.Generic;

namespace EDSL.Controls.TasDrawZones
{
    public class ZoneData
    {
        public List<TasLine> Zone_Walls { get; } = new List<TasLine>();
        public List<ZoneWindow> Zone_Windows { get; } = new List<ZoneWindow>();
        public Dictionary<ZoneResultDisplays, LightResult[,]> LightResults { get; } = new Dictionary<ZoneResultDisplays, LightResult[,]>();

        /// <summary>Text labels: items with X, Y and Label properties.</summary>
        public IEnumerable Labels { get; set; }

        public void ClearAll()
        {
            Zone_Walls.Clear();
            Zone_Windows.Clear();
            LightResults.Clear();
            Labels = null;
        }
    }
}
