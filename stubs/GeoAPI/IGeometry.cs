// Stand-in for the geometry interfaces: a geometry with its reference id and bounding box.
namespace GeoAPI.Geometries
{
    public interface IGeometry
    {
        int SRID { get; set; }
        Envelope EnvelopeInternal { get; }
    }
}
