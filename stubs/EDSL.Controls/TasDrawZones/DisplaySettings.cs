// Stand-in for the maker's controls library (EDSL.Controls): TasDrawZones.DisplaySettings, how a zone plan draws (margin, colour scale, contours).
namespace EDSL.Controls.TasDrawZones
{
    public class DisplaySettings
    {
        /// <summary>The margin round the plan, in pixels.</summary>
        public int Edgeoffset { get; set; } = 10;
        public ColourBar ColourBar { get; } = new ColourBar();
        public Contours Contours { get; } = new Contours();
    }
}
