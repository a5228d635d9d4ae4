// Stand-in for the map control: the drawing styles of vector and label layers.
using System.Drawing;

namespace SharpMap.Styles
{
    public class VectorStyle
    {
        public Brush Fill { get; set; } = Brushes.LightGray;
        public Pen Outline { get; set; } = Pens.Black;
        public bool EnableOutline { get; set; }
        public Brush PointColor { get; set; } = Brushes.Red;
        public float PointSize { get; set; } = 6;
    }

    public class LabelStyle
    {
        public enum HorizontalAlignmentEnum { Left, Center, Right }
        public enum VerticalAlignmentEnum { Bottom, Middle, Top }

        public Color ForeColor { get; set; } = Color.Black;
        public Font Font { get; set; } = SystemFonts.DefaultFont;
        /// <summary>
        /// Alignment, CollisionDetection and CollisionBuffer are only stored; this stub's MapBox
        /// draws each label at its point plus Offset.
        /// </summary>
        public HorizontalAlignmentEnum HorizontalAlignment { get; set; }
        public VerticalAlignmentEnum VerticalAlignment { get; set; }
        public PointF Offset { get; set; }
        public bool CollisionDetection { get; set; }
        public SizeF CollisionBuffer { get; set; }
    }
}
