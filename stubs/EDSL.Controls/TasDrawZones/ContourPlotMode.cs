// Stand-in for the maker's controls library (EDSL.Controls): TasDrawZones.ContourPlotMode, whether a plan draws contours and at which levels.
namespace EDSL.Controls.TasDrawZones
{
    public enum ContourPlotMode
    {
        None,
        DefinedLevels
    }
}
