// Stand-in for the maker's controls library (EDSL.Controls): TasDrawZones.ColourBar, the colour scale of a zone plan.
using System;
using System.Drawing;

namespace EDSL.Controls.TasDrawZones
{
    public class ColourBar
    {
        private Color[] stops = { Color.Blue, Color.Red };

        public bool IsVisible { get; set; } = true;

        /// <summary>True when the range is fixed by SetModeStatic; else it follows the values shown.</summary>
        public bool IsStatic { get; private set; }
        public float Minimum { get; private set; }
        public float Maximum { get; private set; }

        public void SetColourMap(ColourMaps map)
        {
            stops = map == ColourMaps.BlackYellowRed ? new[] { Color.Black, Color.Yellow, Color.Red } : new[] { Color.Blue, Color.Red };
        }

        /// <summary>A map from its columns: rows 0..2 are red, green and blue (0-255), row 3 (when given) alpha.</summary>
        public void SetCustomColourMap(int[,] map)
        {
            int n = map.GetLength(1);
            stops = new Color[n];
            for (int i = 0; i < n; i++)
            {
                int r = map[0, i], g = map.GetLength(0) > 1 ? map[1, i] : 0, b = map.GetLength(0) > 2 ? map[2, i] : 0;
                int a = map.GetLength(0) > 3 ? map[3, i] : 255;
                stops[i] = Color.FromArgb(Clamp(a), Clamp(r), Clamp(g), Clamp(b));
            }
        }

        public void SetModeStatic(float minimum, float maximum)
        {
            IsStatic = true;
            Minimum = minimum;
            Maximum = maximum;
        }

        /// <summary>The colour of <paramref name="value"/> within [min, max].</summary>
        public Color ColourOf(float value, float min, float max)
        {
            if (stops.Length == 1) return stops[0];
            float t = max > min ? (value - min) / (max - min) : 0f;
            t = Math.Max(0f, Math.Min(1f, t)) * (stops.Length - 1);
            int i = Math.Min(stops.Length - 2, (int)t);
            float f = t - i;
            Color a = stops[i], b = stops[i + 1];
            return Color.FromArgb((int)(a.A + (b.A - a.A) * f), (int)(a.R + (b.R - a.R) * f), (int)(a.G + (b.G - a.G) * f), (int)(a.B + (b.B - a.B) * f));
        }

        private static int Clamp(int v) { return Math.Max(0, Math.Min(255, v)); }
    }
}
