// Stand-in for the maker's controls library (EDSL.Controls): TasDrawZones.ZonePlan, draws a zone's plan plainly: result grid cells coloured by value, cells on a contour level outlined, walls, windows and labels.
using System;
using System.Collections;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace EDSL.Controls.TasDrawZones
{
    public class ZonePlan : Control
    {
        public ZonePlan()
        {
            SetStyle(ControlStyles.OptimizedDoubleBuffer | ControlStyles.AllPaintingInWmPaint | ControlStyles.ResizeRedraw, true);
            BackColor = Color.White;
        }

        public ZoneData Zone_data { get; } = new ZoneData();
        public DisplaySettings DisplaySettings { get; } = new DisplaySettings();

        /// <summary>The result grid drawn; Nothing draws the plan only.</summary>
        public ZoneResultDisplays? CurrentDisplay { get; private set; }

        public void DisplayResults(ZoneResultDisplays display)
        {
            CurrentDisplay = display;
            Invalidate();
        }

        /// <summary>The plan drawn on a new bitmap of the given size.</summary>
        public Bitmap DrawToImageFile(int width, int height)
        {
            var bmp = new Bitmap(width, height);
            using (var g = Graphics.FromImage(bmp)) Draw(g, new Rectangle(0, 0, width, height));
            return bmp;
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            Draw(e.Graphics, ClientRectangle);
        }

        private void Draw(Graphics g, Rectangle area)
        {
            g.FillRectangle(Brushes.White, area);
            var lines = Zone_data.Zone_Walls.Concat(Zone_data.Zone_Windows.Select(w => w.Line)).ToList();
            LightResult[,] grid = null;
            if (CurrentDisplay.HasValue) Zone_data.LightResults.TryGetValue(CurrentDisplay.Value, out grid);
            var cells = grid == null ? new LightResult[0] : grid.Cast<LightResult>().Where(c => c != null).ToArray();
            float minX = float.MaxValue, minY = float.MaxValue, maxX = float.MinValue, maxY = float.MinValue;
            foreach (var l in lines)
            {
                minX = Math.Min(minX, Math.Min(l.X0, l.X1)); maxX = Math.Max(maxX, Math.Max(l.X0, l.X1));
                minY = Math.Min(minY, Math.Min(l.Y0, l.Y1)); maxY = Math.Max(maxY, Math.Max(l.Y0, l.Y1));
            }
            foreach (var c in cells)
            {
                minX = Math.Min(minX, c.X - c.GridSize / 2); maxX = Math.Max(maxX, c.X + c.GridSize / 2);
                minY = Math.Min(minY, c.Y - c.GridSize / 2); maxY = Math.Max(maxY, c.Y + c.GridSize / 2);
            }
            if (minX > maxX) return;
            int edge = DisplaySettings.Edgeoffset;
            float scale = Math.Min((area.Width - 2 * edge) / Math.Max(1e-6f, maxX - minX), (area.Height - 2 * edge) / Math.Max(1e-6f, maxY - minY));
            Func<float, float> px = x => area.X + edge + (x - minX) * scale;
            Func<float, float> py = y => area.Bottom - edge - (y - minY) * scale;

            if (cells.Length > 0)
            {
                var bar = DisplaySettings.ColourBar;
                float lo = bar.IsStatic ? bar.Minimum : cells.Min(c => c.V), hi = bar.IsStatic ? bar.Maximum : cells.Max(c => c.V);
                var contours = DisplaySettings.Contours;
                foreach (var c in cells)
                {
                    var r = new RectangleF(px(c.X - c.GridSize / 2), py(c.Y + c.GridSize / 2), c.GridSize * scale, c.GridSize * scale);
                    using (var b = new SolidBrush(bar.ColourOf(c.V, lo, hi))) g.FillRectangle(b, r);
                    if (contours.ContourMode == ContourPlotMode.DefinedLevels)
                        foreach (var level in contours.ContourLevels)
                            if (OnLevel(grid, c, level.Value))
                                using (var p = new Pen(level.Colour, contours.ContourThickness)) g.DrawRectangle(p, r.X, r.Y, r.Width, r.Height);
                }
            }
            using (var wall = new Pen(Color.Black, 2))
                foreach (var l in Zone_data.Zone_Walls) g.DrawLine(wall, px(l.X0), py(l.Y0), px(l.X1), py(l.Y1));
            using (var win = new Pen(Color.DeepSkyBlue, 4))
                foreach (var w in Zone_data.Zone_Windows) g.DrawLine(win, px(w.Line.X0), py(w.Line.Y0), px(w.Line.X1), py(w.Line.Y1));
            if (Zone_data.Labels != null)
                foreach (var label in Zone_data.Labels)
                {
                    float x = Convert.ToSingle(Prop(label, "X")), y = Convert.ToSingle(Prop(label, "Y"));
                    g.DrawString(Convert.ToString(Prop(label, "Label")), SystemFonts.DefaultFont, Brushes.Black, px(x), py(y));
                }
        }

        /// <summary>True when the level lies between the cell's value and a neighbour's.</summary>
        private static bool OnLevel(LightResult[,] grid, LightResult c, float level)
        {
            for (int i = 0; i < grid.GetLength(0); i++)
                for (int j = 0; j < grid.GetLength(1); j++)
                    if (grid[i, j] == c)
                    {
                        foreach (var d in new[] { (1, 0), (-1, 0), (0, 1), (0, -1) })
                        {
                            int a = i + d.Item1, b = j + d.Item2;
                            if (a < 0 || b < 0 || a >= grid.GetLength(0) || b >= grid.GetLength(1) || grid[a, b] == null) { if (c.V >= level) return true; continue; }
                            if ((c.V >= level) != (grid[a, b].V >= level)) return true;
                        }
                        return false;
                    }
            return false;
        }

        private static object Prop(object o, string name)
        {
            return o.GetType().GetProperty(name)?.GetValue(o, null) ?? o.GetType().GetField(name)?.GetValue(o) ?? 0;
        }
    }
}
