// Stand-in for the geometry interfaces: makes points.
namespace GeoAPI.Geometries
{
    public interface IGeometryFactory
    {
        IPoint CreatePoint(Coordinate coordinate);
    }
}
