// Stand-in for the geometry interfaces: a point geometry.
namespace GeoAPI.Geometries
{
    public interface IPoint : IGeometry
    {
        double X { get; }
        double Y { get; }
    }
}
