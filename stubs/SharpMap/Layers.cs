// Stand-in for the map control: named layers over a data provider, and the map's layer collection.
using System.Collections.ObjectModel;
using System.Drawing.Drawing2D;
using System.Drawing.Text;
using SharpMap.Data.Providers;

namespace SharpMap.Layers
{
    public abstract class Layer
    {
        protected Layer(string name) { LayerName = name; }
        public string LayerName { get; set; }
        public IProvider DataSource { get; set; }
    }

    public class VectorLayer : Layer
    {
        public VectorLayer(string name) : base(name) { }
        public Styles.VectorStyle Style { get; set; } = new Styles.VectorStyle();
    }

    public class LabelLayer : Layer
    {
        public LabelLayer(string name) : base(name) { }
        public string LabelColumn { get; set; }
        public Styles.LabelStyle Style { get; set; } = new Styles.LabelStyle();
        public TextRenderingHint TextRenderingHint { get; set; }
        public SmoothingMode SmoothingMode { get; set; }
        /// <summary>
        /// This stub's MapBox uses MaxVisible as the most labels to draw. In SharpMap it is the
        /// largest map zoom at which the layer is still drawn.
        /// </summary>
        public double MaxVisible { get; set; } = double.MaxValue;
        public Rendering.LabelCollisionDetection.LabelFilterMethod LabelFilter { get; set; }
    }

    public class LayerCollection : Collection<Layer>
    {
        public Layer this[string name]
        {
            get
            {
                foreach (Layer l in this) if (l.LayerName == name) return l;
                return null;
            }
        }
    }
}
