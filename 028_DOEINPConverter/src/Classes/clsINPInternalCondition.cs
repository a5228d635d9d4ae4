namespace DOE_INP_Converter.Classes
{
    /// <summary>
    /// Links one internal gain set to its heating and cooling thermostat profiles by index.
    /// </summary>
    public class clsINPInternalCondition
    {
        public string Name { get; set; }
        public int IGainsIndex { get; set; }                                                            // All gains with indexes into schedules
        public int CProfIndex { get; set; }                                                             // Index to cooling thermosat profile (lookup in ProblemDescription.device[n].cooling.profile_n
        public int HProfIndex { get; set; }                                                             // Index to heating thermosat profile (lookup in ProblemDescription.device[n].heating.profile_n

        private clsProjectManager PM { get; set; }

        public clsINPInternalCondition(clsProjectManager pm)
        {
            PM = pm;
        }

        /// <summary>
        /// CProf and HProf index into ThermostatProfiles, not GainProfiles; IGain indexes into
        /// InternalGains.
        /// </summary>
        public clsINPYearlyProfile CProf()
        {
            return PM.INP.ThermostatProfiles[CProfIndex];
        }
        public clsINPYearlyProfile HProf()
        {
            return PM.INP.ThermostatProfiles[HProfIndex];
        }
        public clsINPGain IGain()
        {
            return PM.INP.InternalGains[IGainsIndex];
        }
    }
}
