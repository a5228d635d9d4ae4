using System;
using System.Collections.Generic;
using System.Linq;

using DOE_INP_Converter.Classes;


namespace DOE_INP_Converter
{
    static class modInternalConditions
    {
        /// <summary>
        /// The master manager function in controlling the efforts from this module
        /// </summary>
        /// <param name="PM"></param>
        public static void ProcessICInputData(clsProjectManager PM)
        {
            int stages = 15;
            float increment = 30 / stages;
            float progress = 70f;

            SpacesConvertActDescrsToIndices(PM);
            progress += increment;
            modMisc.ProgSetProgress(progress, true);

            WSchedDSchedNamesToIndices(PM);
            progress += increment;
            modMisc.ProgSetProgress(progress, true);

            ASchedWSchedNamesToIndices(PM);
            progress += increment;
            modMisc.ProgSetProgress(progress, true);

            ASchedEndMDsToYDs(PM);
            progress += increment;
            modMisc.ProgSetProgress(progress, true);

            ActivityASchedNamesToIndices(PM);
            progress += increment;
            modMisc.ProgSetProgress(progress, true);

            ZonesINPSpaceNamesToIndices(PM);
            progress += increment;
            modMisc.ProgSetProgress(progress, true);

            ZonesINPSchedNamesToIndices(PM);
            progress += increment;
            modMisc.ProgSetProgress(progress, true);

            ZoneTypesTempSchedules(PM);
            progress += increment;
            modMisc.ProgSetProgress(progress, true);

            ZonesINPInfoFromTypes(PM);
            progress += increment;
            modMisc.ProgSetProgress(progress, true);

            ActivityPowerInfFromSpaces(PM);
            progress += increment;
            modMisc.ProgSetProgress(progress, true);

            ResolveUncalculatedGains(PM);
            progress += increment;
            modMisc.ProgSetProgress(progress, true);

            AnnSchedsYearlyVals(PM);
            progress += increment;
            modMisc.ProgSetProgress(progress, true);

            ResolveThermostatProfiles(PM);
            progress += increment;
            modMisc.ProgSetProgress(progress, true);

            ResolveInternalGains(PM);
            progress += increment;
            modMisc.ProgSetProgress(progress, true);

            ResolveInternalConditions(PM);
            progress += increment;
            modMisc.ProgSetProgress(progress, true);
        }
        /// <summary>
        /// In INPUTS, zone types' heating and cooling schedules were no dealt with (because they caused errors) as all schedules 
        /// in the INPUTS worksheet are SCHEDULE:COMPACT in EnergyPlus. We can convert the possibly non-temperature schedules
        /// that are referenced in the zone types here... It is heavy-handed to do this (and not been done for all other possibly
        /// effected objects) but the processing within EnergyPlus for setting up the schedules is the same for converting from IP to SI
        /// as it is from INPOUT to whatever the equivalent should be in EnergyPlus. Moving on...
        /// </summary>
        /// <param name="PM"></param>
        public static void ZoneTypesTempSchedules(clsProjectManager PM)
        {
            // Imperial input only: day-schedule values referenced by zone heating and cooling
            // schedules are treated as temperatures and passed through ConvertTemp once each.
            if (PM.INP.UseMetric) return; // INPUT schedules are in metric for INPUT:METRIC, so no conversion required

            int k, sched;

            // Must run after ASchedWSchedNamesToIndices and WSchedDSchedNamesToIndices, because it
            // walks WeekSchedIndex and DaySchedIndex rather than names.
            int n = PM.INP.ZoneTypes.Count;
            for (int i = 0; i < n; i++)
            {
                clsINPZoneType zt = PM.INP.ZoneTypes[i];
                // An unknown heating schedule name ends the program inside ASchedIndexFromName, so
                // sched is always a valid index here.
                sched = ASchedIndexFromName(PM, zt.HeatSchedName);
                clsINPAnnualSchedule AS = PM.INP.AnnualSchedules[sched];
                // The type is set to Temperature before its values are converted, so a schedule
                // shared by several zone types, or used for both heating and cooling, is converted
                // only once.
                if (AS.ASType != modEnums.ScheduleType.Temperature)
                {
                    // convert the annual schedule
                    AS.ASType = modEnums.ScheduleType.Temperature;
                    for (int j = 0; j < AS.WeekSchedName.Count; j++)
                    {
                        // convert the week schedule
                        clsINPWeekSchedule WS = PM.INP.WeekSchedules[AS.WeekSchedIndex[j]];
                        if (WS.WSType != modEnums.ScheduleType.Temperature)
                        {
                            WS.WSType = modEnums.ScheduleType.Temperature;
                            // Ten day-schedule slots per week schedule, matching the fixed
                            // ten-entry DaySchedIndex filled in WSchedDSchedNamesToIndices.
                            for (k = 0; k < 10; k++)
                            {
                                // check the day schedules
                                clsINPDaySchedule DS = PM.INP.DaySchedules[WS.DaySchedIndex[k]];
                                // Day schedules shared between week schedules are guarded by their
                                // own type flag, so values are never converted twice.
                                if (DS.DSType != modEnums.ScheduleType.Temperature)
                                {
                                    // convert the day schedule
                                    DS.DSType = modEnums.ScheduleType.Temperature;
                                    for (int h = 0; h < 24; h++)
                                    {
                                        // Converts all 24 hourly values in place; every later
                                        // reader of this day schedule sees the converted numbers.
                                        DS.Values[h] = modMisc.ConvertTemp(DS.Values[h], false);
                                    }
                                }
                            }
                        }
                    }
                }

                // now the cooling schedule
                sched = ASchedIndexFromName(PM, zt.CoolSchedName);
                // The cooling side repeats the heating conversion; a schedule already converted
                // through the heating path is skipped because its type is now Temperature.
                AS = PM.INP.AnnualSchedules[sched];
                if (AS.ASType != modEnums.ScheduleType.Temperature)
                {
                    // convert the annual schedule
                    AS.ASType = modEnums.ScheduleType.Temperature;
                    for (int j = 0; j < AS.WeekSchedName.Count; j++)
                    {
                        // convert the week schedule
                        clsINPWeekSchedule WS = PM.INP.WeekSchedules[AS.WeekSchedIndex[j]];
                        if (WS.WSType != modEnums.ScheduleType.Temperature)
                        {
                            WS.WSType = modEnums.ScheduleType.Temperature;
                            for (k = 0; k < 10; k++)
                            {
                                // check the day schedules
                                clsINPDaySchedule DS = PM.INP.DaySchedules[WS.DaySchedIndex[k]];
                                if (DS.DSType != modEnums.ScheduleType.Temperature)
                                {
                                    // convert the day schedule
                                    DS.DSType = modEnums.ScheduleType.Temperature;
                                    for (int h = 0; h < 24; h++)
                                    {
                                        DS.Values[h] = modMisc.ConvertTemp(DS.Values[h], false);
                                    }
                                }
                            }
                        }
                    }
                }

            }
        }
        /// <summary>
        /// Internal Conditions (ICs) are a unique INPUT set of derived data that does not feed directly to any INPUT classes
        /// Internal Conditions are essentially the room data (activity ; infiltration ; thermostat settings ; occupancy ; lights ; other equipment)
        /// The object mixes several profiles to generate the internal environment for some zones/rooms/volumes
        /// </summary>
        /// <param name="PM"></param>
        public static void ResolveInternalConditions(clsProjectManager PM)
        {
            // Each space gets an internal condition keyed only by its cooling profile, heating
            // profile and gains indices, so this must run after ResolveThermostatProfiles and
            // ResolveInternalGains have set those indices.
            int n, m;
            m = PM.INP.Spaces.Count;
            for (int s = 0; s < m; s++)
            {
                clsINPSpace space = PM.INP.Spaces[s];

                // A candidate is built for every space but is added to PM.INP.ICs only when no
                // existing entry has the same three indices.
                clsINPInternalCondition myIC = new clsINPInternalCondition(PM);
                // The first space that creates an IC gives it its name; later matching spaces
                // share it without renaming it.
                myIC.Name = space.Name;
                myIC.CProfIndex = space.ThermostatIndexUL;
                myIC.HProfIndex = space.ThermostatIndexLL;
                myIC.IGainsIndex = space.GainsIndex;

                n = PM.INP.ICs.Count;
                bool space_already_catered_for = false;
                for (int j = 0; j < n; j++)
                {
                    clsINPInternalCondition TestIC = PM.INP.ICs[j];
                    if (InternalConditionsMatch(myIC, TestIC))
                    {
                        space_already_catered_for = true;
                        // The space records the index of the first matching IC, so spaces with
                        // equal conditions share one ICs entry.
                        space.ICIndex = j;
                        break;
                    }
                }

                if (!space_already_catered_for)
                {
                    // The count is taken before Add, so it equals the index of the new element.
                    space.ICIndex = PM.INP.ICs.Count;
                    PM.INP.ICs.Add(myIC);
                }
            }

            // ICs used by two or more spaces are renamed to a numbered activity label, starting at
            // 1 in list order; ICs used by a single space keep that space's name.
            int actNum = 1;
            n = PM.INP.ICs.Count;
            for (int i = 0; i < n; i++)
            {
                if (ICHasMoreThanOneZone(PM, i))
                {
                    PM.INP.ICs[i].Name = modMisc.FmtStr(Properties.Strings.FMT_Activity, Convert.ToString(actNum));
                    actNum++;
                }
            }
        }
        /// <summary>
        /// Check that the IC has more than one zone, otherwise it is a waste of time making it into the E+ file as an IC
        /// </summary>
        /// <param name="PM"></param>
        /// <param name="ICIndex"></param>
        /// <returns></returns>
        public static bool ICHasMoreThanOneZone(clsProjectManager PM, int ICIndex)
        {
            // Stops at the second space found, so the cost depends on where the second match sits
            // rather than on the total number of matches.
            int nZones = PM.INP.Spaces.Count;
            int sameConditionsCount = 0;
            for (int i = 0; i < nZones; i++)
            {
                if (PM.INP.Spaces[i].ICIndex == ICIndex)
                {
                    sameConditionsCount++;
                    if (sameConditionsCount > 1)
                    {
                        return true;
                    }
                }
            }
            return false;
        }
        /// <summary>
        /// Essentially copying the extracted internal gains from the base activity into the zone, and reusing gains that
        /// are already existing in the list within the INPClass
        /// </summary>
        /// <param name="PM"></param>
        public static void ResolveInternalGains(clsProjectManager PM)
        {
            // Requires ActivityIndex to be resolved for every space, and the activity's equipment
            // and light lists to be final, before the per-space gains are built.
            int m = PM.INP.Spaces.Count;
            for (int i = 0; i < m; i++)
            {
                clsINPSpace space = PM.INP.Spaces[i];
                clsINPActivity act = PM.INP.Activities[space.ActivityIndex];
                clsINPGain myGain = new clsINPGain(PM);
                // Each space builds its own gain object, because lighting given in kW is divided
                // by that space's area inside CopyGainsFromActivity.
                CopyGainsFromActivity(PM, ref myGain, act, space);

                int n = PM.INP.InternalGains.Count;
                bool space_already_catered_for = false;
                for (int j = 0; j < n; j++)
                {
                    clsINPGain TestGain = PM.INP.InternalGains[j];
                    // GainsMatch compares profile indices, so two gains can match only if their
                    // profiles were already deduplicated into the same GainProfiles entries.
                    if (GainsMatch(myGain, TestGain))
                    {
                        space_already_catered_for = true;
                        space.GainsIndex = j;
                        break;
                    }
                }

                if (!space_already_catered_for)
                {
                    // The index is read before Add, so it points at the newly appended gain.
                    space.GainsIndex = PM.INP.InternalGains.Count;
                    PM.INP.InternalGains.Add(myGain);
                }
            }
        }

