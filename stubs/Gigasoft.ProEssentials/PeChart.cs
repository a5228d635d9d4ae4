// Stand-in for the ProEssentials chart controls: the common chart control, holding its series and painting
// them plainly as lines and points over value-scaled axes, with the title and subset labels.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using Gigasoft.ProEssentials.Props;

namespace Gigasoft.ProEssentials
{
    public abstract class PeChart : Control
    {
        private static readonly Color[] Palette = { Color.SteelBlue, Color.Firebrick, Color.ForestGreen, Color.DarkOrange, Color.Purple, Color.Teal, Color.Goldenrod, Color.Gray };

        protected PeChart()
        {
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw | ControlStyles.UserPaint, true);
            PeFunction = new Methods.FunctionMethods(this);
            PeSpecial.HObject = Api.Register(this);
        }

        public DataProps PeData { get; } = new DataProps();
        public StringProps PeString { get; } = new StringProps();
        public GridProps PeGrid { get; } = new GridProps();
        public ColorProps PeColor { get; } = new ColorProps();
        public ConfigureProps PeConfigure { get; } = new ConfigureProps();
        public FontProps PeFont { get; } = new FontProps();
        public LegendProps PeLegend { get; } = new LegendProps();
        public TableProps PeTable { get; } = new TableProps();
        public SpecialProps PeSpecial { get; } = new SpecialProps();
        public UserInterfaceProps PeUserInterface { get; } = new UserInterfaceProps();
        public Methods.FunctionMethods PeFunction { get; private set; }

        /// <summary>The x of a point: the Xii data, else the X data, else its index.</summary>
        internal double XOf(int s, int p)
        {
            if (PeData.UsingXDataii && PeData.Xii.Has(s, p)) return PeData.Xii[s, p];
            if (PeData.Xii.Has(s, p)) return PeData.Xii[s, p];
            if (PeData.X.Has(s, p)) return PeData.X[s, p];
            return p;
        }

        internal bool Shown(int s)
        {
            return PeData.SubsetsToShow.Count == 0 || PeData.SubsetsToShow[s] != 0;
        }

        /// <summary>
        /// Every shown subset is drawn as small squares joined by straight lines, whatever
        /// PePlot.Method, the legend, table, grid or font settings say; ProEssentials draws by
        /// those settings.
        /// </summary>
        protected override void OnPaint(PaintEventArgs e)
        {
            Graphics g = e.Graphics;
            g.Clear(PeColor.Desk.IsEmpty ? BackColor : PeColor.Desk);
            using (Font font = new Font(FontFamily.GenericSansSerif, 8f))
            {
                // Only MainTitle is drawn; the subtitle and axis labels held in PeString never
                // appear, unlike in ProEssentials.
                g.DrawString(PeString.MainTitle ?? "", font, Brushes.Black, 4, 2);
                Rectangle plot = new Rectangle(40, 20, Math.Max(10, Width - 50), Math.Max(10, Height - 50));
                g.DrawRectangle(Pens.Black, plot);

                double minX = double.MaxValue, maxX = double.MinValue, minY = double.MaxValue, maxY = double.MinValue;
                for (int s = 0; s < PeData.Subsets; s++)
                    for (int p = 0; p < PeData.Points; p++)
                    {
                        double y = PeData.Y[s, p];
                        if (!Shown(s) || !PeData.Y.Has(s, p) || y == PeData.NullDataValue) continue;
                        double x = XOf(s, p);
                        minX = Math.Min(minX, x); maxX = Math.Max(maxX, x);
                        minY = Math.Min(minY, y); maxY = Math.Max(maxY, y);
                    }
                // Only MinMax fixes the y range here; Min or Max alone is ignored, where
                // ProEssentials fixes just that end.
                if (PeGrid.Configure.ManualScaleControlY == Enums.ManualScaleControl.MinMax)
                {
                    minY = PeGrid.Configure.ManualMinY;
                    maxY = PeGrid.Configure.ManualMaxY;
                }
                if (minX > maxX) return;
                if (maxX == minX) maxX = minX + 1;
                if (maxY == minY) maxY = minY + 1;
                g.DrawString(maxY.ToString("G4"), font, Brushes.Black, 0, plot.Top);
                g.DrawString(minY.ToString("G4"), font, Brushes.Black, 0, plot.Bottom - 10);

                for (int s = 0; s < PeData.Subsets; s++)
                {
                    if (!Shown(s)) continue;
                    Color c = PeColor.SubsetColors[s];
                    if (c.IsEmpty) c = Palette[s % Palette.Length];
                    List<PointF> run = new List<PointF>();
                    using (Pen pen = new Pen(c))
                    using (Brush brush = new SolidBrush(c))
                    {
                        for (int p = 0; p <= PeData.Points; p++)
                        {
                            bool isNull = p == PeData.Points || !PeData.Y.Has(s, p) || PeData.Y[s, p] == PeData.NullDataValue;
                            if (!isNull)
                            {
                                float px = (float)(plot.Left + (XOf(s, p) - minX) / (maxX - minX) * plot.Width);
                                float py = (float)(plot.Bottom - (PeData.Y[s, p] - minY) / (maxY - minY) * plot.Height);
                                run.Add(new PointF(px, py));
                                g.FillRectangle(brush, px - 1.5f, py - 1.5f, 3, 3);
                                continue;
                            }
                            if (run.Count > 1) g.DrawLines(pen, run.ToArray());
                            run.Clear();
                        }
                        g.DrawString(PeString.SubsetLabels[s] ?? "", font, brush, plot.Left + 4 + 90 * s, plot.Bottom + 14);
                    }
                }
            }
        }
    }
}
