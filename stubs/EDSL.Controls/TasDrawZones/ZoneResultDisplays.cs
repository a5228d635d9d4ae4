// Stand-in for the maker's controls library (EDSL.Controls): TasDrawZones.ZoneResultDisplays, the result a zone plan shows, under the names the callers use.
namespace EDSL.Controls.TasDrawZones
{
    public enum ZoneResultDisplays
    {
        Surfaces,
        Thermostat,
        WorkPlane_Lux,
        WorkPlane_Lux_PCNT,
        WorkPlane_DF,
        user2
    }
}
