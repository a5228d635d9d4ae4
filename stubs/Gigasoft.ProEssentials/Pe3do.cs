// Stand-in for the ProEssentials 3D chart: holds x/y/z data, paints its y over x plainly, and raises its view events
// when the viewing height or rotation is set.
using System;

namespace Gigasoft.ProEssentials
{
    public class Pe3do : PeChart
    {
        public delegate void VertScrollEventHandler(object sender, EventArgs e);
        public delegate void HorzScrollEventHandler(object sender, EventArgs e);

        public event VertScrollEventHandler PeVertScroll;
        public event HorzScrollEventHandler PeHorzScroll;

        public Pe3do()
        {
            PePlot = new Props.PlotProps<Enums.ThreeDGraphPlottingMethod>();
        }

        public Props.PlotProps<Enums.ThreeDGraphPlottingMethod> PePlot { get; private set; }

        /// <summary>A mouse drag turns the view: vertical drags change the height, horizontal ones the rotation.</summary>
        protected override void OnMouseMove(System.Windows.Forms.MouseEventArgs e)
        {
            base.OnMouseMove(e);
            if (e.Button != System.Windows.Forms.MouseButtons.Left) return;
            PePlot.ViewingHeight = Math.Max(0, Math.Min(100, e.Y * 100 / Math.Max(1, Height)));
            PeVertScroll?.Invoke(this, EventArgs.Empty);
            PePlot.DegreeOfRotation = e.X * 360 / Math.Max(1, Width);
            PeHorzScroll?.Invoke(this, EventArgs.Empty);
        }
    }
}
