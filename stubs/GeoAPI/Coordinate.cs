// Stand-in for the geometry interfaces: an x/y coordinate (x is longitude, y latitude on the map).
namespace GeoAPI.Geometries
{
    public class Coordinate
    {
        public Coordinate() { }
        public Coordinate(double x, double y) { X = x; Y = y; }
        public double X { get; set; }
        public double Y { get; set; }
    }
}
