using System;
using System.Collections.Generic;
using System.Linq;
using WindowSunDurationCalculator.Model;

namespace WindowSunDurationCalculator.Analysis
{
    /// <summary>
    /// Stores the result for a given zone
    /// </summary>
    public class ZoneResult
    {
        /// <summary>
        /// Stores the zone object for the results
        /// </summary>
        public TasZone TasZone { get; private set; }
        /// <summary>
        /// Stores the window results for that given zone
        /// </summary>
        public List<WindowResult> Windows { get; private set; }

        /// <summary>
        /// Create an empty results object
        /// </summary>
        /// <param name="windows">Not used</param>
        public ZoneResult(List<global::WindowSunDurationCalculator.Model.TasWindow> windows = null)
        {

        }

        /// <summary>
        /// Tie a zone object to a results object
        /// </summary>
        /// <param name="zone">Zone that the results are joined to</param>
        public ZoneResult(TasZone zone)
        {
            // The window list is copied once here; windows added to the zone afterwards do not
            // appear. A zone with null Windows gives an empty list.
            TasZone = zone;
            //Get all windows in the model 
            Windows = new List<WindowResult>();
            if (zone.Windows != null)
            {
                foreach (var w in zone.Windows)
                {
                    Windows.Add(new WindowResult(w));
                }
            }
        }

        /// <summary>
        /// Did at least one of the wanted zones receive sunshine at all
        /// </summary>
        /// <returns></returns>
        public bool HasSunnyWindow()
        {
            // Only included windows count. Returns true when at least one of them was sunny at
            // this time step.
            return Windows.Where(x => x.window.Included).Where(x => x.Sunny).Count() > 0;
        }
    }
}
