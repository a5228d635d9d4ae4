// Stand-in for the maker's controls library (EDSL.Controls): TasDrawZones.SurfaceTypes, the kinds of surface a plan is drawn from.
namespace EDSL.Controls.TasDrawZones
{
    public enum SurfaceTypes
    {
        WALL,
        WINDOW
    }
}
