// Stand-in for the maker's controls library (EDSL.Controls): TasDrawZones.ZoneWindow, a window of a zone plan, drawn along its line.
namespace EDSL.Controls.TasDrawZones
{
    public class ZoneWindow
    {
        public ZoneWindow(TasLine line) { Line = line; }
        public TasLine Line { get; }
    }
}
