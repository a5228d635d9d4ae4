// Stand-in for the map control: the map's layers, decorations and view (centre and zoom, the width shown in map units).
using System.Collections.Generic;
using GeoAPI.Geometries;
using SharpMap.Layers;

namespace SharpMap
{
    public class Map
    {
        public LayerCollection Layers { get; } = new LayerCollection();
        public List<Rendering.Decoration.IMapDecoration> Decorations { get; } = new List<Rendering.Decoration.IMapDecoration>();
        public Coordinate Center { get; set; } = new Coordinate(0, 0);
        public double Zoom { get; set; } = 360;
        public double MaximumZoom { get; set; } = double.MaxValue;
        public bool EnforceMaximumExtents { get; set; }
        public Envelope MaximumExtents { get; set; }

        /// <summary>The area in view, as tall as wide.</summary>
        public Envelope Envelope
        {
            get { return new Envelope(Center.X - Zoom / 2, Center.X + Zoom / 2, Center.Y - Zoom / 2, Center.Y + Zoom / 2); }
        }

        public Envelope GetExtents()
        {
            Envelope e = new Envelope();
            foreach (Layer l in Layers) if (l.DataSource != null) e.ExpandToInclude(l.DataSource.GetExtents());
            return e;
        }

        public void ZoomToExtents()
        {
            Envelope e = GetExtents();
            if (e.IsNull) return;
            Center = new Coordinate((e.MinX + e.MaxX) / 2, (e.MinY + e.MaxY) / 2);
            Zoom = System.Math.Max(e.Width, e.Height) > 0 ? System.Math.Max(e.Width, e.Height) : 1;
        }
    }
}
