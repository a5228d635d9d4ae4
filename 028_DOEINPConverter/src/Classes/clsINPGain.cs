/*
 * Holds per-area gain values for infiltration, lighting, occupants and sensible and latent
 * equipment, each with an index into the project's shared GainProfiles list. The profile accessors
 * look up that list through the stored project manager on every call. An index must therefore be
 * valid when the accessor is called, not only when it was set.
 */
namespace DOE_INP_Converter.Classes
{
    public class clsINPGain
    {
        // Gains are expressed in W/m2
        public float InfACH { get; set; }                                    // referenced by building parameters for annual simulations
        public int ProfileIndex_Inf { get; set; }

        public float LightsWPA { get; set; }
        public int ProfileIndex_Lights { get; set; }

        public float OccSensWPA { get; set; }
        public float OccLatWPA { get; set; }
        public int ProfileIndex_Occ { get; set; }

        public float EqSensWPA { get; set; }
        public int ProfileIndex_EqSens { get; set; }

        public float EqLatWPA { get; set; }
        public int ProfileIndex_EqLat { get; set; }
        public float MetabolicRate { get; set; } // W/Person

        private clsProjectManager PM { get; set; }

        /// <summary>
        /// Keeps the project manager, which every profile accessor uses to read PM.INP, so it must
        /// not be null.
        /// </summary>
        public clsINPGain(clsProjectManager pm)
        {
            PM = pm;
        }

        public clsINPYearlyProfile InfProfile()
        {
            return PM.INP.GainProfiles[ProfileIndex_Inf];
        }
        public clsINPYearlyProfile LightsProfile()
        {
            return PM.INP.GainProfiles[ProfileIndex_Lights];
        }
        public clsINPYearlyProfile OccProfile()
        {
            return PM.INP.GainProfiles[ProfileIndex_Occ];
        }
        public clsINPYearlyProfile EquipSensibleProfile()
        {
            return PM.INP.GainProfiles[ProfileIndex_EqSens];
        }
        public clsINPYearlyProfile EquipLatentProfile()
        {
            return PM.INP.GainProfiles[ProfileIndex_EqLat];
        }
    }
}
