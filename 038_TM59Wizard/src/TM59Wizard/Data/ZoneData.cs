/*
 * Carries one zone's settings: its GUID, name, floor area and volume from MainTBD.getZoneData,
 * numeric loads, and references to shared Profiles looked up by name in MainTBD.ProfilesDict.
 * Numeric setters reject negative input with an exception naming the zone. Ventilation is always
 * stored in ACH and converted through Volume whenever VentUnit is not ACH, so VentUnit should be
 * set before Ventilation is written. The profile references stay null until setRoomType with
 * profile names or setProfile has filled them, and readers such as
 * EquipmentProfileArrayPerFloorArea and checkForOverlappingThermostatProfiles need them set.
 */
using System;
using System.Linq;
using System.Text;
using EDSL.Controls;
using TM59Wizard.Other;

namespace TM59Wizard.Data
{
    public class ZoneData
    {
        /// <summary>
        /// Defaults in force until the setters below replace them; the setters accept zero but not
        /// negative values.
        /// </summary>
        private double lightingLoadField = 2;

        private double infField = 0.15;

        private RoomType roomTypeField;

        private Profiles occProfField;

        private Profiles equipProfileField;

        private Profiles lightingScheduleField;

        private Profiles ventilationScheduleField;

        private Profiles heatingScheduleField;

        private Profiles coolingScheduleField;

        /// <summary>
        /// Always held in ACH whatever VentUnit says; only the Ventilation property converts.
        /// </summary>
        private double ventFieldACH;

        /// <summary>
        /// Starts at 0 and, like the other loads, only changes through its validating setter.
        /// </summary>
        private double heatLossField;

        public string GUID { get; set; }

        public string ZoneName { get; set; }

        public float FloorArea { get; set; }

        public float Volume { get; set; }

        public VentAirFlowUnit VentUnit { get; set; }

        public ReportCriteria ReportCriteria { get; set; }

        public string ReportCriteriaToString
        {
            get
            {
                switch (ReportCriteria)
                {
                    case ReportCriteria.NatVent:
                        return RM.GetString("CriteriaOptions_NaturalVent");
                    case ReportCriteria.MechVent:
                        return RM.GetString("CriteriaOptions_MechVent");
                    default:
                        // Any ReportCriteria value other than the two handled gives null.
                        return null;
                }
            }
        }

        public double LightingLoad
        {
            get
            {
                return lightingLoadField;
            }
            set
            {
                // Zero is allowed; a rejected value leaves the previous load in place.
                if (value >= 0)
                    lightingLoadField = value;
                else
                    throw new Exception(String.Format("A negative lighting load has been input for zone {0}.", this.ZoneName));
            }
        }

        public Profiles LightingSchedule
        {
            get
            {
                return lightingScheduleField;
            }
        }

        public double Infiltration
        {
            get
            {
                return infField;
            }
            set
            {
                if (value >= 0)
                    infField = value;
                else
                    throw new Exception(String.Format("A negative infiltration rate has been input for zone {0}.", this.ZoneName));
            }
        }

        public double Ventilation
        {
            get
            {
                // VentUnit defaults to ACH, its first member, so a new zone reports the stored
                // value unchanged.
                if (VentUnit == VentAirFlowUnit.ACH)
                {
                    return ventFieldACH;
                }
                else
                {
                    // Example: 0.5 ACH with Volume 20 gives 0.5 * 20 * 1000 / 3600, about 2.78.
                    return ventFieldACH * Volume * 1000 / 3600;
                }
            }
            set
            {
                if (value >= 0)
                {
                    if (VentUnit == VentAirFlowUnit.ACH)
                    {
                        ventFieldACH = value;
                    }
                    else
                    {
                        // Inverse of the getter: 2.78 with Volume 20 gives 2.78 * 3600 / 20000,
                        // about 0.5 ACH. With Volume 0 the division is floating point, so a
                        // positive rate stores infinity and zero stores NaN instead of throwing.
                        ventFieldACH = value * 3600 / (Volume * 1000);
                    }
                }
                else
                    throw new Exception(String.Format("A negative ventilation rate has been input for zone {0}.", this.ZoneName));
            }
        }

        public double VentilationACH
        {
            get
            {
                return ventFieldACH;
            }
        }

        public Profiles VentSchedule
        {
            get
            {
                return ventilationScheduleField;
            }
        }

        public Profiles HeatingTheromstat
        {
            get
            {
                return heatingScheduleField;
            }
        }

        public Profiles CoolingThermostat
        {
            get
            {
                return coolingScheduleField;
            }
        }

        public double PipeWorkHeatLoss
        {
            get
            {
                return heatLossField;
            }
            set
            {
                if (value >= 0)
                    heatLossField = value;
                else
                    throw new Exception(String.Format("A negative Pipework Heatloss value has been input for zone {0}.", this.ZoneName));
            }
        }

        public Profiles OccupancyProfile
        {
            get
            {
                return occProfField;
            }
        }

