// Stand-in for the ProEssentials scientific graph: a chart of x/y series. The mouse wheel zooms its x range in
// or out (with Shift it scrolls the range) and raises the matching event.
using System;
using System.Windows.Forms;

namespace Gigasoft.ProEssentials
{
    public class Pesgo : PeChart
    {
        public event EventHandler PeZoomIn;
        public event EventHandler PeZoomOut;
        public event EventHandler PeHorzScroll;

        public Props.PlotProps<Enums.SGraphPlottingMethod> PePlot { get; } = new Props.PlotProps<Enums.SGraphPlottingMethod>();

        protected override void OnMouseWheel(MouseEventArgs e)
        {
            base.OnMouseWheel(e);
            var zoom = PeGrid.Zoom;
            double span = zoom.MaxX - zoom.MinX;
            if ((ModifierKeys & Keys.Shift) != 0)
            {
                double step = Math.Sign(e.Delta) * span / 10;
                zoom.MinX += step;
                zoom.MaxX += step;
                PeHorzScroll?.Invoke(this, EventArgs.Empty);
            }
            else if (e.Delta > 0)
            {
                zoom.MinX += span / 4;
                zoom.MaxX -= span / 4;
                PeZoomIn?.Invoke(this, EventArgs.Empty);
            }
            else
            {
                zoom.MinX -= span / 2;
                zoom.MaxX += span / 2;
                PeZoomOut?.Invoke(this, EventArgs.Empty);
            }
            Invalidate();
        }
    }
}
