// Stand-in for the maker's controls library (EDSL.Controls): TasDrawZones.DataConversions, turns result point lists into the grids a zone plan draws.
using System;
using System.Collections.Generic;
using System.Linq;

namespace EDSL.Controls.TasDrawZones
{
    public static class DataConversions
    {
        /// <summary>Rows of a jagged array as a rectangular array (rows padded with default values).</summary>
        public static T[,] To2DArray<T>(T[][] rows)
        {
            int n = rows.Length, m = rows.Length == 0 ? 0 : rows.Max(r => r == null ? 0 : r.Length);
            var a = new T[n, m];
            for (int i = 0; i < n; i++)
                for (int j = 0; rows[i] != null && j < rows[i].Length; j++) a[i, j] = rows[i][j];
            return a;
        }

        /// <summary>Points given as rows (row 0: x, row 1: y, row <paramref name="valueRow"/>: value),
        /// placed on a grid by their distinct x and y; cells without a point are Nothing.</summary>
        public static LightResult[,] CoordinatesToArray(double[,] rows, int valueRow)
        {
            int count = rows.GetLength(1);
            var xs = new SortedSet<double>();
            var ys = new SortedSet<double>();
            for (int k = 0; k < count; k++) { xs.Add(rows[0, k]); ys.Add(rows[1, k]); }
            var xi = xs.Select((v, i) => new { v, i }).ToDictionary(p => p.v, p => p.i);
            var yi = ys.Select((v, i) => new { v, i }).ToDictionary(p => p.v, p => p.i);
            float grid = (float)Math.Min(Spacing(xs), Spacing(ys));
            if (float.IsInfinity(grid)) grid = 1f;
            var result = new LightResult[xs.Count, ys.Count];
            for (int k = 0; k < count; k++)
                result[xi[rows[0, k]], yi[rows[1, k]]] = new LightResult((float)rows[0, k], (float)rows[1, k], (float)rows[valueRow, k], grid);
            return result;
        }

        private static double Spacing(SortedSet<double> values)
        {
            double best = double.PositiveInfinity, prev = double.NaN;
            foreach (var v in values)
            {
                if (!double.IsNaN(prev) && v - prev > 1e-9) best = Math.Min(best, v - prev);
                prev = v;
            }
            return best;
        }
    }
}
