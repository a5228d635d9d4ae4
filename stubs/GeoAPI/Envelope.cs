// Stand-in for the geometry interfaces: a bounding box.
using System;

namespace GeoAPI.Geometries
{
    public class Envelope
    {
        public Envelope() { IsNull = true; }
        public Envelope(double x1, double x2, double y1, double y2)
        {
            MinX = Math.Min(x1, x2); MaxX = Math.Max(x1, x2); MinY = Math.Min(y1, y2); MaxY = Math.Max(y1, y2);
        }

        public bool IsNull { get; private set; }
        public double MinX { get; private set; }
        public double MaxX { get; private set; }
        public double MinY { get; private set; }
        public double MaxY { get; private set; }
        public double Width { get { return MaxX - MinX; } }
        public double Height { get { return MaxY - MinY; } }

        public void ExpandToInclude(Envelope other)
        {
            // A null other is ignored here; the NetTopologySuite Envelope reads other.IsNull first
            // and so throws on null.
            if (other == null || other.IsNull) return;
            if (IsNull) { MinX = other.MinX; MaxX = other.MaxX; MinY = other.MinY; MaxY = other.MaxY; IsNull = false; return; }
            MinX = Math.Min(MinX, other.MinX); MaxX = Math.Max(MaxX, other.MaxX);
            MinY = Math.Min(MinY, other.MinY); MaxY = Math.Max(MaxY, other.MaxY);
        }
    }
}