        /// <summary>
        /// The activity has been converted along the way (and available in the INP.GUID.Activities) but this holds individual profiles
        /// for each aspect of the internal gains: lights ; equipment ; people (sens and latent) and another two latent gains for infiltration (not well managed in E+)
        /// </summary>
        /// <param name="PM"></param>
        /// <param name="myGain"></param>
        /// <param name="myAct"></param>
        public static void CopyGainsFromActivity(clsProjectManager PM, ref clsINPGain myGain, clsINPActivity myAct, clsINPSpace mySpace)
        {
            // InfACH starts as the activity value and is scaled by the schedule peak below,
            // leaving the stored profile normalised to that peak.
            myGain.InfACH = myAct.InfACH;
            clsINPYearlyProfile YP;
            // No infiltration schedule gives an all-zero profile; InfACH is still kept, so the
            // constant rate sits in the gain while the profile is zero.
            if (myAct.InfSchedIndex == -1)
            {
                YP = new clsINPYearlyProfile();
                YP.Zero();
            }
            else
            {
                // The profile is scaled by its maximum so its values run from 0 to 1 and the
                // magnitude moves into InfACH. For example, ACH 0.5 with a schedule peak of 0.8
                // gives InfACH 0.4 and a profile whose peak is 1.
                YP = ProfileFromSched(PM.INP.AnnualSchedules[myAct.InfSchedIndex]);
                float maxMyGain = YP.MaxValue();
                myGain.InfACH *= maxMyGain;
                YP.Normalise(maxMyGain);
            }

            // Every profile kind shares the single GainProfiles list, so infiltration, lights,
            // occupancy and equipment profiles with the same shape reuse one entry.
            int nGP = PM.INP.GainProfiles.Count;
            bool infProfileMatch = false;
            for (int i = 0; i < nGP; i++)
            {
                if (YearlyProfilesMatch(PM.INP.GainProfiles[i], YP))
                {
                    infProfileMatch = true;
                    myGain.ProfileIndex_Inf = i;
                    break;
                }
            }
            if (!infProfileMatch)
            {
                myGain.ProfileIndex_Inf = PM.INP.GainProfiles.Count;
                PM.INP.GainProfiles.Add(YP);
            }


            // Hours are indexed 1 to 8760, matching YearlyValues in the annual schedules; index 0
            // is never read or written here.
            YP = new clsINPYearlyProfile();
            YP.Zero();
            for (int i = 1; i <= 8760; i++)
            {
                // start with lighting
                // if using [KW/m2] then LightKW is set to -1 and all the LightWattsPerArea will have a single value that needs
                // summing to get the overall watts/area
                // if using KW installed, then LightKW will be some real number, and LightWattsPerArea will have a single value set
                // to the sum of all the watts installed, ignoring the LightSchedName (they will be the same as Other Equipment is metric)
                for (int j = 0; j < myAct.LightSchedName.Count; j++)
                {
                    float wpa = 0f;

                    // -1 is the marker for lighting given per area. Otherwise LightKW is total kW
                    // for the space, turned into W/m2. For example, 2 kW over 100 m2 gives 20
                    // W/m2.
                    if (myAct.LightKW != -1.0f)
                    {
                        // then the number of lights (as a sum of all light sched names (only 1) 
                        wpa = myAct.LightKW * 1000.0f / mySpace.Area;
                    }
                    else
                    {
                        // it has been entered in a metric form into INP GUID LightWattsPerArea Class
                        wpa = myAct.LightWattsPerArea[j];
                    }

                    // A schedule index of -1 means no schedule, so the full wpa is added every
                    // hour.
                    if (myAct.LightSchedIndex[j] == -1)
                    {
                        // no schedule, so the value is constant at 1.0 always
                        YP.YearlyValues[i] += wpa;
                    }
                    else
                    {
                        YP.YearlyValues[i] += wpa * PM.INP.AnnualSchedules[myAct.LightSchedIndex[j]].YearlyValues[i];
                    }
                }
                // SingleValue is cleared as soon as one hour differs from the hour before it. This
                // relies on Zero() leaving SingleValue true, since nothing else resets it.
                if (YP.SingleValue)
                {
                    if (i > 1)
                    {
                        if (YP.YearlyValues[i] != YP.YearlyValues[i - 1])
                        {
                            // they differ
                            YP.SingleValue = false;
                        }
                    }
                }
            }
            // The peak summed lighting density becomes LightsWPA, and the profile is stored
            // normalised to it, so the gain value times the profile gives back the hourly W/m2.
            float maxGainsSummed = YP.MaxValue();
            myGain.LightsWPA = maxGainsSummed;
            YP.Normalise(maxGainsSummed);

            nGP = PM.INP.GainProfiles.Count;
            bool lightsMatch = false;
            for (int i = 0; i < nGP; i++)
            {
                if (YearlyProfilesMatch(PM.INP.GainProfiles[i], YP))
                {
                    lightsMatch = true;
                    myGain.ProfileIndex_Lights = i;
                    break;
                }
            }
            if (!lightsMatch)
            {
                myGain.ProfileIndex_Lights = PM.INP.GainProfiles.Count;
                PM.INP.GainProfiles.Add(YP);
            }
            
            // People gains per area are per-person watts divided by area per person; an AreaPP of
            // 0 gives zero rather than dividing by zero. For example, 75 W per person at 10 m2
            // each gives 7.5 W/m2.
            myGain.OccSensWPA = (myAct.AreaPP == 0.0f) ? 0.0f : myAct.OccSensPP / myAct.AreaPP;
            myGain.OccLatWPA =  (myAct.AreaPP == 0.0f) ? 0.0f : myAct.OccLatPP / myAct.AreaPP;
            // MetabolicRate is the per-person total of sensible and latent gain, not scaled by
            // area or by the schedule.
            myGain.MetabolicRate = myAct.OccSensPP + myAct.OccLatPP;
            
            // With no schedule, or no occupant gain at all, a zero profile is used, which lets
            // every space without occupancy share one GainProfiles entry.
            if (myAct.OccSchedIndex == -1 || (myGain.OccSensWPA == 0.0f && myGain.OccLatWPA == 0.0f))
            {
                YP = new clsINPYearlyProfile();
                YP.Zero();
            }
            else
            {
                YP = ProfileFromSched(PM.INP.AnnualSchedules[myAct.OccSchedIndex]);
                float maxVal = YP.MaxValue();
                // Both sensible and latent densities take the same schedule peak, because they
                // share one occupancy profile.
                myGain.OccSensWPA *= maxVal;
                myGain.OccLatWPA  *= maxVal;
                YP.Normalise(maxVal);
            }

            nGP = PM.INP.GainProfiles.Count;
            bool occMatch = false;
            for (int i = 0; i < nGP; i++)
            {
                if (YearlyProfilesMatch(PM.INP.GainProfiles[i], YP))
                {
                    occMatch= true;
                    myGain.ProfileIndex_Occ = i;
                    break;
                }
            }
            if (!occMatch)
            {
                myGain.ProfileIndex_Occ = PM.INP.GainProfiles.Count;
                PM.INP.GainProfiles.Add(YP);
            }
            
            clsINPYearlyProfile sensProf, latProf;
            sensProf = new clsINPYearlyProfile(); sensProf.Zero();
            latProf = new clsINPYearlyProfile(); latProf.Zero();

            for (int i = 1; i <= 8760; i++)
            {
                // Each equipment line adds its per-area power times its schedule times its
                // sensible or latent fraction. For example, 10 W/m2 at schedule 0.5 with fractions
                // 0.8 and 0.2 adds 4 to sensible and 1 to latent.
                for (int j = 0; j < myAct.EquipSchedName.Count; j++)
                {
                    if (myAct.EquipSchedIndex[j] == -1)
                    {
                        // no schedule, so the value is constant at 1.0 always
                        sensProf.YearlyValues[i] += myAct.EquipWattsPerArea[j] * myAct.EquipSensible[j];
                        latProf.YearlyValues[i] += myAct.EquipWattsPerArea[j] * myAct.EquipLatent[j];
                    }
                    else
                    {
                        sensProf.YearlyValues[i] += myAct.EquipWattsPerArea[j] * PM.INP.AnnualSchedules[myAct.EquipSchedIndex[j]].YearlyValues[i]
                                                                                * myAct.EquipSensible[j];
                        latProf.YearlyValues[i] += myAct.EquipWattsPerArea[j] * PM.INP.AnnualSchedules[myAct.EquipSchedIndex[j]].YearlyValues[i]
                                                                                * myAct.EquipLatent[j];
                    }
                }
                if (sensProf.SingleValue)
                {
                    if (i > 1)
                    {
                        if (sensProf.YearlyValues[i] != sensProf.YearlyValues[i - 1])
                        {
                            // they differ
                            sensProf.SingleValue = false;
                        }
                    }
                }
                if (latProf.SingleValue)
                {
                    if (i > 1)
                    {
                        if (latProf.YearlyValues[i] != latProf.YearlyValues[i - 1])
                        {
                            // they differ
                            latProf.SingleValue = false;
                        }
                    }
                }
            }
            // Sensible and latent equipment are normalised separately, each to its own peak, so
            // they may end up with different profiles.
            maxGainsSummed = sensProf.MaxValue();
            myGain.EqSensWPA = maxGainsSummed;
            sensProf.Normalise(maxGainsSummed);

            maxGainsSummed = latProf.MaxValue();
            myGain.EqLatWPA = maxGainsSummed;
            latProf.Normalise(maxGainsSummed);

            // The sensible profile is added to GainProfiles before the latent search, so a latent
            // profile with the same shape matches it.
            nGP = PM.INP.GainProfiles.Count;
            bool sensMatch = false;
            for (int i = 0; i < nGP; i++)
            {
                if (YearlyProfilesMatch(PM.INP.GainProfiles[i], sensProf))
                {
                    sensMatch = true;
                    myGain.ProfileIndex_EqSens = i;
                    break;
                }
            }
            if (!sensMatch)
            {
                myGain.ProfileIndex_EqSens = PM.INP.GainProfiles.Count;
                PM.INP.GainProfiles.Add(sensProf);
            }

            nGP = PM.INP.GainProfiles.Count;
            bool latMatch = false;
            for (int i = 0; i < nGP; i++)
            {
                if (YearlyProfilesMatch(PM.INP.GainProfiles[i], latProf))
                {
                    latMatch = true;
                    myGain.ProfileIndex_EqLat = i;
                    break;
                }
            }
            if (!latMatch)
            {
                myGain.ProfileIndex_EqLat = PM.INP.GainProfiles.Count;
                PM.INP.GainProfiles.Add(latProf);
            }
        }
        /// <summary>
        /// Used to extract the yearly schedule into a yearly profile class. This is done for two reasons: if all the values in the
        /// annual schedule are the same (e.g. all 8760 are 17.0), then the whole lot need not be represented; and because its a
        /// simple copy and paste to avoid name conflicts that may exist for example between cooling and infiltration schedules
        /// </summary>
        /// <param name="myAS"></param>
        /// <returns></returns>
        public static clsINPYearlyProfile ProfileFromSched(clsINPAnnualSchedule myAS)
        {
            // The profile is a copy, so normalising it later leaves the annual schedule's
            // YearlyValues unchanged.
            clsINPYearlyProfile YP = new clsINPYearlyProfile();
            YP.SingleValue = myAS.AllValuesIdentical;
            // Value holds hour 1; when SingleValue is true this stands for the whole year.
            YP.Value = myAS.YearlyValues[1];
            for (int i = 1; i <= 8760; i++)
            {
                YP.YearlyValues[i] = myAS.YearlyValues[i];
            }
            return YP;
        }
        /// <summary>
        /// Test function to see if the yearly profiles are the same between the values of two decimal places. This is a very
        /// expensive test as historically up to 17 profiles were extracted when testing new gains objects.
        /// </summary>
        /// <param name="YP1"></param>
        /// <param name="YP2"></param>
        /// <returns></returns>
        public static bool YearlyProfilesMatch(clsINPYearlyProfile YP1, clsINPYearlyProfile YP2)
        {
            // Profiles with different SingleValue flags never match, even if their hourly values
            // are equal.
            if (YP1.SingleValue != YP2.SingleValue) return false;

            if (YP1.SingleValue)
            {
                // Single-valued profiles are compared exactly on Value, while hourly profiles are
                // compared within two decimal places.
                if (YP1.Value != YP2.Value) return false;
            }
            else
            {
                // In the worst case this is 8760 comparisons for every existing profile, which is
                // why callers stop at the first match.
                for (int i = 1; i <= 8760; i++)
                {
                    if (!modMisc.Within2DP(YP1.YearlyValues[i], YP2.YearlyValues[i])) return false;
                }
            }
            return true;
        }
        /// <summary>
        /// Compares two clsINPInternalConditions objects to see if they are the same: pretty straight forward implementation
        /// </summary>
        /// <param name="IC1"></param>
        /// <param name="IC2"></param>
        /// <returns></returns>
        public static bool InternalConditionsMatch(clsINPInternalCondition IC1, clsINPInternalCondition IC2)
        {
            if (IC1.CProfIndex != IC2.CProfIndex) return false;
            if (IC1.HProfIndex != IC2.HProfIndex) return false;
            if (IC1.IGainsIndex != IC2.IGainsIndex) return false;

            return true;
        }
        /// <summary>
        /// Compares two clsINPGain objects to see if they are the same: for performance this does not test every yearly profile (see YearlyProfilesMatch())
        /// but makes sure the resedual efficiencies are met and the intger indices are equal
        /// </summary>
        /// <param name="Gain1"></param>
        /// <param name="Gain2"></param>
        /// <returns></returns>
        public static bool GainsMatch(clsINPGain Gain1, clsINPGain Gain2)
        {
            // Tolerance passed to IsWithin for the per-area gain densities. Infiltration and
            // metabolic rate use the two-decimal test instead.
            float resedualEfficiency = 0.05f;
            // Profile indices are compared as plain integers, so this is only valid once every
            // profile has been deduplicated into GainProfiles.
            if (Gain1.ProfileIndex_Inf != Gain2.ProfileIndex_Inf) return false ;
            if (Gain1.ProfileIndex_Lights != Gain2.ProfileIndex_Lights) return false;
            if (Gain1.ProfileIndex_Occ != Gain2.ProfileIndex_Occ) return false;
            if (Gain1.ProfileIndex_EqSens != Gain2.ProfileIndex_EqSens) return false;
            if (Gain1.ProfileIndex_EqLat != Gain2.ProfileIndex_EqLat) return false;

            if (!modMisc.Within2DP(Gain1.InfACH, Gain2.InfACH)) return false;
            if (!modMisc.IsWithin(resedualEfficiency, Gain1.LightsWPA, Gain2.LightsWPA)) return false;
            if (!modMisc.IsWithin(resedualEfficiency, Gain1.OccSensWPA, Gain2.OccSensWPA)) return false;
            if (!modMisc.IsWithin(resedualEfficiency, Gain1.OccLatWPA, Gain2.OccLatWPA)) return false;
            if (!modMisc.IsWithin(resedualEfficiency, Gain1.EqSensWPA, Gain2.EqSensWPA)) return false;
            if (!modMisc.IsWithin(resedualEfficiency, Gain1.EqLatWPA, Gain2.EqLatWPA)) return false;
            if (!modMisc.Within2DP(Gain1.MetabolicRate, Gain2.MetabolicRate)) return false;

            return true;
        }
        /// <summary>
        /// Thermostat profiles are copied over again into individual yearly profile classes if all the values are the same; and if not,
        /// we must collect new empty profiles; or add to profiles if they already exist in PM.INP.ThermostatProfiles
        /// </summary>
        /// <param name="PM"></param>
        public static void ResolveThermostatProfiles(clsProjectManager PM)
        {
            // Needs ZoneINPIndex set on every space (ZonesINPSpaceNamesToIndices) and the annual
            // schedule YearlyValues filled (AnnSchedsYearlyVals).
            int m = PM.INP.Spaces.Count;
            for (int i = 0; i < m; i++)
            {
                clsINPSpace space = PM.INP.Spaces[i];
                clsINPZoneINP zone = PM.INP.ZonesINP[space.ZoneINPIndex];
                clsINPAnnualSchedule HeatSchedule;
                clsINPAnnualSchedule CoolSchedule;

                // With no heating schedule, a constant-year schedule at the zone's HeatT is built
                // and marked identical, so it compares as a single value.
                if (zone.HeatSchedIndex == -1)
                {
                    HeatSchedule = new clsINPAnnualSchedule();
                    for (int j = 1; j <= 8760; j++)
                    {
                        HeatSchedule.YearlyValues[j] = zone.HeatT;
                    }
                    HeatSchedule.AllValuesIdentical = true;
                }
                else
                {
                    // Uses the shared annual schedule directly. Only copies are made from it
                    // below, so it is never modified here.
                    HeatSchedule = PM.INP.AnnualSchedules[zone.HeatSchedIndex];
                }
                if (zone.CoolSchedIndex == -1)
                {
                    CoolSchedule = new clsINPAnnualSchedule();
                    for (int j = 1; j <= 8760; j++)
                    {
                        CoolSchedule.YearlyValues[j] = zone.CoolT;
                    }
                    CoolSchedule.AllValuesIdentical = true;
                }
                else
                {
                    CoolSchedule = PM.INP.AnnualSchedules[zone.CoolSchedIndex];
                }

                clsINPYearlyProfile HProf = new clsINPYearlyProfile();
                clsINPYearlyProfile CProf = new clsINPYearlyProfile();
                HProf.SingleValue = HeatSchedule.AllValuesIdentical;
                HProf.Value = HeatSchedule.YearlyValues[1];
                for (int j = 1; j <= 8760; j++)
                {
                    HProf.YearlyValues[j] = HeatSchedule.YearlyValues[j];
                }
                CProf.SingleValue = CoolSchedule.AllValuesIdentical;
                CProf.Value = CoolSchedule.YearlyValues[1];
                for (int j = 1; j <= 8760; j++)
                {
                    CProf.YearlyValues[j] = CoolSchedule.YearlyValues[j];
                }

                // Heating and cooling profiles share ThermostatProfiles, so equal heating and
                // cooling setpoint shapes reuse one entry.
                int n = PM.INP.ThermostatProfiles.Count;
                bool TPAlreadyExists = false;
                for (int j = 0; j < n; j++)
                {
                    clsINPYearlyProfile YP = PM.INP.ThermostatProfiles[j];
                    if (HProf.SingleValue == YP.SingleValue)
                    {
                        if (HProf.SingleValue)
                        {
                            // Single-valued setpoints must match exactly; hourly ones are allowed
                            // a two-decimal difference below.
                            if (YP.Value != HProf.Value) continue;
                            TPAlreadyExists = true;
                            space.ThermostatIndexLL = j;
                            break;
                        }
                        else
                        {
                            // Starts as a match and is cleared at the first hour that differs. If
                            // the loop reaches the end with it true, this j is taken.
                            TPAlreadyExists = true;
                            for (int k = 1; k <= 8760; k++)
                            {
                                if (!modMisc.Within2DP(HProf.YearlyValues[k], YP.YearlyValues[k])) 
                                {
                                    TPAlreadyExists = false;
                                    break;
                                }
                            }
                            if (TPAlreadyExists)
                            {
                                space.ThermostatIndexLL = j;
                                break;
                            }
                        }
                    }
                }
                if (!TPAlreadyExists)
                {
                    space.ThermostatIndexLL = PM.INP.ThermostatProfiles.Count;
                    PM.INP.ThermostatProfiles.Add(HProf);
                }

                // The count is read again because the heating profile may have just been appended,
                // and the cooling profile can then match it.
                n = PM.INP.ThermostatProfiles.Count;
                TPAlreadyExists = false;
                for (int j = 0; j < n; j++)
                {
                    clsINPYearlyProfile YP = PM.INP.ThermostatProfiles[j];
                    if (CProf.SingleValue == YP.SingleValue)
                    {
                        if (CProf.SingleValue)
                        {
                            if (YP.Value != CProf.Value) continue;
                            TPAlreadyExists = true;
                            space.ThermostatIndexUL = j;
                            break;
                        }
                        else
                        {
                            TPAlreadyExists = true;
                            for (int k = 1; k <= 8760; k++)
                            {
                                if (!modMisc.Within2DP(CProf.YearlyValues[k], YP.YearlyValues[k]))
                                {
                                    TPAlreadyExists = false;
                                    break;
                                }
                            }
                            if (TPAlreadyExists)
                            {
                                space.ThermostatIndexUL = j;
                                break;
                            }
                        }
                    }
                }
                if (!TPAlreadyExists)
                {
                    space.ThermostatIndexUL = PM.INP.ThermostatProfiles.Count;
                    PM.INP.ThermostatProfiles.Add(CProf);
                }
            }
        }
        /// <summary>
        /// The Spaces collection holds the names of the corresponding activity name. So, these may be used to create the indexes
        /// required to synthesise the activity across the year. Also, the code must check that, if an activity is not referenced
        /// an error will be generated.
        /// 
        /// Warning: this proc must be run before the Activity refs are converted into NAMES (hence usage of GUIDs)
        /// </summary>
        /// <param name="PM"></param>
        public static void SpacesConvertActDescrsToIndices(clsProjectManager PM)
        {
            clsINPSpace space;
            int n = PM.INP.Spaces.Count;
            for (int i = 0; i < n; i++)
            {
                space = PM.INP.Spaces[i];
                // Only unresolved spaces (index -1) are looked up by description; any index
                // already set is kept.
                if (space.ActivityIndex == -1) // has not been set in IDF file e.g. string value is empty
                {
                    space.ActivityIndex = ActivityIndexFromDescr(PM, space.ActivityDescr);
                }
            }
        }
        /// <summary>
        /// Pass this a string representation of an activity description, and get back its index in the INP.Activities collection
        /// Function has an error trap that terminates the program due to file errors
        /// </summary>
        /// <param name="PM"></param>
        /// <param name="desc"></param>
        /// <returns></returns>
        public static int ActivityIndexFromDescr(clsProjectManager PM, string desc)
        {
            int n = PM.INP.Activities.Count;
            for (int i = 0; i < n; i++)
            {
                if (PM.INP.Activities[i].Description == desc)
                {
                    return i;
                }
            }
            // ErrorAndExit ends the program, so callers can treat the result as a valid index.
            modMisc.ErrorAndExit(PM, Properties.Strings.FMT_FailedToLocateReferencedActivity, desc, "1020");
            return -1;  // wont reach here due to exit
        }
        /// <summary>
        /// Similar in nature to the above for locating the corresponding day and week schedule - this is done more within the
        /// context of building a collection containing annual schedules
        /// </summary>
        /// <param name="PM"></param>
        public static void WSchedDSchedNamesToIndices(clsProjectManager PM)
        {
            clsINPWeekSchedule WS;
            int n = PM.INP.WeekSchedules.Count;
            for (int i = 0; i < n; i++)
            {
                WS = PM.INP.WeekSchedules[i];
                // Every week schedule is expected to hold ten day-schedule names; a name that is
                // not found ends the program.
                for (int j = 0; j < 10; j++)
                {
                    WS.DaySchedIndex[j] = DSchedIndexFromName(PM, WS.DaySchedName[j]);
                }
            }
        }
        /// <summary>
        /// Convert a string in representation of a day schedule name (as would be seen in the INPUT sheet) to an index into
        /// the INP.DaySchedules collection.
        /// </summary>
        /// <param name="PM"></param>
        /// <param name="myName"></param>
        /// <returns></returns>
        public static int DSchedIndexFromName(clsProjectManager PM, string myName)
        {
            int n = PM.INP.DaySchedules.Count;
            for (int i = 0; i < n; i++)
            {
                if (PM.INP.DaySchedules[i].Name == myName)
                {
                    return i;
                }
            }
            modMisc.ErrorAndExit(PM, Properties.Strings.FMT_FailedToLocateReferencedDaySchedule, myName, "1021");
            return -1;  // wont reach here due to exit
        }
        /// <summary>
        /// Collect the index of the weekday schedule from all those held by the INP.WeekSchedules collection
        /// </summary>
        /// <param name="PM"></param>
        public static void ASchedWSchedNamesToIndices(clsProjectManager PM)
        {
            clsINPAnnualSchedule amS;
            int n = PM.INP.AnnualSchedules.Count;
            for (int i = 0; i < n; i++)
            {
                amS = PM.INP.AnnualSchedules[i];
                int ct = amS.WeekSchedName.Count;
                for (int j = 0; j < ct; j++)
                {
                    // Appends rather than assigns, so running this twice would double the
                    // WeekSchedIndex entries.
                    amS.WeekSchedIndex.Add(WSchedIndexFromName(PM, amS.WeekSchedName[j]));
                }
            }
        }
        /// <summary>
        /// Get the index vs the name as in above function, but for the weekday schedule
        /// </summary>
        /// <param name="PM"></param>
        /// <param name="myName"></param>
        /// <returns></returns>
        public static int WSchedIndexFromName(clsProjectManager PM, string myName)
        {
            int n = PM.INP.WeekSchedules.Count;
            for (int i = 0; i < n; i++)
            {
                if (PM.INP.WeekSchedules[i].Name == myName)
                {
                    return i;
                }
            }
            modMisc.ErrorAndExit(PM, Properties.Strings.FMT_FailedToLocateReferencedWeekSchedule, myName, "1022");
            return -1;  // wont reach here due to exit
        }
        /// <summary>
        /// Finds the summed number of days for each week schedule from 1st January to give a day months after the 1st Jan (designed
        /// to be ndays from start - 1 as the first object [JAN1] begins at day index 0)
        /// </summary>
        /// <param name="PM"></param>
        public static void ASchedEndMDsToYDs(clsProjectManager PM)
        {
            // Turns each end month/day into a day of the year with non-leap cumulative month
            // offsets. For example, March 15 gives 59 + 15 = 74.
            int Month;
            int Day;
            int MThs;
            clsINPAnnualSchedule amS;

            int n = PM.INP.AnnualSchedules.Count;
            for (int i = 0; i < n; i++)
            {
                amS = PM.INP.AnnualSchedules[i];
                int ct = amS.WeekSchedName.Count;
                for (int j = 0; j < ct; j++)
                {
                    Month = amS.EndMonths[j];
                    Day = amS.EndDays[j];

                    // A month outside 2 to 12 falls through to an offset of 0, so it is treated
                    // like January.
                    MThs = 0;
                    if (Month == 2) MThs = 31;
                    else if (Month == 3) MThs = 59;
                    else if (Month == 4) MThs = 90;
                    else if (Month == 5) MThs = 120;
                    else if (Month == 6) MThs = 151;
                    else if (Month == 7) MThs = 181;
                    else if (Month == 8) MThs = 212;
                    else if (Month == 9) MThs = 243;
                    else if (Month == 10) MThs = 273;
                    else if (Month == 11) MThs = 304;
                    else if (Month == 12) MThs = 334;
                    
                    amS.EndYearDays.Add(MThs + Day);
                }
            }
        }
        /// <summary>
        /// For the current INP.Activities (holding equipment, infiltration, occupancy, and lighting profiles), collect all of the
        /// indices for each of the profiles from the PM.INP.AnnualSchedules collection. These can then be combined for each of the
        /// gains types across the year
        /// </summary>
        /// <param name="PM"></param>
        public static void ActivityASchedNamesToIndices(clsProjectManager PM)
        {
            clsINPActivity act;
            int n = PM.INP.Activities.Count;
            int m;
            for (int i = 0; i < n; i++)
            {
                act = PM.INP.Activities[i];
                // Empty infiltration or occupancy names become -1, meaning no schedule. Equipment
                // and light names always go through the lookup, so an empty one ends the program.
                act.InfSchedIndex = string.IsNullOrEmpty(act.InfSchedName) ? -1 : ASchedIndexFromName(PM, act.InfSchedName);
 
                m = act.EquipSchedName.Count;
                for (int j = 0; j < m; j++)
                {
                    // Appends, so EquipSchedIndex lines up position-for-position with
                    // EquipSchedName only when it starts empty.
                    act.EquipSchedIndex.Add(ASchedIndexFromName(PM, act.EquipSchedName[j]));
                }

                m = act.LightSchedName.Count;
                for (int j = 0; j < m; j++)
                {
                    act.LightSchedIndex.Add(ASchedIndexFromName(PM, act.LightSchedName[j]));
                }

                act.OccSchedIndex = string.IsNullOrEmpty(act.OccSchedName) ? -1 : ASchedIndexFromName(PM, act.OccSchedName);
            }
        }
        /// <summary>
        /// As usual, this converts an annual schedule (recorded as a string in INPUTS) into an integer for quick reference to
        /// the annual schedule itself
        /// </summary>
        /// <param name="PM"></param>
        /// <param name="myName"></param>
        /// <returns></returns>
        public static int ASchedIndexFromName(clsProjectManager PM, string myName)
        {
            int n = PM.INP.AnnualSchedules.Count;
            for (int i = 0; i < n; i++)
            {
                if (PM.INP.AnnualSchedules[i].Name == myName)
                {
                    return i;
                }
            }
            modMisc.ErrorAndExit(PM, Properties.Strings.FMT_FailedToLocateReferencedAnnualSchedule, myName, "1023");
            return -1;  // wont reach here due to exit
        }
        /// <summary>
        /// Collect the INP.AnnualSchedules indices of the heating and cooling schedule names referenced within INP.ZonesINP
        /// </summary>
        /// <param name="PM"></param>
        public static void ZonesINPSchedNamesToIndices(clsProjectManager PM)
        {
            clsINPZoneINP ZI;
            int n = PM.INP.ZonesINP.Count;
            for (int i = 0; i < n; i++)
            {
                ZI = PM.INP.ZonesINP[i];
                // The literal "APPLY NO SCHEDULE" is the marker for no schedule; that zone then
                // falls back to its constant CoolT or HeatT.
                if (ZI.CoolSchedName == "APPLY NO SCHEDULE")
                {
                    ZI.CoolSchedIndex = -1;
                }
                else
                {
                    ZI.CoolSchedIndex = ASchedIndexFromName(PM, ZI.CoolSchedName);
                }
                if (ZI.HeatSchedName == "APPLY NO SCHEDULE")
                {
                    ZI.HeatSchedIndex = -1;
                }
                else
                {
                    ZI.HeatSchedIndex = ASchedIndexFromName(PM, ZI.HeatSchedName);
                }
            }
        }
        /// <summary>
        /// For a given zone [end-use], collect the index corresponding to the space name as referenced by the stream executer INP.Spaces collection
        /// Also, a space can reference a larger space for conditioning purposes
        /// </summary>
        /// <param name="PM"></param>
        public static void ZonesINPSpaceNamesToIndices(clsProjectManager PM)
        {
            clsINPZoneINP ZI;
            int n = PM.INP.ZonesINP.Count;
            for (int i = 0; i < n; i++)
            {
                ZI = PM.INP.ZonesINP[i];
                // Each zone claims its space and all the sub-spaces listed by GUID, so a later
                // zone that names the same space replaces the earlier link.
                ZI.SpaceIndex = modData.SpaceIndexFromName(PM, ZI.SpaceName);

                // set the space to reference this zone index
                PM.INP.Spaces[ZI.SpaceIndex].ZoneINPIndex = i;

                // so, any bounds that reference a space at the zone level (this give a zone bounds reference
                // and a space reference that is the same as the zone name) must be set to reference the same INP.ZonesINP index
                foreach (string GUID in PM.INP.Spaces[ZI.SpaceIndex].SubGUIDS)
                {
                    PM.INP.Spaces[modData.SpaceIndexFromGUID(PM, GUID)].ZoneINPIndex = i;
                }
            }
        }
        /// <summary>
        /// With the heating and cooling schedules from zone types, set the ZonesINP object with the relevant referencing
        /// only done when its a conditioned zone
        /// </summary>
        /// <param name="PM"></param>
        public static void ZonesINPInfoFromTypes(clsProjectManager PM)
        {
            // Without zone types, the temperatures and schedules set earlier from zone data are
            // left as they are.
            if (PM.INP.ZoneTypes.Count == 0) return; // we have no zone type information, so cannot do anything about it
            clsINPZoneINP ZI;
            clsINPZoneType ZT;
            int n = PM.INP.ZonesINP.Count;
            for (int i = 0; i < n; i++)
            {
                ZI = PM.INP.ZonesINP[i];
                // Only conditioned zones take setpoints from their type. These overwrite the
                // schedule indices set in ZonesINPSchedNamesToIndices, which is why this step runs
                // afterwards.
                if (ZI.ZType != modEnums.ZoneINPType.Unconditioned && ZI.ZType != modEnums.ZoneINPType.Plenum)
                {
                    ZT = PM.INP.ZoneTypes[ZoneTypeIndexFromName(PM, ZI.ZoneTypeName)];
                    ZI.CoolT = ZT.DesCool;
                    ZI.HeatT = ZT.DesHeat;
                    ZI.CoolSchedName = ZT.CoolSchedName;
                    ZI.CoolSchedIndex = ASchedIndexFromName(PM, ZI.CoolSchedName);
                    ZI.HeatSchedName = ZT.HeatSchedName;
                    ZI.HeatSchedIndex = ASchedIndexFromName(PM, ZI.HeatSchedName);
                }
            }
        }

