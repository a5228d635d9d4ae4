// Stand-in for the geometry interfaces: the service that hands out the point factory.
using GeoAPI.Geometries;

namespace GeoAPI
{
    public class GeometryServiceProvider
    {
        /// <summary>
        /// Preset here; GeoAPI throws when no services implementation is assigned or found.
        /// </summary>
        public static GeometryServiceProvider Instance { get; set; } = new GeometryServiceProvider();

        public IGeometryFactory CreateGeometryFactory() { return new PointFactory(); }

        private sealed class PointFactory : IGeometryFactory
        {
            public IPoint CreatePoint(Coordinate coordinate) { return new Point(coordinate.X, coordinate.Y); }
        }

        private sealed class Point : IPoint
        {
            public Point(double x, double y) { X = x; Y = y; }
            public double X { get; private set; }
            public double Y { get; private set; }
            public int SRID { get; set; }
            public Envelope EnvelopeInternal { get { return new Envelope(X, X, Y, Y); } }
        }
    }
}
