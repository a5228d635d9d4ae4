namespace DOE_INP_Converter.Classes
{
    /// <summary>
    /// Construction from the input file; only the Layers type can report a thickness.
    /// </summary>
    public class clsINPConstruction
    {
        public string Name { get; set; }
        public float Absorptance { get; set; }
        public bool HasBeenSetUp { get; set; }                          // Has been set up based on construction type (is set up AFTER glass materials and layers are established)
        public bool IsExposedOrGround { get; set; }                     // used for setting up UValue; construction is exposed or is in ground
        public int LayersIndex { get; set; }                            // Index to layer or glass construction (if construction type is layers)
        public string LayersName { get; set; }                          // Layer construction name
        public modEnums.ConstructionType ConsType { get; set; }
        public float UValue { get; set; }                               // OPAQUE ONLY

        public clsINPConstruction()
        {
            // Default outside absorptance of 0.7 is used unless the input file sets another value.
            Absorptance = 0.7f;
            ConsType = modEnums.ConstructionType.Unspecified;           // First set to unspecified
        }

        public float ThicknessM(clsProjectManager PM)
        {
            switch (ConsType)
            {
                case modEnums.ConstructionType.Layers:
                    {
                        // LayersIndex must point into PM.INP.Layers; it is only read for layered
                        // constructions.
                        return PM.INP.Layers[LayersIndex].TotalThicknessM(PM);
                    }
                default:
                    {
                        // Every non-layered type reports zero thickness.
                        return 0.0f;
                    }
            }
        }
    }
}