        public static int ZoneTypeIndexFromName(clsProjectManager PM, string myName)
        {
            int n = PM.INP.ZoneTypes.Count;
            for (int i = 0; i < n; i++)
            {
                if (PM.INP.ZoneTypes[i].Name == myName)
                {
                    return i;
                }
            }
            modMisc.ErrorAndExit(PM, Properties.Strings.FMT_FailedToLocateReferencedZoneType, myName, "1024");
            return -1;  // wont reach here due to exit
        }


        /// <summary>
        /// Activity allows for a variety of area input methods to describe the power used by appliances (INPUTS worksheet); lightings
        /// and the like. Here we collect the space based information (clsINPSpace.SourcePower) (if set) to correctly interpret the
        /// power distribution at the space level across any activities that may be effected by a normalisation constant (not done 
        /// here but see the enumerate ModeInterpretPower - only used by our enhanced software)
        /// </summary>
        /// <param name="PM"></param>
        public static void ActivityPowerInfFromSpaces(clsProjectManager PM)
        {
            int n = PM.INP.Spaces.Count;
            int m;
            float wpa, infACH;
            bool ActivityAlreadyExists;
            clsINPSpace space;
            clsINPActivity Act;
            clsINPActivity TestAct;
            clsINPActivity newAct;

            for (int i = 0; i < n; i++)
            {
                space = PM.INP.Spaces[i];
                Act = PM.INP.Activities[space.ActivityIndex];

                // override if the space has the power in that space (using the source power along with the space area)
                if (space.SourcePower == 0.0f)
                {
                    wpa = Act.TotalEquipPerArea();
                }
                else
                {
                    wpa = space.SourcePower / space.Area;
                }

                // override if the space has the power in that space
                if (Act.InfACH == -1.0f)
                {
                    infACH = Act.InfFlowPerArea * space.Area;
                    infACH = infACH / space.Volume;
                }
                else
                {
                    infACH = Act.InfACH;
                }

                // The first space to reach an activity adapts that activity in place. Any later
                // space with different power or infiltration is given a matching existing activity
                // or a new copy.
                if (!Act.HasBeenSetUp)
                {
                    // The difference is added as an extra equipment entry only when the totals
                    // differ, so the new total is the old total plus wpa.
                    if (Act.TotalEquipPerArea() != wpa)
                    {
                        Act.EquipWattsPerArea.Add(wpa);
                    }
                    Act.InfACH = infACH;
                    Act.HasBeenSetUp = true;
                    continue;
                }

                // if this activity was already created then get out and set the new activity
                // to the original activity found
                m = PM.INP.Activities.Count;
                ActivityAlreadyExists = false;
                // There is no break, so when several activities match, the last match in list
                // order is the one used.
                for (int j = 0; j < m; j++)
                {
                    TestAct = PM.INP.Activities[j];
                    if (TestAct.Description == Act.Description && modMisc.Within2DP(TestAct.TotalEquipPerArea(), wpa) && modMisc.Within2DP(TestAct.InfACH, infACH))
                    {
                        // activity already exists so link it
                        ActivityAlreadyExists = true;
                        space.ActivityIndex = j;
                    }
                }
                if (!ActivityAlreadyExists)
                {
                    newAct = new clsINPActivity();
                    newAct.AreaPP = Act.AreaPP;
                    newAct.Description = Act.Description;
                    // A new activity copy is built only from activities with no equipment lines
                    // and exactly one light line; any other shape ends the program.
                    if (Act.EquipSchedName.Count > 0)
                    {
                        modMisc.ErrorAndExit(PM, Properties.Strings.STR_UnexpectedError, "1107");
                    }
                    // The placeholder equipment line has no schedule and the space's power, sensible
                    // fraction 1 and latent fraction 0.
                    newAct.EquipSchedName.Add("");
                    newAct.EquipSchedIndex.Add(-1);
                    newAct.EquipWattsPerArea.Add(wpa);
                    newAct.EquipSensible.Add(1.0f);
                    newAct.EquipLatent.Add(0.0f);
                    newAct.InfACH = infACH;
                    newAct.InfFlowPerArea = Act.InfFlowPerArea;
                    newAct.InfSchedIndex = Act.InfSchedIndex;
                    newAct.InfSchedName = Act.InfSchedName;
                    if (Act.LightSchedName.Count != 1)
                    {
                        modMisc.ErrorAndExit(PM, Properties.Strings.STR_UnexpectedError, "1108");
                    }
                    newAct.LightSchedIndex.Add(Act.LightSchedIndex[0]);
                    newAct.LightSchedName.Add(Act.LightSchedName[0]);
                    newAct.LightWattsPerArea.Add(Act.LightWattsPerArea[0]);
                    newAct.OccLatPP = Act.OccLatPP;
                    newAct.OccSchedIndex = Act.OccSchedIndex;
                    newAct.OccSchedName = Act.OccSchedName;
                    newAct.OccSensPP = Act.OccSensPP;

                    // now set the space to have a new reference to the new Activity
                    space.ActivityIndex = PM.INP.Activities.Count;
                    PM.INP.Activities.Add(newAct);
                }
            }
        }