        public Profiles EquipmentProfile
        {
            get
            {
                return equipProfileField;
            }
        }

        /// <summary>
        /// Builds a new array on every read, so callers can change it without touching the shared
        /// equipment profile.
        /// </summary>
        public float[] EquipmentProfileArrayPerFloorArea
        {
            get
            {
                float[] profile = new float[24];
                for (int i = 0; i < profile.Count(); i++)
                {
                    // Example: 450 in a slot with FloorArea 25 gives 18; a FloorArea of 0 yields
                    // infinity rather than an exception.
                    profile[i] = equipProfileField.ObtainProfile[i] / FloorArea;
                }
                return profile;
            }
        }

        public RoomType RoomType
        {
            get
            {
                return roomTypeField;
            }
        }

        public double WindSpeed { get; set; }

        public ZoneData(string guid, string zoneName, float floorArea, float volume)
        {
            GUID = guid;
            this.ZoneName = zoneName;
            FloorArea = floorArea;
            // Default wind speed; geometry comes from the zone loader and is not checked here.
            WindSpeed = 0.1;
            Volume = volume;
        }

        /// <summary>
        /// Maps a localized room-type string back to the enum by exact, case-sensitive comparison;
        /// an unmatched string throws and leaves the current room type unchanged.
        /// </summary>
        public void setRoomType(String resourceStringRoomType)
        {
            // set the room types based on the strings used in the resources files
            // these resources are set out in the enum
            if (resourceStringRoomType == RM.GetString("RoomTypeOptions_Studio"))
                this.roomTypeField = RoomType.Studio;
            else if (resourceStringRoomType == RM.GetString("RoomTypeOptions_1BedAptLivingRoomKitchen")) 
                this.roomTypeField = RoomType.OneBedAptLivingRoomKitchen;
            else if (resourceStringRoomType == RM.GetString("RoomTypeOptions_1BedAptLivingRoom"))
                this.roomTypeField = RoomType.OneBedAptLivingRoom;
            else if (resourceStringRoomType == RM.GetString("RoomTypeOptions_1BedAptKitchen"))
                this.roomTypeField = RoomType.OneBedAptKitchen;
            else if (resourceStringRoomType == RM.GetString("RoomTypeOptions_2BedAptLivingRoomKitchen"))
                this.roomTypeField = RoomType.TwoBedAptLivingRoomKitchen;
            else if (resourceStringRoomType == RM.GetString("RoomTypeOptions_2BedAptLivingRoom"))
                this.roomTypeField = RoomType.TwoBedAptLivingRoom;
            else if (resourceStringRoomType == RM.GetString("RoomTypeOptions_2BedAptKitchen"))
                this.roomTypeField = RoomType.TwoBedAptKitchen;
            else if (resourceStringRoomType == RM.GetString("RoomTypeOptions_3BedAptLivingRoomKitchen"))
                this.roomTypeField = RoomType.ThreeBedAptLivingRoomKitchen;
            else if (resourceStringRoomType == RM.GetString("RoomTypeOptions_3BedAptLivingRoom"))
                this.roomTypeField = RoomType.ThreeBedAptLivingRoom;
            else if (resourceStringRoomType == RM.GetString("RoomTypeOptions_3BedAptKitchen"))
                this.roomTypeField = RoomType.ThreeBedAptKitchen;
            else if (resourceStringRoomType == RM.GetString("RoomTypeOptions_SingleBedroom"))
                this.roomTypeField = RoomType.SingleBedroom;
            else if (resourceStringRoomType == RM.GetString("RoomTypeOptions_DoubleBedroom"))
                this.roomTypeField = RoomType.DoubleBedroom;
            else if (resourceStringRoomType == RM.GetString("RoomTypeOptions_Other"))
                this.roomTypeField = RoomType.Other;
            else throw new Exception(RM.FmtStr("Error_UnexpectedRoomType", ZoneName));
        }

        public void setRoomType(String resourceStringRoomType, string occProf, string equipProf)
        {
            // set the room types based on the strings used in the resources files
            // these resources are set out in the enum
            setRoomType(resourceStringRoomType);

            // Unlike setProfile, this does not check the profile type, so any entry in the
            // dictionary is accepted for either slot.
            if (MainTBD.ProfilesDict.ContainsKey(occProf))
            {
                this.occProfField = MainTBD.ProfilesDict[occProf];
            }
            else throw new Exception(String.Format("The Profile {0} cannot be found in the profile dictionary.", occProf));

            if (MainTBD.ProfilesDict.ContainsKey(equipProf))
            {
                this.equipProfileField = MainTBD.ProfilesDict[equipProf];
            }
            else throw new Exception(String.Format("The Profile {0} cannot be found in the profile dictionary.", equipProf));
        }

