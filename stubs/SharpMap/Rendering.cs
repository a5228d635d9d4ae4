// Stand-in for the map control: labels, their collision filter and the map decorations.
using System.Collections.Generic;
using System.Drawing;

namespace SharpMap.Rendering
{
    public class BaseLabel
    {
        public string Text { get; set; }
        public PointF Location { get; set; }
        public bool Show { get; set; } = true;
    }

    public static class LabelCollisionDetection
    {
        public delegate void LabelFilterMethod(List<BaseLabel> labels);

        /// <summary>Hides a label whose text box overlaps one already kept.</summary>
        public static void ThoroughCollisionDetection(List<BaseLabel> labels)
        {
            List<RectangleF> kept = new List<RectangleF>();
            foreach (BaseLabel l in labels)
            {
                // The box size is a fixed guess of 6 pixels per character by 12 high, not measured
                // with the label's font as in SharpMap.
                RectangleF box = new RectangleF(l.Location, new SizeF(6 * (l.Text ?? "").Length, 12));
                l.Show = !kept.Exists(k => k.IntersectsWith(box));
                if (l.Show) kept.Add(box);
            }
        }
    }
}

namespace SharpMap.Rendering.Decoration
{
    public enum MapDecorationAnchor { LeftTop, CenterTop, RightTop, LeftCenter, Center, RightCenter, LeftBottom, CenterBottom, RightBottom }

    public interface IMapDecoration { }

    public class Disclaimer : IMapDecoration
    {
        public string Text { get; set; }
        public Color BorderColor { get; set; }
        public MapDecorationAnchor Anchor { get; set; }
    }
}
