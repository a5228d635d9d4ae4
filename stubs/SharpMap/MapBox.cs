// Stand-in for the map control's box: paints the map's point layers and labels plainly, pans by dragging, and
// answers a query click with the nearest point of the topmost layer that has one.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using GeoAPI.Geometries;
using SharpMap.Data;
using SharpMap.Layers;

namespace SharpMap.Forms
{
    public class MapBox : Control
    {
        public enum Tools { None, Pan, ZoomIn, ZoomOut, Query, QueryPoint }
        public enum MapQueryType { LayerByIndex, TopMostLayer, AllLayers }

        public delegate void MapQueryHandler(FeatureDataTable data);
        public event MapQueryHandler MapQueried;

        private Point? dragFrom;

        public MapBox()
        {
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw | ControlStyles.UserPaint, true);
        }

        public Map Map { get; set; } = new Map();
        public Tools ActiveTool { get; set; }
        public MapQueryType MapQueryMode { get; set; }
        public double FineZoomFactor { get; set; }
        public float QueryGrowFactor { get; set; } = 5;
        public int QueryLayerIndex { get; set; }
        public Color SelectionBackColor { get; set; }
        public Color SelectionForeColor { get; set; }
        public bool ShowProgressUpdate { get; set; }
        public double WheelZoomMagnitude { get; set; }
        public bool ZoomToPointer { get; set; }
        public bool TakeFocusOnHover { get; set; }

        private PointF ToScreen(double x, double y)
        {
            // Zoom spans the box's shorter side here. In SharpMap it is the map width in world
            // units, so a wide box shows more of the map here.
            double scale = Math.Min(Width, Height) / Math.Max(Map.Zoom, 1e-9);
            return new PointF((float)(Width / 2.0 + (x - Map.Center.X) * scale), (float)(Height / 2.0 - (y - Map.Center.Y) * scale));
        }

        private static IEnumerable<KeyValuePair<IPoint, FeatureDataRow>> Points(Layer layer)
        {
            if (layer.DataSource == null) yield break;
            foreach (KeyValuePair<IGeometry, FeatureDataRow> f in layer.DataSource.Features)
            {
                IPoint p = f.Key as IPoint;
                if (p != null) yield return new KeyValuePair<IPoint, FeatureDataRow>(p, f.Value);
            }
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            Graphics g = e.Graphics;
            g.Clear(BackColor);
            foreach (Layer layer in Map.Layers)
            {
                VectorLayer v = layer as VectorLayer;
                if (v != null)
                {
                    Envelope ext = v.DataSource == null ? null : v.DataSource.GetExtents();
                    // A shapefile appears only as the grey box of its header extent, since this
                    // stub's ShapeFile yields no features.
                    if (v.DataSource is Data.Providers.ShapeFile && ext != null && !ext.IsNull)
                    {
                        PointF a = ToScreen(ext.MinX, ext.MaxY), b = ToScreen(ext.MaxX, ext.MinY);
                        g.DrawRectangle(Pens.Gray, a.X, a.Y, b.X - a.X, b.Y - a.Y);
                    }
                    foreach (KeyValuePair<IPoint, FeatureDataRow> p in Points(v))
                    {
                        PointF s = ToScreen(p.Key.X, p.Key.Y);
                        g.FillEllipse(v.Style.PointColor, s.X - v.Style.PointSize / 2, s.Y - v.Style.PointSize / 2, v.Style.PointSize, v.Style.PointSize);
                    }
                }
                LabelLayer l = layer as LabelLayer;
                if (l != null)
                {
                    List<Rendering.BaseLabel> labels = new List<Rendering.BaseLabel>();
                    foreach (KeyValuePair<IPoint, FeatureDataRow> p in Points(l))
                        if (p.Value != null && labels.Count < l.MaxVisible)
                            labels.Add(new Rendering.BaseLabel { Text = Convert.ToString(p.Value[l.LabelColumn]), Location = ToScreen(p.Key.X, p.Key.Y) + new SizeF(l.Style.Offset) });
                    if (l.LabelFilter != null) l.LabelFilter(labels);
                    using (Brush b = new SolidBrush(l.Style.ForeColor))
                        foreach (Rendering.BaseLabel lb in labels)
                            if (lb.Show) g.DrawString(lb.Text, l.Style.Font, b, lb.Location);
                }
            }
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);
            // ZoomIn, ZoomOut and the mouse wheel do nothing here; SharpMap's box zooms with them.
            if (ActiveTool == Tools.Pan) dragFrom = e.Location;
            if (ActiveTool == Tools.QueryPoint || ActiveTool == Tools.Query) Query(e.Location);
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            base.OnMouseUp(e);
            if (dragFrom == null) return;
            double scale = Math.Min(Width, Height) / Math.Max(Map.Zoom, 1e-9);
            Map.Center = new Coordinate(Map.Center.X - (e.X - dragFrom.Value.X) / scale, Map.Center.Y + (e.Y - dragFrom.Value.Y) / scale);
            dragFrom = null;
            Invalidate();
        }

        /// <summary>Raises MapQueried with the point nearest the click (within QueryGrowFactor pixels) in the topmost layer holding one.</summary>
        public void Query(Point at)
        {
            for (int i = Map.Layers.Count - 1; i >= 0; i--)
            {
                Layer layer = Map.Layers[i];
                if (layer is LabelLayer) continue;
                // AllLayers acts like TopMostLayer here: the first layer with a hit ends the
                // search.
                if (MapQueryMode == MapQueryType.LayerByIndex && i != QueryLayerIndex) continue;
                IPoint best = null;
                double bestD = QueryGrowFactor * QueryGrowFactor;
                foreach (KeyValuePair<IPoint, FeatureDataRow> p in Points(layer))
                {
                    PointF s = ToScreen(p.Key.X, p.Key.Y);
                    double d = (s.X - at.X) * (s.X - at.X) + (s.Y - at.Y) * (s.Y - at.Y);
                    if (d <= bestD) { bestD = d; best = p.Key; }
                }
                if (best == null) continue;
                // The table gets one row holding only the geometry, with no attribute columns.
                // SharpMap passes the features found together with their data.
                FeatureDataTable table = new FeatureDataTable(layer.LayerName);
                FeatureDataRow row = table.NewRow();
                row.Geometry = best;
                table.Rows.Add(row);
                MapQueried?.Invoke(table);
                return;
            }
        }
    }
}
