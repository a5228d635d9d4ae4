using System.Linq;
using WindowSunDurationCalculator.Model;

namespace WindowSunDurationCalculator.Analysis
{
    /// <summary>
    /// Store the TAS window object and whether it was sunny or not
    /// </summary>
    public class WindowResult
    {
        /// <summary>
        /// TAS window object
        /// </summary>
        public TasWindow window { get; private set; }

        /// <summary>
        /// "Sunny" is determined by a non zero factor being gathered from Tas
        /// </summary>
        public bool Sunny { get; set; }

        /// <summary>
        /// Create a result for the given window
        /// </summary>
        /// <param name="window"></param>
        public WindowResult(TasWindow window)
        {
            // Sunny starts false and is only ever set to true, so each time step needs its own
            // WindowResult.
            this.window = window;
        }
    }
}
