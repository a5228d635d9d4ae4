namespace DOE_INP_Converter.Classes
{
    public class clsINPMaterial
    {
        public string Description { get; set; }
        public string Name { get; set; }
        /// <summary>
        /// Properties is only the default; a material can set its own type.
        /// </summary>
        public modEnums.MaterialType MType { get; set; } = modEnums.MaterialType.Properties;              // default but in practice does not get written to .inp

        //  Solo Materials will likely use their own scalar value for M type
        //  regardless of default setting
        public float Conductivity { get; set; }
        public float Density { get; set; }
        public float Resistance { get; set; }
        public float SpecificHeat { get; set; }
        public float Thickness { get; set; }
    }
}
