/*
 * Stores the depths and offsets of an overhang and of left and right fins for a shaded surface.
 * ShadeType starts Unspecified and all sizes start at zero until set.
 */
namespace DOE_INP_Converter.Classes
{
    public class clsINPFeatureShade
    {
        public float LeftFinDepth { get; set; }
        public float LeftFinOffest { get; set; }
        public float OverhangDepth { get; set; }
        public float OverhangOffset { get; set; }
        public float RightFinDepth { get; set; }
        public float RightFinOffset { get; set; }
        public modEnums.FeatureShadeType ShadeType { get; set; }
        public float SurfaceHeight { get; set; }
        public float SurfaceWidth { get; set; }

        public clsINPFeatureShade()
        {
            ShadeType = modEnums.FeatureShadeType.Unspecified;
        }
    }
}
