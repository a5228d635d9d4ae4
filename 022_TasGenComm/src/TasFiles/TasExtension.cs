using System.ComponentModel;

namespace TasGenComm.TasFiles
{
    /// <summary>
    /// For things where we need to specify a file extension
    /// </summary>
    public enum TasExtension
    {
        /// <summary>
        /// Explicit values fix each extension's number; Description holds the display text, so
        /// renaming a member leaves what users see unchanged.
        /// </summary>
        [Description("3D Modeller")]
        T3D = 0,
        [Description("Building Simulator")]
        TBD = 1,
        [Description("Systems")]
        TPD = 2,   
        [Description("Results Viewer")]
        TSD = 3,
        [Description("Weather Database")]
        GALDAVIA = 4,
    }
}
