using EDSL.Controls;
using TM59Wizard.Data;
using unvell.ReoGrid;
using System.Windows.Forms;
using TM59Wizard.RunAsDll;

namespace TM59Wizard
{
    #region Enums


    namespace Error_Form
    {
        /// <summary>
        /// Used by the Error_Form to determine which bitmap is displayed to the User
        /// </summary>
        public enum IssueType
        {
            /// <summary>
            /// Displays the Error icon
            /// </summary>
            Error = 0,
            /// <summary>
            /// Displays the Warning icon
            /// </summary>
            Warning = 1,
            /// <summary>
            /// Displays the Notification icon
            /// </summary>
            Notification = 2
        }
    }


    namespace Data
    {
        /// <summary>
        /// Used to determine report criteria selection
        /// </summary>
        public enum ReportCriteria
        {
            /// <summary>
            /// Perform calculations with natural ventilation and generate report
            /// </summary>
            NatVent = 0,
            /// <summary>
            /// Perform calculations with mechanical ventilation and generate report
            /// </summary>
            MechVent = 1
        }
        /// <summary>
        /// Used to determine profile type
        /// </summary>
        public enum ProfileType
        {

            /// <summary>
            /// Used by the UI to determine the profile type of ScheduleSelector (occupancy)
            /// </summary>
            Occupancy = 0,
            /// <summary>
            /// Used by the UI to determine the profile type of ScheduleSelector (equipment)
            /// </summary>
            Equipment = 1,
            /// <summary>
            /// Used by the UI to determine the profile type of PropertSheets, ScheduleSelector and HourlyValuesScheduleSelector (thermostat)
            /// </summary>
            Thermostat = 2,
            /// <summary>
            /// Used by the UI to determine the profile type of ScheduleSelector for lighting profiles (occupancy)
            /// </summary>
            Schedule = 3,
        }
        /// <summary>
        /// Used by the UI to determine the profile select type of profile designer for controls PropertySheets (12.3[n2.3&4],12.4, and 12.5)
        /// </summary>
        public enum ProfileSelect
        {

            /// <summary>
            /// Displays the lighting heat gain profile in PropertySheets 12.3 and 12.5
            /// </summary>
            Lighting = 0,
            /// <summary>
            /// Displays the natural and mechanical ventilation profiles in PropertySheets 12.3 and 12.4
            /// </summary>
            Ventilation = 1,
            /// <summary>
            /// Displays the heating profile in PropertySheet 12.3
            /// </summary>
            Heating = 2,
            /// <summary>
            /// Displays the cooling profile in PropertySheet 12.3
            /// </summary>
            Cooling = 3
        }
        /// <summary>
        /// Used by the UI to determine the property select type of profile designer for control PropertySheets (12.2)
        /// </summary>
        public enum PropertySelect
        {
            /// <summary>
            /// Sets control to display the lighting load properties
            /// </summary>
            LightingLoad = 0,
            /// <summary>
            /// Sets control to display the ventilation properties
            /// </summary>
            Ventilation = 1,
            /// <summary>
            /// Sets control to display the infiltration properties
            /// </summary>
            Infiltration = 2,
            /// <summary>
            /// Sets control to display the pipe heat loss properties
            /// </summary>
            PipeHeatLoss = 3
        }
        /// <summary>
        /// Used by the UI to determine the type of room
        /// </summary>
        public enum RoomType
        {
            /// <summary>
            /// Setting room type to Studio enables ranges in the EPW control 6.1
            /// </summary>
            Studio = 0,
            /// <summary>
            /// Setting room type to1 bed, living room & kitchen in the EPW control 6.1
            /// </summary>
            OneBedAptLivingRoomKitchen = 1,
            /// <summary>
            /// Setting room type to1 bed, living room in the EPW control 6.1
            /// </summary>
            OneBedAptLivingRoom = 2,
            /// <summary>
            /// Setting room type to 1 bed, kitchin in the EPW control 6.1
            /// </summary>
            OneBedAptKitchen = 3,
            /// <summary>
            /// Setting room type to 2 bed, living room & kitchen in the EPW control 6.1
            /// </summary>
            TwoBedAptLivingRoomKitchen = 4,
            /// <summary>
            /// Setting room type to 2 bed, living room in the EPW control 6.1
            /// </summary>
            TwoBedAptLivingRoom = 5,
            /// <summary>
            /// Setting room type to 2 bed, kitchen in the EPW control 6.1
            /// </summary>
            TwoBedAptKitchen = 6,
            /// <summary>
            /// Setting room type to 3 bed, living room & kitchen in the EPW control 6.1
            /// </summary>
            ThreeBedAptLivingRoomKitchen = 7,
            /// <summary>
            /// Setting room type to 3 bed, living room in the EPW control 6.1
            /// </summary>
            ThreeBedAptLivingRoom = 8,
            /// <summary>
            /// Setting room type to 3 bed, kitchen in the EPW control 6.1
            /// </summary>
            ThreeBedAptKitchen = 9,
            /// <summary>
            /// The bedroom and Other values follow the apartment types in sequence, so code that
            /// relies on these numbers expects the existing members to keep their values.
            /// </summary>
            SingleBedroom = 10,
            /// <summary>
            /// New room types are safest appended after Other, because inserting one here would
            /// renumber every later member.
            /// </summary>
            DoubleBedroom = 11,
            /// <summary>
            /// Other is the highest value, so a check that treats values from zero to twelve as
            /// valid covers every member.
            /// </summary>
            Other = 12,
            /// <summary>
            /// A zone whose room type has not been set; the report counts it as a bedroom.
            /// </summary>
            NotSet = -1

        };
    }

    namespace WzdEventArgs
    {
        /// <summary>
        /// Used by the UI for passing wizard button states
        /// </summary>
        /// <remarks>
        /// [LOCK] Passes custom event for locking Next button
        /// [UNLOCK] Passes custom event for unlocking Next button
        /// [LOCKBACK] Passes custom event for locking out of date calculations when switching tabs
        /// </remarks>
        public enum wzdBtnState
        {
            /// <summary>
            /// Passes custom event for locking Next button
            /// </summary>
            btn_lock = 0,

            /// <summary>
            /// Passes custom event for unlocking Next button
            /// </summary>
            btn_unlock = 1,

            /// <summary>
            /// Passes custom event for locking out of date calculations when switching tabs
            /// </summary>
            btn_lock_back = 2,
        };
    }
    #endregion
}
