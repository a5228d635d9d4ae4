// Stand-in for the map control: data providers (geometries given in a list or a table; a shapefile read for its extent).
using System;
using System.Collections.Generic;
using System.IO;
using GeoAPI.Geometries;
using SharpMap.Data;

namespace SharpMap.Data.Providers
{
    public interface IProvider
    {
        Envelope GetExtents();
        IEnumerable<KeyValuePair<IGeometry, FeatureDataRow>> Features { get; }
    }

    public class GeometryFeatureProvider : IProvider
    {
        private readonly List<KeyValuePair<IGeometry, FeatureDataRow>> features = new List<KeyValuePair<IGeometry, FeatureDataRow>>();

        public GeometryFeatureProvider(IEnumerable<IGeometry> geometries)
        {
            // Each geometry is paired with a null row, whereas SharpMap's provider builds a table
            // row for each. Label layers over such a provider therefore draw nothing here.
            foreach (IGeometry g in geometries) features.Add(new KeyValuePair<IGeometry, FeatureDataRow>(g, null));
        }

        public GeometryFeatureProvider(FeatureDataTable table)
        {
            foreach (FeatureDataRow r in table.Rows) features.Add(new KeyValuePair<IGeometry, FeatureDataRow>(r.Geometry, r));
        }

        public IEnumerable<KeyValuePair<IGeometry, FeatureDataRow>> Features { get { return features; } }

        public Envelope GetExtents()
        {
            Envelope e = new Envelope();
            foreach (KeyValuePair<IGeometry, FeatureDataRow> f in features) if (f.Key != null) e.ExpandToInclude(f.Key.EnvelopeInternal);
            return e;
        }
    }

    /// <summary>A shapefile: only the bounding box of its header is read (the map is drawn plainly).</summary>
    public class ShapeFile : IProvider
    {
        public ShapeFile(string filename, bool fileBasedIndex)
        {
            Filename = filename;
        }

        public string Filename { get; private set; }

        /// <summary>
        /// Yields no features, so nothing of the file is drawn or queried; SharpMap's ShapeFile
        /// reads its shapes.
        /// </summary>
        public IEnumerable<KeyValuePair<IGeometry, FeatureDataRow>> Features { get { return new KeyValuePair<IGeometry, FeatureDataRow>[0]; } }

        public Envelope GetExtents()
        {
            if (!File.Exists(Filename)) return new Envelope();
            using (BinaryReader r = new BinaryReader(File.OpenRead(Filename)))
            {
                if (r.BaseStream.Length < 68) return new Envelope();
                r.BaseStream.Seek(36, SeekOrigin.Begin);
                double minX = r.ReadDouble(), minY = r.ReadDouble(), maxX = r.ReadDouble(), maxY = r.ReadDouble();
                return new Envelope(minX, maxX, minY, maxY);
            }
        }
    }
}
