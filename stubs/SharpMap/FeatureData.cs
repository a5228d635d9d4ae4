// Stand-in for the map control: a data table whose rows carry a geometry.
using System;
using System.Data;
using GeoAPI.Geometries;

namespace SharpMap.Data
{
    public class FeatureDataTable : DataTable
    {
        public FeatureDataTable() { }
        public FeatureDataTable(string name) : base(name) { }

        public new FeatureDataRow NewRow() { return (FeatureDataRow)base.NewRow(); }

        /// <summary>
        /// An index at or past Count gives null in this stub, whereas SharpMap's table indexes Rows
        /// directly and throws.
        /// </summary>
        public FeatureDataRow this[int index] { get { return index < Rows.Count ? (FeatureDataRow)Rows[index] : null; } }

        protected override DataRow NewRowFromBuilder(DataRowBuilder builder) { return new FeatureDataRow(builder); }
        protected override Type GetRowType() { return typeof(FeatureDataRow); }
        protected override DataTable CreateInstance() { return new FeatureDataTable(); }
    }

    public class FeatureDataRow : DataRow
    {
        internal FeatureDataRow(DataRowBuilder builder) : base(builder) { }
        public IGeometry Geometry { get; set; }
    }
}