        /// <summary>
        /// Puts a named profile into one of four slots, checking that its type fits: Lighting and
        /// Ventilation need a Schedule profile, Heating and Cooling need a Thermostat one.
        /// </summary>
        public void setProfile(String resourceStringScheduleName, ProfileSelect type)
        {
            if (MainTBD.ProfilesDict.ContainsKey(resourceStringScheduleName))
            {
                // Example: passing the no-heating profile with ProfileSelect.Lighting fails every
                // branch, since it is a Thermostat profile, and reaches the wrong-type error.
                if (type == ProfileSelect.Lighting && MainTBD.ProfilesDict[resourceStringScheduleName].profileTypeField == ProfileType.Schedule)
                {
                    this.lightingScheduleField = MainTBD.ProfilesDict[resourceStringScheduleName];
                }
                else if (type == ProfileSelect.Ventilation && MainTBD.ProfilesDict[resourceStringScheduleName].profileTypeField == ProfileType.Schedule)
                {
                    this.ventilationScheduleField = MainTBD.ProfilesDict[resourceStringScheduleName];
                }
                else if (type == ProfileSelect.Heating && MainTBD.ProfilesDict[resourceStringScheduleName].profileTypeField == ProfileType.Thermostat)
                {
                    this.heatingScheduleField = MainTBD.ProfilesDict[resourceStringScheduleName];
                }
                else if (type == ProfileSelect.Cooling && MainTBD.ProfilesDict[resourceStringScheduleName].profileTypeField == ProfileType.Thermostat)
                {
                    this.coolingScheduleField = MainTBD.ProfilesDict[resourceStringScheduleName];
                }
                else throw new Exception(RM.FmtStr("Error_ProfileWrongType", resourceStringScheduleName, type.ToString()));
            }
            else throw new Exception(RM.FmtStr("Error_UnexpectedProfile", resourceStringScheduleName, ZoneName));
        }

        /// <summary>
        /// Inverse of the single-argument setRoomType, so setting a localized string and reading it
        /// back returns that same string.
        /// </summary>
        public string GetRoomTypeString()
        {
            switch (roomTypeField)
            {
                case RoomType.Studio:
                    return RM.GetString("RoomTypeOptions_Studio");
                case RoomType.OneBedAptLivingRoomKitchen:
                    return RM.GetString("RoomTypeOptions_1BedAptLivingRoomKitchen");
                case RoomType.OneBedAptLivingRoom:
                    return RM.GetString("RoomTypeOptions_1BedAptLivingRoom");
                case RoomType.OneBedAptKitchen:
                    return RM.GetString("RoomTypeOptions_1BedAptKitchen");
                case RoomType.TwoBedAptLivingRoomKitchen:
                    return RM.GetString("RoomTypeOptions_2BedAptLivingRoomKitchen");
                case RoomType.TwoBedAptLivingRoom:
                    return RM.GetString("RoomTypeOptions_2BedAptLivingRoom");
                case RoomType.TwoBedAptKitchen:
                    return RM.GetString("RoomTypeOptions_2BedAptKitchen");
                case RoomType.ThreeBedAptLivingRoomKitchen:
                    return RM.GetString("RoomTypeOptions_3BedAptLivingRoomKitchen");
                case RoomType.ThreeBedAptLivingRoom:
                    return RM.GetString("RoomTypeOptions_3BedAptLivingRoom");
                case RoomType.ThreeBedAptKitchen:
                    return RM.GetString("RoomTypeOptions_3BedAptKitchen");
                case RoomType.SingleBedroom:
                    return RM.GetString("RoomTypeOptions_SingleBedroom");
                case RoomType.DoubleBedroom:
                    return RM.GetString("RoomTypeOptions_DoubleBedroom");
                case RoomType.Other:
                    return RM.GetString("RoomTypeOptions_Other");
                default:
                    throw new NotImplementedException("An unaccounted for Room Type Enum has been passed");
            }
        }

        /// <summary>
        /// Compares heating and cooling hour by hour and stops at the first slot where heating is
        /// above cooling; equal values pass. Both thermostat profiles must already be set.
        /// </summary>
        public bool checkForOverlappingThermostatProfiles(out String errorString)
        {
            for (int i = 0; i < 24; i++)
            {
                if (HeatingTheromstat.ObtainProfile[i] > CoolingThermostat.ObtainProfile[i])
                {
                    // The reported hour is 1-based: a clash in slot 6 is reported as hour 7.
                    errorString = RM.FmtStr("ZoneData_OverlappingThermostatError", new string[] {
                        (i + 1).ToString(),
                        ZoneName,
                        HeatingTheromstat.ObtainProfile[i].ToString(),
                        CoolingThermostat.ObtainProfile[i].ToString()
                    });
                    return false;
                }
            }
            // The out parameter is null on success so callers can test either it or the return
            // value.
            errorString = null;
            return true;
        }

        /// <summary>
        /// ACH values are stored directly; LS values pass through the Volume conversion in
        /// Ventilation.
        /// </summary>
        public enum VentAirFlowUnit
        {
            ACH,
            LS
        }
    }
}