        /// <summary>
        /// At this point if ActivityIndex_Inf or ActivityIndex_EqSens/Lat or ActivityIndex_Light or ActivityIndex_Occ = -1 then we
        /// synthesise the information based on total area and number of people but this can only be at the ZoneINP level since
        /// it is only here the totalarea is summed - also, this only applies to general purpose commercial: if equipment is an 
        /// INPType_SpecEq then we must not recalculate based on a new total area.
        /// </summary>
        /// <param name="PM"></param>
        public static void ResolveUncalculatedGains( clsProjectManager PM )
        {
            int n;
            int m;
            clsINPSpace ZN;
            clsINPActivity Act;
            float TotalArea = 0.0f;
            List<float> EquipWPA = new List<float>();
            List<float> LightsWPA = new List<float>();

            // check if we need to anything at all.. 
            bool action_required = false;
            n = PM.INP.Activities.Count;
            for (int i = 0; i < n; i++)
            {
                Act = PM.INP.Activities[i];
                // Activities given in kW or by number of people are marked as not set up, so that
                // exactly one space converts each of them below.
                if (Act.SpecEqBykW || Act.SpecLtBykW || Act.SpecNumPpl)
                {
                    action_required = true;
                    Act.HasBeenSetUp = false;
                }
            }
            if (action_required == false) return;

            n = PM.INP.Spaces.Count;
            for (int i = 0; i < n; i++)
            {
                ZN = PM.INP.Spaces[i];
                Act = PM.INP.Activities[ZN.ActivityIndex];
                // kW inputs are turned into W/m2 using the area of the first space that uses the
                // activity. For example, 5 kW over 200 m2 gives 25 W/m2.
                if (Act.SpecEqBykW || Act.SpecLtBykW || Act.SpecNumPpl)
                {
                    EquipWPA.Clear();
                    m = Act.EquipSchedName.Count;
                    for (int j = 0; j < m; j++)
                    {
                        if (Act.SpecEqBykW)
                        {
                            EquipWPA.Add(1000.0f * Act.EquipWattsPerArea[j] / ZN.Area);
                        }
                        else
                        {
                            EquipWPA.Add(Act.EquipWattsPerArea[j]);
                        }
                    }

                    LightsWPA.Clear();
                    m = Act.LightSchedName.Count;
                    for (int j = 0; j < m; j++)
                    {
                        if (Act.SpecLtBykW)
                        {
                            LightsWPA.Add(1000.0f * Act.LightWattsPerArea[j] / ZN.Area);
                        }
                        else
                        {
                            LightsWPA.Add(Act.LightWattsPerArea[j]);
                        }
                    }

                    if (Act.SpecNumPpl)
                    {
                        // A people count with AreaPP of 0 removes the occupancy schedule.
                        if (Act.AreaPP == 0.0f)
                        {
                            Act.OccSchedName = "";
                            Act.OccSchedIndex = -1;
                            TotalArea = 0.0f;
                        }
                        else
                        {
                            // With a people count, AreaPP holds the count, so area over count
                            // gives area per person. For example, 200 m2 for 20 people gives 10.
                            TotalArea = ZN.Area / Act.AreaPP;
                        }
                    }
                    else
                    {
                        TotalArea = Act.AreaPP;
                    }



                    // A second space reaching an already converted people-or-kW activity ends the
                    // program, because the conversion depends on the first space's area.
                    if (!Act.HasBeenSetUp)
                    {
                        Act.AreaPP = TotalArea;
                        m = Act.EquipSchedName.Count;
                        for (int j = 0; j < m; j++)
                        {
                            Act.EquipWattsPerArea[j] = EquipWPA[j];
                        }
                        m = Act.LightSchedName.Count;
                        for (int j = 0; j < m; j++)
                        {
                            Act.LightWattsPerArea[j] = LightsWPA[j];
                        }
                        Act.HasBeenSetUp = true;
                    }
                    else
                    {
                        modMisc.ErrorAndExit( PM, Properties.Strings.STR_UnexpectedError, "1025" );
                    }
                }
            }
        }

