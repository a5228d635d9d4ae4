namespace DOE_INP_Converter.Classes
{
    /// <summary>
    /// Floor placement; FloorHeight is an absolute Z level, so spaces on it are located from this
    /// value.
    /// </summary>
    public class clsINPFloor
    {
        public string Name { get; set; }
        public float Azimuth { get; set; }
        public float FloorHeight { get; set; }                                          // This is the absolute elevation of the floor — reflecting it's Z value in the DOE surface descriptor
        public int Multiplier { get; set; }                                             // Multiplier # always 1
        /// <summary>
        /// Only used when UsePolygon is true; otherwise XValue, YValue and ZValue give the
        /// reference point.
        /// </summary>
        public int PolygonIndex { get; set; }                                           // Index into list of Polygon data of name 
        public string PolygonName { get; set; }
        public float SpaceHeight { get; set; }                                          // include to facilitate Z height descriptor in file output, if necessary
        public bool UsePolygon { get; set; }                                            // use a polygon or specify XYZ values (true = polygon)  # always true
        public float XValue { get; set; }                                               // space reference coordinates (used when no polygon)
        public float YValue { get; set; }
        public float ZValue { get; set; }
    }
}
