// Stand-in for the maker's controls library (EDSL.Controls): TasDrawZones.ColourMaps, the colour scales a plan colours results with.
namespace EDSL.Controls.TasDrawZones
{
    public enum ColourMaps
    {
        BlueRed,
        BlackYellowRed
    }
}
