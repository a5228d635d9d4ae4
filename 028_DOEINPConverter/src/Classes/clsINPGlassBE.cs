using System;

namespace DOE_INP_Converter.Classes
{
    /// <summary>
    /// Glazed element linked to a glass type and, optionally, a feature shade.
    /// </summary>
    public class clsINPGlassBE
    {
        public string Name { get; set; }
        /// <summary>
        /// -1 means no feature shade, the same convention as clsINPBuildingElement.
        /// </summary>
        public int FSIndex { get; set; } = -1;                                                          // Index into feature shades list
        public int GTIndex { get; set; }                                                                // Index into GlassType list of name
        public string GTName { get; set; }
        public TBD.BuildingElementType BEType { get; set; }
    }
}
