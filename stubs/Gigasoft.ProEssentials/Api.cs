// Stand-in for the ProEssentials low-level calls: appends a value per subset to a chart's X (3658) or Y (3276) data.
using System.Collections.Generic;

namespace Gigasoft.ProEssentials
{
    public static class Api
    {
        private static readonly Dictionary<int, PeChart> charts = new Dictionary<int, PeChart>();
        private static int next;

        internal static int Register(PeChart chart)
        {
            lock (charts)
            {
                charts[++next] = chart;
                return next;
            }
        }

        /// <summary>Appends <paramref name="count"/> point(s): values hold one entry per subset (per point appended).</summary>
        public static int PEvsetW(int hObject, int property, float[] values, int count)
        {
            PeChart chart;
            lock (charts) if (!charts.TryGetValue(hObject, out chart)) return 0;
            int subsets = chart.PeData.Subsets;
            if (subsets <= 0 || values == null) return 0;
            for (int k = 0; k < count; k++)
            {
                int p = property == 3276 ? Next(chart.PeData.Y, subsets) : Next(chart.PeData.X, subsets);
                for (int s = 0; s < subsets && k * subsets + s < values.Length; s++)
                {
                    if (property == 3276) chart.PeData.Y[s, p] = values[k * subsets + s];
                    else if (property == 3658) chart.PeData.X[s, p] = values[k * subsets + s];
                }
                if (p + 1 > chart.PeData.Points) chart.PeData.Points = p + 1;
            }
            return 1;
        }

        private static int Next(Props.PeArray<float> data, int subsets)
        {
            int p = 0;
            while (data.Has(0, p)) p++;
            return p;
        }
    }
}
