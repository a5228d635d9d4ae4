/*
 * Wraps a named 24-value profile with its ProfileType and a flag telling whether it is custom. The
 * constructor rejects any array whose length is not 24, and the array is kept and returned by
 * reference, so MainTBD.ProfilesDict entries and every ZoneData that points at them share one
 * array.
 */
using System;
using EDSL.Controls;
using TM59Wizard.Other;

namespace TM59Wizard.Data
{
    public class Profiles
    {
        private float[] profileField = new float[24];

        public ProfileType profileTypeField;

        public string profileName;

        private bool customProfile;

        public float[] ObtainProfile
        {
            get
            {
                return profileField;
            }
        }

        public bool CustomProfile
        {
            get
            {
                return customProfile;
            }
        }

        public Profiles(string Name, ProfileType type, float[] potentialProfile, bool isCustom)
        {
            profileName = Name;
            profileTypeField = type;
            customProfile = isCustom;
            // A null array throws NullReferenceException here rather than the localized error,
            // since Length is read first.
            if (potentialProfile.Length != 24)
            {
                throw new Exception(RM.FmtStr("Exception_CannotCreateProfile", profileName));
            }
            else
            {
                // The caller's array is stored directly, so later edits to it, or to the array
                // returned by ObtainProfile, change this profile for every holder.
                profileField = potentialProfile;
            }
        }
    }
}
