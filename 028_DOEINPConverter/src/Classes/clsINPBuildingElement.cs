using System;
using System.Linq;

namespace DOE_INP_Converter.Classes
{
    /// <summary>
    /// Element definitions taken from the input file, kept with their construction and shade
    /// references.
    /// </summary>
    public class clsINPBuildingElement
    {
        // holds building element from .inp to include compositions,
        // exposure, etc. which does not otherwise get transferred to our
        // data model
        public string Name { get; set; }
        public int ConstructionIndex { get; set; }                          // Index into Construction list of name
        public string ConstructionName { get; set; }                            // Assigned Construction
        public int FeatureShadeIndex { get; set; } = -1;                    // Index into feature shades list (or -1 if no FS)
        public float InsideSolAbs { get; set; }                                 // N/A for windows
        public float OutsideEmiss { get; set; }                                 // N/A for windows

        public TBD.BuildingElementType BEType { get; set; }

        /// <summary>
        /// True only for the four ground-contact element types; every other type is treated as not
        /// in the ground.
        /// </summary>
        public bool isGround()
        {
            switch (BEType)
            {
                case TBD.BuildingElementType.UNDERGROUNDWALL:
                case TBD.BuildingElementType.UNDERGROUNDSLAB:
                case TBD.BuildingElementType.UNDERGROUNDCEILING:
                case TBD.BuildingElementType.SLABONGRADE:
                    {
                        return true;
                    }

                default:
                    {
                        return false;
                    }
            }
        }

        public float ThicknessM(clsProjectManager PM)
        {
            // -789 marks an element with no construction, so it counts as zero thickness instead
            // of indexing into Constructions.
            if (ConstructionIndex == -789)
                return 0f;

            return PM.INP.Constructions[ConstructionIndex].ThicknessM(PM);
        }

        public bool HasFeatureShade()
        {
            // -1 is the "no feature shade" value that FeatureShadeIndex starts with.
            return !(FeatureShadeIndex == -1);
        }
    }
}
