using Excel = Microsoft.Office.Interop.Excel;
using System.Windows.Forms;
using System.IO;
using NPOData;
using LEEDSpreadsheetTool.Properties;

namespace LEEDSpreadsheetTool
{
    /// <summary>
    /// Static holder for the Excel session, the workbook being filled and the output path, shared
    /// across the wizard, plus the conversions from project enums to the template's text labels.
    /// </summary>
    public static class Misc
    {
        /// <summary>
        /// The Excel application, workbook and destination path are static, so one process holds at
        /// most one of each at a time.
        /// </summary>
        public static Excel.Application ExcelApp;
        public static Excel.Workbook TheBook;
        public static string destinationPath;

        #region componentSystem
        /// <summary>
        /// Tells whether a baseline system number is one of the variable-flow types, System 5
        /// through System 8.
        /// </summary>
        public static bool isVariableFlow(int BLType)
        {
            // The cast lets a raw int taken from the project data be compared with the enum
            // members; any value outside these four, including unknown numbers, returns false.
            switch (BLType)
            {
                case (int)BaselineSystemTypes.System5_PackagedVAV:
                case (int)BaselineSystemTypes.System6_PackagedVAVPFP:
                case (int)BaselineSystemTypes.System7_VAV:
                case (int)BaselineSystemTypes.System8_VAVPFP:
                    {
                        return true;
                    }
                default:
                    return false;
            }
        }
        /// <summary>
        /// Turns a baseline system number into the label the spreadsheet template expects, for
        /// example System3_PSZ_AC becomes "System 3 - PSZ-AC".
        /// </summary>
        public static string BaselineSystemTypeToString(int BLType)
        {
            // Starts empty so that a number outside System 1 to System 10 returns "" and does not
            // throw.
            string baselineType = "";
            switch (BLType)
            {
                case (int)BaselineSystemTypes.System1_PTAC:
                    {
                        baselineType = "System 1 - PTAC";
                        break;
                    }
                case (int)BaselineSystemTypes.System2_PTHP:
                    {
                        baselineType = "System 2 - PTHP";
                        break;
                    }
                case (int)BaselineSystemTypes.System3_PSZ_AC:
                    {
                        baselineType = "System 3 - PSZ-AC";
                        break;
                    }
                case (int)BaselineSystemTypes.System4_PSZ_HP:
                    {
                        baselineType = "System 4 - PSZ-HP";
                        break;
                    }
                case (int)BaselineSystemTypes.System5_PackagedVAV:
                    {
                        baselineType = "System 5 - Packaged VAV with Reheat";
                        break;
                    }
                case (int)BaselineSystemTypes.System6_PackagedVAVPFP:
                    {
                        baselineType = "System 6 - Packaged VAV with PFP Boxes";
                        break;
                    }
                case (int)BaselineSystemTypes.System7_VAV:
                    {
                        baselineType = "System 7 - VAV with Reheat";
                        break;
                    }
                case (int)BaselineSystemTypes.System8_VAVPFP:
                    {
                        baselineType = "System 8 - VAV with PFP Boxes";
                        break;
                    }
                // System 9 and System 10 deliberately share the same label text; only the leading
                // number tells them apart.
                case (int)BaselineSystemTypes.System9_HVAC:
                    {
                        baselineType = "System 9 - Heating and Ventilation";
                        break;
                    }
                case (int)BaselineSystemTypes.System10_HVAC:
                    {
                        baselineType = "System 10 - Heating and Ventilation";
                        break;
                    }
            }
            return baselineType;
        }
        #endregion
        #region NPOData
        #region ExcelString
        /// <summary>
        /// Maps a 1-based index to a single capital letter, used as a spreadsheet column name: 1
        /// gives "A", 3 gives "C", 26 gives "Z".
        /// </summary>
        public static string IntegerToCapital(int number)
        {
            // 64 is the code just before 'A', so the result is a letter only for 1 to 26. A value
            // of 0 gives "@", and 27 and above give non-letter characters; there is no two-letter
            // column such as "AA".
            char character = (char)(64 + number);
            return character.ToString();
        }
        /// <summary>
        /// Converts a lighting space type from the older enum into the exact label text used by the
        /// 2009 spreadsheet template.
        /// </summary>
        public static string LightingSpaceTypeEnumToExcelString_2009(LightingSpaceType type)
        {
            // Starts empty, so NONE, INVALID and any enum value without a case below all return
            // "".
            string output = "";

            // The labels must match the template's list text character for character, including
            // hyphens, slashes and apostrophes, or the spreadsheet will not recognise the space
            // type.
            switch (type)
            {
                // NONE and INVALID are listed explicitly to return "", leaving the template cell
                // blank rather than holding a label.
                case LightingSpaceType.NONE:
                    {
                        output = "";
                        break;
                    }
                case LightingSpaceType.INVALID:
                    {
                        output = "";
                        break;
                    }
                case LightingSpaceType.OFFICE_ENCLOSED:
                    {
                        output = "Office-Enclosed";
                        break;
                    }
                case LightingSpaceType.OFFICE_OPENPLAN:
                    {
                        output = "Office-Open Plan";
                        break;
                    }
                case LightingSpaceType.CONFERENCE_MULTIPURPOSE:
                    {
                        output = "Conference/Meeting/Multipurpose";
                        break;
                    }
                case LightingSpaceType.CLASS_LECTURE:
                    {
                        output = "Classroom/Lecture/Training";
                        break;
                    }
                case LightingSpaceType.CLASS_LECTURE_PENITENTIARY:
                    {
                        output = "Classroom/Lecture/Training-Penitentiary";
                        break;
                    }
                case LightingSpaceType.LOBBY:
                    {
                        output = "Lobby";
                        break;
                    }
                case LightingSpaceType.LOBBY_HOTEL:
                    {
                        output = "Lobby-Hotel";
                        break;
                    }
                case LightingSpaceType.LOBBY_PERFORMINGARTSTHEATER:
                    {
                        output = "Lobby-Performing Arts Theater";
                        break;
                    }
                case LightingSpaceType.LOBBY_THEATER:
                    {
                        output = "Lobby-Motion Picture Theater";
                        break;
                    }
                case LightingSpaceType.AUDIENCESEATING:
                    {
                        output = "Audience/Seating Area";
                        break;
                    }
                case LightingSpaceType.AUDIENCESEATING_GYMNASIUM:
                    {
                        output = "Audience/Seating-Gymnasium";
                        break;
                    }
                case LightingSpaceType.AUDIENCESEATING_GYMEXERCISE:
                    {
                        output = "Audience/Seating-Exercise Center";
                        break;
                    }
                case LightingSpaceType.AUDIENCESEATING_CONVENTIONCENTER:
                    {
                        output = "Audience/Seating-Convention Center";
                        break;
                    }
                case LightingSpaceType.AUDIENCESEATING_PENITENTIARY:
                    {
                        output = "Audience/Seating-Penitentiary";
                        break;
                    }
                case LightingSpaceType.AUDIENCESEATING_RELIGIOUS:
                    {
                        output = "Audience/Seating-Religious Buildings";
                        break;
                    }
                case LightingSpaceType.AUDIENCESEATING_SPORTSARENA:
                    {
                        output = "Audience/Seating-Sports Arena";
                        break;
                    }
                case LightingSpaceType.AUDIENCESEATING_PERFORMINGARTSTHEATER:
                    {
                        output = "Audience/Seating-Performing Arts Theater";
                        break;
                    }
                case LightingSpaceType.AUDIENCESEATING_THEATER:
                    {
                        output = "Audience/Seating-Motion Picture Theater";
                        break;
                    }
                case LightingSpaceType.AUDIENCESEATING_TRANSPORTATION:
                    {
                        output = "Audience/Seating-Transportation";
                        break;
                    }
                case LightingSpaceType.ATRIUM_FIRST3FLOORS:
                    {
                        output = "Atrium-First Three Floors";
                        break;
                    }
                case LightingSpaceType.ATRIUM_EACHADDITIONALFLOOR:
                    {
                        output = "Atrium-Each Additional Floor";
                        break;
                    }
                case LightingSpaceType.LOUNGE_RECREATION:
                    {
                        output = "Lounge/Recreation";
                        break;
                    }
                case LightingSpaceType.LOUNGE_RECREATION_HOSPITAL:
                    {
                        output = "Lounge/Recreation-Hospital";
                        break;
                    }
                case LightingSpaceType.DININGAREA:
                    {
                        output = "Dining Area";
                        break;
                    }
                case LightingSpaceType.DININGAREA_PENITENTIARY:
                    {
                        output = "Dining Area-Penitentiary";
                        break;
                    }
                case LightingSpaceType.DINING_HOTEL:
                    {
                        output = "Dining Area-Hotel";
                        break;
                    }
                case LightingSpaceType.DINING_MOTEL:
                    {
                        output = "Dining Area-Motel";
                        break;
                    }
                case LightingSpaceType.DINING_BAR_LOUNGELEISUREDINING:
                    {
                        output = "Dining Area-Bar Lounge/Leisure Dining";
                        break;
                    }
                case LightingSpaceType.DINING_FAMILY:
                    {
                        output = "Dining Area-Family Dining";
                        break;
                    }
                case LightingSpaceType.FOOD_PREPARATION:
                    {
                        output = "Food Preparation";
                        break;
                    }
                case LightingSpaceType.LAB:
                    {
                        output = "Laboratory";
                        break;
                    }
                case LightingSpaceType.RESTROOMS:
                    {
                        output = "Restrooms";
                        break;
                    }
                case LightingSpaceType.DRESSING_LOCKER_FITTING:
                    {
                        output = "Dressing/Locker/Fitting Room";
                        break;
                    }
                case LightingSpaceType.CORRIDOR_TRANSITION:
                    {
                        output = "Corridor/Transition";
                        break;
                    }
                case LightingSpaceType.CORRIDOR_TRANSITION_HOSPITAL:
                    {
                        output = "Corridor/Transition-Hospital";
                        break;
                    }
                case LightingSpaceType.CORRIDOR_TRANSITION_MANUFACTURING:
                    {
                        output = "Corridor/Transition-Manufacturing Facility";
                        break;
                    }
                case LightingSpaceType.STAIRS_ACTIVE:
                    {
                        output = "Stairs-Active";
                        break;
                    }
                case LightingSpaceType.STORAGE_ACTIVE:
                    {
                        output = "Active Storage";
                        break;
                    }
                case LightingSpaceType.STORAGE_ACTIVE_HOSPITAL:
                    {
                        output = "Active Storage-Hospital";
                        break;
                    }
                case LightingSpaceType.STORAGE_INACTIVE:
                    {
                        output = "Inactive Storage";
                        break;
                    }
                case LightingSpaceType.STORAGE_INACTIVE_MUSEUM:
                    {
                        output = "Inactive Storage-Museum";
                        break;
                    }
                case LightingSpaceType.ELEC_MECH:
                    {
                        output = "Electrical/Mechanical";
                        break;
                    }
                case LightingSpaceType.WORKSHOP:
                    {
                        output = "Workshop";
                        break;
                    }
                case LightingSpaceType.SALES:
                    {
                        output = "Sales Area";
                        break;
                    }
                case LightingSpaceType.GYM_PLAYINGAREA:
                    {
                        output = "Gymnasium/Exercise Center-Playing Area";
                        break;
                    }
                case LightingSpaceType.GYM_EXERCISEAREA:
                    {
                        output = "Gymnasium/Exercise Center-Exercise Area";
                        break;
                    }
                case LightingSpaceType.COURTROOM:
                    {
                        output = "Courtroom";
                        break;
                    }
                case LightingSpaceType.CONFINEMENTCELLS:
                    {
                        output = "Confinement Cells";
                        break;
                    }
                case LightingSpaceType.JUDGESCHAMBERS:
                    {
                        output = "Judges' Chambers";
                        break;
                    }
                case LightingSpaceType.FIRESTATION_ENGINEROOM:
                    {
                        output = "Fire Stations-Engine Room";
                        break;
                    }
                case LightingSpaceType.FIRESTATION_SLEEPINGQUARTERS:
                    {
                        output = "Fire Stations-Sleeping Quarters";
                        break;
                    }
                case LightingSpaceType.POSTOFFICE_SORTINGAREA:
                    {
                        output = "Post Office-Sorting Area";
                        break;
                    }
                case LightingSpaceType.CONVENTIONCENTER_EXHIBITSPACE:
                    {
                        output = "Convention Center-Exhibit Space";
                        break;
                    }
                case LightingSpaceType.LIBRARY_CARDFILE_CATALOGING:
                    {
                        output = "Library-Card File and Cataloging";
                        break;
                    }
                case LightingSpaceType.LIBRARY_STACKS:
                    {
                        output = "Library-Stacks";
                        break;
                    }
                case LightingSpaceType.LIBRARY_READINGAREA:
                    {
                        output = "Library-Reading Area";
                        break;
                    }
                case LightingSpaceType.HOSPITAL_EMERGENCY:
                    {
                        output = "Hospital-Emergency";
                        break;
                    }
                case LightingSpaceType.HOSPITAL_RECOVERY:
                    {
                        output = "Hospital-Recovery";
                        break;
                    }
                case LightingSpaceType.HOSPITAL_NURSERSTATION:
                    {
                        output = "Hospital-Nurses' Station";
                        break;
                    }
                case LightingSpaceType.HOSPITAL_EXAMTREATMENT:
                    {
                        output = "Hospital-Exam/Treatment";
                        break;
                    }
                case LightingSpaceType.HOSPITAL_PHARMACY:
                    {
                        output = "Hospital-Pharmacy";
                        break;
                    }
                case LightingSpaceType.HOSPITAL_PATIENTROOM:
                    {
                        output = "Hospital-Patient Room";
                        break;
                    }
                case LightingSpaceType.HOSPITAL_OPERATINGROOM:
                    {
                        output = "Hospital-Operating Room";
                        break;
                    }
                // The member name and the label text differ here; the template receives
                // "Hospital-Nursery" for this member.
                case LightingSpaceType.HOSPITAL_AUDIENCESEATING:
                    {
                        output = "Hospital-Nursery";
                        break;
                    }
                case LightingSpaceType.HOSPITAL_MEDICALSUPPLY:
                    {
                        output = "Hospital-Medical Supply";
                        break;
                    }
                case LightingSpaceType.HOSPITAL_PHYSICALTHERAPY:
                    {
                        output = "Hospital-Physical Therapy";
                        break;
                    }
                case LightingSpaceType.HOSPITAL_RADIOLOGY:
                    {
                        output = "Hospital-Radiology";
                        break;
                    }
                case LightingSpaceType.HOSPITAL_LAUNDRYWASHING:
                    {
                        output = "Hospital-Laundry Washing";
                        break;
                    }
                case LightingSpaceType.AUTOMOTIVE_SERVICEREPAIR:
                    {
                        output = "Automotive-Service/Repair";
                        break;
                    }
                // This label carries a trailing space, and it has to stay so the text still equals
                // the template's own entry.
                case LightingSpaceType.MANUFACTURING_LOWBAY:
                    {
                        output = "Manufacturing-Low Bay ";
                        break;
                    }
                case LightingSpaceType.MANUFACTURING_HIGHBAY:
                    {
                        output = "Manufacturing-High Bay";
                        break;
                    }
                case LightingSpaceType.MANUFACTURING_DETAILEDMANUFACTURING:
                    {
                        output = "Manufacturing-Detailed Manufacturing";
                        break;
                    }
                case LightingSpaceType.MANUFACTURING_EQUIPMENTROOM:
                    {
                        output = "Manufacturing-Equipment Room";
                        break;
                    }
                case LightingSpaceType.MANUFACTURING_CONTROLROOM:
                    {
                        output = "Manufacturing-Control Room";
                        break;
                    }
                case LightingSpaceType.HOTEL_MOTEL_GUESTROOMS:
                    {
                        output = "Hotel/Motel Guest Rooms";
                        break;
                    }
                case LightingSpaceType.DORM_LIVINGQUARTERS:
                    {
                        output = "Dormitory-Living Quarters";
                        break;
                    }
                case LightingSpaceType.MUSEUM_GENERALEXHIBITION:
                    {
                        output = "Museum-General Exhibition";
                        break;
                    }
                case LightingSpaceType.MUSEUM_RESTORATION:
                    {
                        output = "Museum-Restoration";
                        break;
                    }
                case LightingSpaceType.BANK_BANKINGACTIVITYAREA:
                    {
                        output = "Bank/Office-Banking Activity Area";
                        break;
                    }
                case LightingSpaceType.RELIGIOUS_WORSHIPPULPITCHOIR:
                    {
                        output = "Religious Buildings-Worship Pulpit, Choir";
                        break;
                    }
                case LightingSpaceType.RELIGIOUS_FELLOWSHIPHALL:
                    {
                        output = "Religious Buildings-Fellowship Hall";
                        break;
                    }
                case LightingSpaceType.RETAIL_SALESAREA:
                    {
                        output = "Retail-Sales Area";
                        break;
                    }
                case LightingSpaceType.RETAIL_MALLCONCOURSE:
                    {
                        output = "Retail-Mall Concourse";
                        break;
                    }
                case LightingSpaceType.SPORTSARENA_RINGSPORTSARENA:
                    {
                        output = "Sports Arena-Ring Sports Area";
                        break;
                    }
                case LightingSpaceType.SPORTSARENA_COURTSPORTSARENA:
                    {
                        output = "Sports Arena-Court Sports Area";
                        break;
                    }
                case LightingSpaceType.SPORTSARENA_INDOORPLAYINGFIELDAREA:
                    {
                        output = "Sports Arena-Indoor Playing Field Area";
                        break;
                    }
                case LightingSpaceType.WAREHOUSE_FINEMATERIALSTORAGE:
                    {
                        output = "Warehouse-Fine Material Storage";
                        break;
                    }
                case LightingSpaceType.WAREHOUSE_MEDIUMBULKYSTORAGE:
                    {
                        output = "Warehouse-Medium/Bulky Material Storage";
                        break;
                    }
                case LightingSpaceType.PARKINGAREA_GARAGEAREA:
                    {
                        output = "Parking Garage-Garage Area";
                        break;
                    }
                case LightingSpaceType.TRANSPORTATION_AIRPORTCONCOURSE:
                    {
                        output = "Transportation-Airport-Concourse";
                        break;
                    }
                case LightingSpaceType.TRANSPORTATION_AIRTRAINBUSBAGGAGE:
                    {
                        output = "Transportation-Air/Train/Bus-Baggage Area";
                        break;
                    }
                case LightingSpaceType.TRANSPORT_TERMINAL_TICKETCOUNTER:
                    {
                        output = "Transportation-Terminal-Ticket Counter";
                        break;
                    }
            }

            return output;
        }
        /// <summary>
        /// Converts a lighting space type from the 2010 enum into the label text used by the v4
        /// spreadsheet template.
        /// </summary>
        public static string LightingSpaceTypeEnumToExcelString_v4(LightingSpaceType2010 type)
        {
            // Starts empty, so NONE, INVALID and any enum value without a case below all return
            // "".
            string output = "";

            // These labels follow the v4 template's exact spelling, spacing and punctuation. That
            // covers the double spaces, trailing spaces and em dashes, so keep each string exactly
            // as the template holds it when editing.
            switch (type)
            {
                case LightingSpaceType2010.NONE:
                    output = "";
                    break;
                case LightingSpaceType2010.INVALID:
                    output = "";
                    break;
                case LightingSpaceType2010.ATRIUM_FIRST40FT:
                    output = "Atrium - first 40 ft (13 m) in height";
                    break;
                case LightingSpaceType2010.ATRIUM_ABOVE40FT:
                    output = "Atirum - height above 40 ft (13 m)";
                    break;
                case LightingSpaceType2010.AUDIENCE_AUDITORIUM:
                    output = "Audience/seating  - auditorium";
                    break;
                case LightingSpaceType2010.AUDIENCE_PERFORMING:
                    output = "Audience/seating  - performing arts theater";
                    break;
                case LightingSpaceType2010.AUDIENCE_MOTIONPICTURE:
                    output = "Audience/seating  - motion picture theater";
                    break;
                case LightingSpaceType2010.CLASSROOM:
                    output = "Classroom/lecture/training";
                    break;
                case LightingSpaceType2010.CONFERENCE:
                    output = "Conference/meeting/multipurpose";
                    break;
                case LightingSpaceType2010.CORRIDOR:
                    output = "Corridor/transition";
                    break;
                // DINING maps to "", so a plain dining zone leaves the template cell blank, just
                // like NONE does.
                case LightingSpaceType2010.DINING:
                    output = "";
                    break;
                case LightingSpaceType2010.DINING_BAR:
                    output = "Dining area - bar lounge/leisure dining";
                    break;
                case LightingSpaceType2010.DINING_FAMILY:
                    output = "Dining area - family dining";
                    break;
                case LightingSpaceType2010.DRESSROOM:
                    output = "Dressing/fitting room: performing arts theater";
                    break;
                case LightingSpaceType2010.ELEC_MECH:
                    output = "Electrical/mechanical";
                    break;
                case LightingSpaceType2010.FOOD:
                    output = "Food preparation";
                    break;
                case LightingSpaceType2010.LAB_CLASSROOM:
                    output = "Laboratory - classroom";
                    break;
                case LightingSpaceType2010.LAB_MEDICAL:
                    output = "Laboratory - medical/industrial/research";
                    break;
                case LightingSpaceType2010.LOBBY:
                    output = "Lobby";
                    break;
                case LightingSpaceType2010.LOBBY_ELEVATOR:
                    output = "Lobby- elevator";
                    break;
                case LightingSpaceType2010.LOBBY_PERFORMING:
                    output = "Lobby - performing arts theater";
                    break;
                case LightingSpaceType2010.LOBBY_MOTIONPICTURE:
                    output = "Lobby - motion picture theater";
                    break;
                case LightingSpaceType2010.LOCKERROOM:
                    output = "Locker room";
                    break;
                case LightingSpaceType2010.LOUNGE:
                    output = "Lounge/recreation";
                    break;
                case LightingSpaceType2010.OFFICE_ENCLOSED:
                    output = "Office - enclosed";
                    break;
                case LightingSpaceType2010.OFFICE_OPENPLAN:
                    output = "Office - open plan";
                    break;
                case LightingSpaceType2010.RESTROOM:
                    output = "Restrooms";
                    break;
                case LightingSpaceType2010.SALES:
                    output = "Sales area";
                    break;
                case LightingSpaceType2010.STAIRWAY:
                    output = "Stairway";
                    break;
                case LightingSpaceType2010.STORAGE:
                    output = "Storage";
                    break;
                case LightingSpaceType2010.WORKSHOP:
                    output = "Workshop";
                    break;
                case LightingSpaceType2010.AUTOMOTIVE:
                    output = "Automotive - service/repair";
                    break;
                case LightingSpaceType2010.BANK:
                    output = "Bank/office - banking activity area";
                    break;
                case LightingSpaceType2010.CONVENTION_AUDIENCE:
                    output = "Convention center - audience seating";
                    break;
                case LightingSpaceType2010.CONVENTION_EXHIBIT:
                    output = "Convention center - exhibit space";
                    break;
                case LightingSpaceType2010.POLICE_COURTROOM:
                    output = "Court/police/penitentiary - courtroom";
                    break;
                case LightingSpaceType2010.POLICE_CELLS:
                    output = "Court/police/penitentiary -  confinement cells";
                    break;
                case LightingSpaceType2010.POLICE_JUDGE:
                    output = "Court/police/penitentiary -  judges' chambers";
                    break;
                case LightingSpaceType2010.PENITENTIARY_AUDIENCE:
                    output = "Penitentiary audience seating";
                    break;
                case LightingSpaceType2010.PENITENTIARY_CLASSROOM:
                    output = "Penitentiary classroom";
                    break;
                case LightingSpaceType2010.PENITENTIARY_DINING:
                    output = "Penitentiary dining";
                    break;
                case LightingSpaceType2010.DORMITORY:
                    output = "Dormitory - living quarters";
                    break;
                case LightingSpaceType2010.FIRE_ENGINE:
                    output = "Fire station - engine room";
                    break;
                case LightingSpaceType2010.FIRE_SLEEPING:
                    output = "Fire station - sleeping quarters";
                    break;
                case LightingSpaceType2010.FITNESS_FITNESS:
                    output = "Gym/fitness center - fitness area";
                    break;
                case LightingSpaceType2010.GYMNASIUM_FITNESS_AUDIENCE:
                    output = "Gymnasium audience seating";
                    break;
                case LightingSpaceType2010.GYMNASIUM_FITNESS_PLAYING:
                    output = "Gymnasium/fitness center - playing area";
                    break;
                case LightingSpaceType2010.HOSPITAL_CORRIDOR:
                    output = "Hospital - corridor/transition";
                    break;
                case LightingSpaceType2010.HOSPITAL_EMERGENCY:
                    output = "Hospital - emergency";
                    break;
                case LightingSpaceType2010.HOSPITAL_EXAM:
                    output = "Hospital - exam/treatment";
                    break;
                case LightingSpaceType2010.HOSPITAL_LAUNDRY:
                    output = "Hospital - laundry/washing";
                    break;
                case LightingSpaceType2010.HOSPITAL_LOUNGE:
                    output = "Hospital - lounge/recreation";
                    break;
                case LightingSpaceType2010.HOSPITAL_MEDICAL:
                    output = "Hospital - medical supply";
                    break;
                case LightingSpaceType2010.HOSPITAL_NURSERY:
                    output = "Hospital - nursery";
                    break;
                case LightingSpaceType2010.HOSPITAL_NURSESSTATION:
                    output = "Hospital - nurses' station";
                    break;
                case LightingSpaceType2010.HOSPITAL_OPERATING:
                    output = "Hospital - operating room";
                    break;
                case LightingSpaceType2010.HOSPITAL_PATIENT:
                    output = "Hospital - patient room";
                    break;
                case LightingSpaceType2010.HOSPITAL_PHARMACY:
                    output = "Hospital - pharmacy";
                    break;
                case LightingSpaceType2010.HOSPITAL_PHYTHERAPY:
                    output = "Hospital - physical therapy";
                    break;
                case LightingSpaceType2010.HOSPITAL_RADIOLOGY:
                    output = "Hospital - radiology/imaging";
                    break;
                case LightingSpaceType2010.HOSPITAL_RECOVERY:
                    output = "Hospital - recovery";
                    break;
                case LightingSpaceType2010.HOTEL_DINING:
                    output = "Hotel dining";
                    break;
                case LightingSpaceType2010.HOTEL_GUESTROOM:
                    output = "Hotel guest rooms";
                    break;
                case LightingSpaceType2010.HOTEL_LOBBY:
                    output = "Hotel lobby";
                    break;
                case LightingSpaceType2010.MOTEL_DINING:
                    output = "Highway lodging dining";
                    break;
                case LightingSpaceType2010.MOTEL_GUESTROOM:
                    output = "Highway lodging guest rooms";
                    break;
                case LightingSpaceType2010.LIBRARY_CARD:
                    output = "Library - card file and cataloging";
                    break;
                case LightingSpaceType2010.LIBRARY_READING:
                    output = "Library - reading area";
                    break;
                case LightingSpaceType2010.LIBRARY_STACK:
                    output = "Library - stacks";
                    // Several of the manufacturing, museum, religious, retail, sports and
                    // transportation labels end in a space, which is part of the text being
                    // matched.
                    break;
                case LightingSpaceType2010.MANUFACTURING_CORRIDOR:
                    output = "Manufacturing - corridor/transition ";
                    break;
                case LightingSpaceType2010.MANUFACTURING_DETAILED:
                    output = "Manufacturing - detailed manufacturing ";
                    break;
                case LightingSpaceType2010.MANUFACTURING_EQUIPMENT:
                    output = "Manufacturing - equipment room ";
                    break;
                case LightingSpaceType2010.MANUFACTURING_XHIGH:
                    output = "Manufacturing - extra high bay ";
                    break;
                case LightingSpaceType2010.MANUFACTURING_HIGH:
                    output = "Manufacturing - high bay ";
                    break;
                case LightingSpaceType2010.MANUFACTURING_LOW:
                    output = "Manufacturing - low bay ";
                    break;
                case LightingSpaceType2010.MUSEUM_GENERAL:
                    output = "Museum - general exhibition ";
                    break;
                case LightingSpaceType2010.MUSEUM_RESTORATION:
                    output = "Museum - restoration";
                    break;
                case LightingSpaceType2010.PARKING_GARAGE:
                    output = "Parking garage - garage area";
                    break;
                case LightingSpaceType2010.POST_OFFICE:
                    output = "Post office - sorting area";
                    break;
                case LightingSpaceType2010.RELIGIOUS_AUDIANCE:
                    output = "Religious buildings - audience seating ";
                    break;
                case LightingSpaceType2010.RELIGIOUS_FELLOWSHIP:
                    output = "Religious buildings - fellowship hall ";
                    break;
                case LightingSpaceType2010.RELIGOIUS_WORSHIP_PULPIT_CHOIR:
                    output = "Religious buildings - worship pulpit, choir";
                    break;
                case LightingSpaceType2010.RETAIL_DRESSINGROOM:
                    output = "Retail - dressing/fitting room ";
                    break;
                case LightingSpaceType2010.RETAIL_MALL:
                    output = "Retail - mall concourse ";
                    break;
                case LightingSpaceType2010.RETAIL_SALESAREA:
                    // The section reference is part of the template's own label, so it stays
                    // inside the string.
                    output = "Retail - sales area (see 9.6.3(c) for accent ltg)";
                    break;
                case LightingSpaceType2010.SPORTS_RING_AUDIANCE:
                    output = "Sports arena - audience seating ";
                    break;
                case LightingSpaceType2010.SPORTS_RING_COURTSPORT_4:
                    output = "Sports arena - court sports arena—class 4 ";
                    break;
                case LightingSpaceType2010.SPORTS_RING_COURTSPORT_3:
                    output = "Sports arena - court sports arena—class 3 ";
                    break;
                case LightingSpaceType2010.SPORTS_RING_COURTSPORT_2:
                    output = "Sports arena - court sports arena—class 2 ";
                    break;
                case LightingSpaceType2010.SPORTS_RING_COURTSPORT_1:
                    output = "Sports arena - court sports arena—class 1 ";
                    break;
                case LightingSpaceType2010.SPORTS_RING_RINGSPORT:
                    output = "Sports arena - ring sports arena";
                    break;
                case LightingSpaceType2010.TRANSPORT_AIR_BAGGAGE:
                    output = "Transportation - air/train/bus—baggage area ";
                    break;
                case LightingSpaceType2010.TRANSPORT_AIR_CONCOURSE:
                    output = "Transportation - airport—concourse ";
                    break;
                case LightingSpaceType2010.TRANSPORT_AUDIENCE:
                    output = "Transportation - audience seating ";
                    break;
                case LightingSpaceType2010.TRANSPORT_TERMINAL_TICKET:
                    output = "Transportation - terminal—ticket counter";
                    break;
                // The member name and the label text differ here; WAREHOUSE_BULKY produces the
                // fine-material storage label.
                case LightingSpaceType2010.WAREHOUSE_BULKY:
                    output = "Warehouse - fine material storage";
                    break;
                case LightingSpaceType2010.WAREHOUSE_MEDIUM:
                    output = "Warehouse - medium/bulky material storage";
                    break;
            }
            return output;
        }
        #endregion Excel_String

        #endregion

    }
}