        /// <summary>
        /// Simply goes through each of the yearly schedules and collects the weekday schedule into a yearly profile. Essential when
        /// checking if year schedules are the same when ICs are combined (inc. the INP.AnnualSchedule.AllValudesIdentical setting)
        /// </summary>
        /// <param name="PM"></param>
        public static void AnnSchedsYearlyVals(clsProjectManager PM)
        {
            int YearMonthDay, Day, WeekMonth, DayType, WeekIndex;
            int HolidayCount = PM.INP.Holidays.Count;
            int AnnSchedCount = PM.INP.AnnualSchedules.Count;
            float TestValue = 0.0f;
            bool isHol;
            clsINPAnnualSchedule AS;
            clsINPWeekSchedule WS;
            clsINPDaySchedule DS = null;
            for (int i = 0; i < AnnSchedCount; i++)
            {
                AS = PM.INP.AnnualSchedules[i];
                // DayType is the number of week periods. WeekIndex stops advancing once it reaches
                // this count, which would already be one past the last valid entry.
                DayType = AS.WeekSchedName.Count;
                // Starting the hour at 24 makes the first step roll over into day 1, so a day
                // schedule is chosen before hour 1 is written.
                Day = 24;
                YearMonthDay = 0;
                WeekMonth = 0;
                WeekIndex = 0;
                AS.AllValuesIdentical = true;
                for (int j = 1; j <= 8760; j++)
                {
                    // extract indivdual yearly schedules
                    Day++;
                    if (Day == 25)
                    {
                        // Here, we have broken the daily value barrier 
                        Day = 1;
                        YearMonthDay++;
                        WeekMonth++;

                        // WeekMonth cycles from 1 to 7, so 1 January always falls on the first day
                        // slot, whatever the calendar weekday.
                        if (WeekMonth == 8) WeekMonth = 1;

                        // The week period moves forward at most one step per day, after the day
                        // passes that period's EndYearDays value.
                        if (YearMonthDay > AS.EndYearDays[WeekIndex])
                        {
                            if (WeekIndex != DayType) WeekIndex++; 
                        }

                        // we now have the day schedule index, now create the actual day schedule
                        WS = PM.INP.WeekSchedules[AS.WeekSchedIndex[WeekIndex]];

                        // check if its a holiday
                        isHol = false;
                        for (int k = 0; k < HolidayCount; k++)
                        {
                            // Holidays are compared as days of the year, counted the same way as
                            // YearMonthDay starting at 1.
                            if (PM.INP.Holidays[k] == YearMonthDay)
                            {
                                isHol = true;
                                break;
                            }
                        }

                        // Holidays use the day schedule in slot 7 of the week schedule; ordinary
                        // days use slots 0 to 6.
                        if (isHol) DS = PM.INP.DaySchedules[WS.DaySchedIndex[7]]; // last 
                        else DS = PM.INP.DaySchedules[WS.DaySchedIndex[WeekMonth - 1]];
                    }
                    // Day runs from 1 to 24, so Day - 1 picks the hourly value from 0 to 23.
                    AS.YearlyValues[j] = DS.Values[Day - 1];
                    if (j == 1)
                    {
                        TestValue = AS.YearlyValues[j];
                    }
                    else
                    {
                        if (AS.AllValuesIdentical)
                        {
                            if (TestValue != AS.YearlyValues[j])
                            {
                                AS.AllValuesIdentical = false;
                            }
                        }
                    }
                }
            }
        }
    }
}
