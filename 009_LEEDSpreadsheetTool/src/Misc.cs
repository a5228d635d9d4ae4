/*
 * Maps integer and enum codes from the NPOData model to display text. HVAC baseline system numbers
 * become labels and a variable-flow flag, small integers become single capital letters, and two
 * lighting space-type enums each become exact label text. Every converter is a static switch that
 * reads no shared state, and any value without a case falls through to an empty string or false.
 * Separately, three public static fields hold an Excel application, a workbook and a destination
 * path as process-wide state that any caller can set and read, so whatever was assigned last is
 * what all code sees.
 */
using Excel = Microsoft.Office.Interop.Excel;
using System.Windows.Forms;
using System.IO;
using NPOData;
using LEEDSpreadsheetTool.Properties;

namespace LEEDSpreadsheetTool
{
    /// <summary>
    /// Static holder that is never instantiated, so the three fields below exist once for the whole
    /// process.
    /// </summary>
    public static class Misc
    {
        /// <summary>
        /// Shared Excel interop application. As a static reference it starts null and stays null
        /// until some caller assigns it, so readers cannot assume it is set.
        /// </summary>
        public static Excel.Application ExcelApp;
        /// <summary>
        /// Workbook kept beside ExcelApp. Nothing here checks that it belongs to that application,
        /// so a caller replacing one has to keep the other consistent itself.
        /// </summary>
        public static Excel.Workbook TheBook;
        /// <summary>
        /// Destination path kept as a plain string, with no validation or normalization in this
        /// class.
        /// </summary>
        public static string destinationPath;

        #region componentSystem
        /// <summary>
        /// Returns true only for the four VAV baseline members, systems 5 through 8. The other
        /// named systems and any int equal to none of those four members return false. The
        /// parameter is an int rather than the enum, so each case casts the enum member for the
        /// comparison.
        /// </summary>
        public static bool isVariableFlow(int BLType)
        {
            // The four true cases share one body by stacking their labels. Treating another system
            // as variable-flow means adding its label to this stack.
            switch (BLType)
            {
                // Because the comparison is against the cast numeric value, an int from any
                // source, such as a stored or parsed code, is judged by its number alone.
                case (int)BaselineSystemTypes.System5_PackagedVAV:
                case (int)BaselineSystemTypes.System6_PackagedVAVPFP:
                case (int)BaselineSystemTypes.System7_VAV:
                case (int)BaselineSystemTypes.System8_VAVPFP:
                    {
                        return true;
                    }
                // Covers systems 1–4, 9 and 10, and also any int that matches no member at all.
                default:
                    return false;
            }
        }
        /// <summary>
        /// Turns a baseline system code into its label in the form "System N - description". For
        /// example, the int value of System3_PSZ_AC gives "System 3 - PSZ-AC".
        /// </summary>
        public static string BaselineSystemTypeToString(int BLType)
        {
            // Starts empty and the switch has no default case, so an int matching none of the ten
            // members returns "" rather than throwing. Callers get the same result for an unknown
            // code as for a missing label.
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
                // Systems 5 and 7 both end "with Reheat", and 6 and 8 both end "with PFP Boxes".
                // Within each pair, only the word "Packaged" and the number tell them apart.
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
                // Systems 9 and 10 carry identical description text, so only the "System N" prefix
                // distinguishes their labels.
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
        /// Converts a 1-based index into one capital letter by offsetting from the character code
        /// just below 'A'. For example, 64 + 1 = 65 gives "A", 64 + 3 = 67 gives "C", and 64 + 26 =
        /// 90 gives "Z". There is no range check: 0 gives "@" and 27 gives "[", so only 1–26 yield
        /// a letter, and two-letter names such as "AA" are never produced.
        /// </summary>
        public static string IntegerToCapital(int number)
        {
            // Int-to-char casts are unchecked unless the project enables checked arithmetic. In
            // that case a negative sum wraps to a high UTF-16 code unit instead of throwing.
            char character = (char)(64 + number);
            return character.ToString();
        }
        /// <summary>
        /// Maps each LightingSpaceType member to a fixed label and returns it verbatim. Any match
        /// against spreadsheet content therefore depends on every character, including punctuation,
        /// apostrophes and spaces.
        /// </summary>
        public static string LightingSpaceTypeEnumToExcelString_2009(LightingSpaceType type)
        {
            // Fallback for any member without a case. An unlisted or newly added enum member
            // therefore yields "" silently instead of an error.
            string output = "";

            switch (type)
            {
                // Unassigned and Various both return "", the same as the fallback, so neither of
                // them names a space type.
                case LightingSpaceType.Unassigned:
                    {
                        output = "";
                        break;
                    }
                case LightingSpaceType.Various:
                    {
                        output = "";
                        break;
                    }
                // Labels in this method join a category and its qualifier with a bare hyphen and
                // no spaces ("Office-Enclosed"). This differs from the spaced " - " form used by
                // the v4 mapping, and new entries here should follow the hyphen form to stay
                // consistent.
                case LightingSpaceType.Office_Enclosed:
                    {
                        output = "Office-Enclosed";
                        break;
                    }
                case LightingSpaceType.Office_OpenPlan:
                    {
                        output = "Office-Open Plan";
                        break;
                    }
                case LightingSpaceType.ConferenceMeetingMultipurpose:
                    {
                        output = "Conference/Meeting/Multipurpose";
                        break;
                    }
                // The *_Default members map to the bare category name, while qualified variants
                // append "-Qualifier". For example, Classroom gives "Classroom/Lecture/Training"
                // and its penitentiary variant adds "-Penitentiary". The same pattern recurs for
                // Lobby, Lounge, Dining, Corridor and Storage.
                case LightingSpaceType.ClassroomLectureTraining_Default:
                    {
                        output = "Classroom/Lecture/Training";
                        break;
                    }
                case LightingSpaceType.ClassroomLectureTraining_Penitentiary:
                    {
                        output = "Classroom/Lecture/Training-Penitentiary";
                        break;
                    }
                case LightingSpaceType.Lobby_Default:
                    {
                        output = "Lobby";
                        break;
                    }
                case LightingSpaceType.Lobby_Hotel:
                    {
                        output = "Lobby-Hotel";
                        break;
                    }
                case LightingSpaceType.Lobby_PerformingArtsTheater:
                    {
                        output = "Lobby-Performing Arts Theater";
                        break;
                    }
                case LightingSpaceType.Lobby_MotionPictureTheater:
                    {
                        output = "Lobby-Motion Picture Theater";
                        break;
                    }
                // The default label keeps the word "Area" ("Audience/Seating Area"), but the
                // qualified variants drop it ("Audience/Seating-Gymnasium"). So these variant
                // labels are not simply the default label plus a suffix.
                case LightingSpaceType.AudienceSeatingArea_Default:
                    {
                        output = "Audience/Seating Area";
                        break;
                    }
                case LightingSpaceType.AudienceSeatingArea_Gymnasium:
                    {
                        output = "Audience/Seating-Gymnasium";
                        break;
                    }
                case LightingSpaceType.AudienceSeatingArea_ExerciseCenter:
                    {
                        output = "Audience/Seating-Exercise Center";
                        break;
                    }
                case LightingSpaceType.AudienceSeatingArea_ConventionCenter:
                    {
                        output = "Audience/Seating-Convention Center";
                        break;
                    }
                case LightingSpaceType.AudienceSeatingArea_Penitentiary:
                    {
                        output = "Audience/Seating-Penitentiary";
                        break;
                    }
                // Uses the plural "Religious Buildings", matching the Religious_* labels further
                // down.
                case LightingSpaceType.AudienceSeatingArea_ReligiousBuilding:
                    {
                        output = "Audience/Seating-Religious Buildings";
                        break;
                    }
                case LightingSpaceType.AudienceSeatingArea_SportsArena:
                    {
                        output = "Audience/Seating-Sports Arena";
                        break;
                    }
                case LightingSpaceType.AudienceSeatingArea_PerformingArtsTheater:
                    {
                        output = "Audience/Seating-Performing Arts Theater";
                        break;
                    }
                case LightingSpaceType.AudienceSeatingArea_MotionPictureTheater:
                    {
                        output = "Audience/Seating-Motion Picture Theater";
                        break;
                    }
                case LightingSpaceType.AudienceSeatingArea_Transportation:
                    {
                        output = "Audience/Seating-Transportation";
                        break;
                    }
                // The two atrium members are split by floor count, the first three floors versus
                // each additional floor, not by building type.
                case LightingSpaceType.Atrium_FirstThree:
                    {
                        output = "Atrium-First Three Floors";
                        break;
                    }
                case LightingSpaceType.Atrium_Additional:
                    {
                        output = "Atrium-Each Additional Floor";
                        break;
                    }
                case LightingSpaceType.LoungeRecreation_Default:
                    {
                        output = "Lounge/Recreation";
                        break;
                    }
                // In this enum a hospital lounge is a Lounge/Recreation variant. In the 2010 enum
                // it is a Hospital_ member instead.
                case LightingSpaceType.LoungeRecreation_Hospital:
                    {
                        output = "Lounge/Recreation-Hospital";
                        break;
                    }
                case LightingSpaceType.DiningArea_Default:
                    {
                        output = "Dining Area";
                        break;
                    }
                case LightingSpaceType.DiningArea_Penitentiary:
                    {
                        output = "Dining Area-Penitentiary";
                        break;
                    }
                case LightingSpaceType.DiningArea_Hotel:
                    {
                        output = "Dining Area-Hotel";
                        break;
                    }
                case LightingSpaceType.DiningArea_Motel:
                    {
                        output = "Dining Area-Motel";
                        break;
                    }
                case LightingSpaceType.DiningArea_BarLoungeLeisure:
                    {
                        output = "Dining Area-Bar Lounge/Leisure Dining";
                        break;
                    }
                case LightingSpaceType.DiningArea_Family:
                    {
                        output = "Dining Area-Family Dining";
                        break;
                    }
                case LightingSpaceType.FoodPreparation:
                    {
                        output = "Food Preparation";
                        break;
                    }
                case LightingSpaceType.Laboratory:
                    {
                        output = "Laboratory";
                        break;
                    }
                case LightingSpaceType.Restrooms:
                    {
                        output = "Restrooms";
                        break;
                    }
                case LightingSpaceType.DressingLockerFitting:
                    {
                        output = "Dressing/Locker/Fitting Room";
                        break;
                    }
                case LightingSpaceType.CorridorTransition_Default:
                    {
                        output = "Corridor/Transition";
                        break;
                    }
                // Hospital and manufacturing corridors are Corridor/Transition variants here. The
                // 2010 mapping lists them under their Hospital_ and Manufacturing_ categories
                // instead.
                case LightingSpaceType.CorridorTransition_Hospital:
                    {
                        output = "Corridor/Transition-Hospital";
                        break;
                    }
                case LightingSpaceType.CorridorTransition_Manufacturing:
                    {
                        output = "Corridor/Transition-Manufacturing Facility";
                        break;
                    }
                case LightingSpaceType.Stairs_Active:
                    {
                        output = "Stairs-Active";
                        break;
                    }
                // Storage labels put the qualifier first ("Active Storage", "Inactive Storage")
                // rather than after the category, then append "-Hospital" or "-Museum" for the
                // variants.
                case LightingSpaceType.StorageActive_Default:
                    {
                        output = "Active Storage";
                        break;
                    }
                case LightingSpaceType.StorageActive_Hospital:
                    {
                        output = "Active Storage-Hospital";
                        break;
                    }
                case LightingSpaceType.StorageInactive_Default:
                    {
                        output = "Inactive Storage";
                        break;
                    }
                case LightingSpaceType.StorageInactive_Museum:
                    {
                        output = "Inactive Storage-Museum";
                        break;
                    }
                case LightingSpaceType.ElectricalMechanical:
                    {
                        output = "Electrical/Mechanical";
                        break;
                    }
                case LightingSpaceType.Workshop:
                    {
                        output = "Workshop";
                        break;
                    }
                // SalesArea gives "Sales Area" while Retail_SalesArea further down gives
                // "Retail-Sales Area". The two members map to distinct labels.
                case LightingSpaceType.SalesArea:
                    {
                        output = "Sales Area";
                        break;
                    }
                case LightingSpaceType.GymnasiumExercise_PlayingArea:
                    {
                        output = "Gymnasium/Exercise Center-Playing Area";
                        break;
                    }
                case LightingSpaceType.GymnasiumExercise_ExerciseArea:
                    {
                        output = "Gymnasium/Exercise Center-Exercise Area";
                        break;
                    }
                // The three courthouse, police and penitentiary members return bare labels
                // ("Courtroom", "Confinement Cells", "Judges' Chambers") with no category prefix,
                // unlike most grouped members in this method.
                case LightingSpaceType.CourthousePolicePenitentiary_Courtroom:
                    {
                        output = "Courtroom";
                        break;
                    }
                case LightingSpaceType.CourthousePolicePenitentiary_ConfinementCells:
                    {
                        output = "Confinement Cells";
                        break;
                    }
                case LightingSpaceType.CourthousePolicePenitentiary_JudgesChambers:
                    {
                        output = "Judges' Chambers";
                        break;
                    }
                // Uses the plural "Fire Stations-" prefix, whereas the v4 mapping says "Fire
                // station - ".
                case LightingSpaceType.FireStation_EngineRoom:
                    {
                        output = "Fire Stations-Engine Room";
                        break;
                    }
                case LightingSpaceType.FireStation_SleepingQuarters:
                    {
                        output = "Fire Stations-Sleeping Quarters";
                        break;
                    }
                case LightingSpaceType.PostOffice_SortingArea:
                    {
                        output = "Post Office-Sorting Area";
                        break;
                    }
                case LightingSpaceType.ConventionCenter_ExhibitSpace:
                    {
                        output = "Convention Center-Exhibit Space";
                        break;
                    }
                case LightingSpaceType.Library_CardFileCataloging:
                    {
                        output = "Library-Card File and Cataloging";
                        break;
                    }
                case LightingSpaceType.Library_Stacks:
                    {
                        output = "Library-Stacks";
                        break;
                    }
                case LightingSpaceType.Library_ReadingArea:
                    {
                        output = "Library-Reading Area";
                        break;
                    }
                // Hospital labels all start with "Hospital-". Radiology is plain
                // "Hospital-Radiology" here, while the 2010 mapping says "radiology/imaging".
                case LightingSpaceType.Hospital_Emergency:
                    {
                        output = "Hospital-Emergency";
                        break;
                    }
                case LightingSpaceType.Hospital_Recovery:
                    {
                        output = "Hospital-Recovery";
                        break;
                    }
                case LightingSpaceType.Hospital_NursesStation:
                    {
                        output = "Hospital-Nurses' Station";
                        break;
                    }
                case LightingSpaceType.Hospital_ExamTreatment:
                    {
                        output = "Hospital-Exam/Treatment";
                        break;
                    }
                case LightingSpaceType.Hospital_Pharmacy:
                    {
                        output = "Hospital-Pharmacy";
                        break;
                    }
                case LightingSpaceType.Hospital_PatientRoom:
                    {
                        output = "Hospital-Patient Room";
                        break;
                    }
                case LightingSpaceType.Hospital_OperatingRoom:
                    {
                        output = "Hospital-Operating Room";
                        break;
                    }
                case LightingSpaceType.Hospital_Nursery:
                    {
                        output = "Hospital-Nursery";
                        break;
                    }
                case LightingSpaceType.Hospital_MedicalSupply:
                    {
                        output = "Hospital-Medical Supply";
                        break;
                    }
                case LightingSpaceType.Hospital_PhysicalTherapy:
                    {
                        output = "Hospital-Physical Therapy";
                        break;
                    }
                case LightingSpaceType.Hospital_Radiology:
                    {
                        output = "Hospital-Radiology";
                        break;
                    }
                case LightingSpaceType.Hospital_LaundryWashing:
                    {
                        output = "Hospital-Laundry Washing";
                        break;
                    }
                case LightingSpaceType.Automotive_ServiceRepair:
                    {
                        output = "Automotive-Service/Repair";
                        break;
                    }
                // This label ends with a trailing space, unlike its High Bay sibling. The space is
                // part of the returned text, so any exact comparison must include it.
                case LightingSpaceType.Manufacturing_LowBay:
                    {
                        output = "Manufacturing-Low Bay ";
                        break;
                    }
                case LightingSpaceType.Manufacturing_HighBay:
                    {
                        output = "Manufacturing-High Bay";
                        break;
                    }
                case LightingSpaceType.Manufacturing_DetailedManufacturing:
                    {
                        output = "Manufacturing-Detailed Manufacturing";
                        break;
                    }
                case LightingSpaceType.Manufacturing_EquipmentRoom:
                    {
                        output = "Manufacturing-Equipment Room";
                        break;
                    }
                case LightingSpaceType.Manufacturing_ControlRoom:
                    {
                        output = "Manufacturing-Control Room";
                        break;
                    }
                // Hotel and motel guest rooms share one member and one label here. The 2010
                // mapping separates hotel from highway-lodging guest rooms.
                case LightingSpaceType.HotelMotel_GuestRooms:
                    {
                        output = "Hotel/Motel Guest Rooms";
                        break;
                    }
                case LightingSpaceType.Dormitory_LivingQuarters:
                    {
                        output = "Dormitory-Living Quarters";
                        break;
                    }
                case LightingSpaceType.Museum_GeneralExhibition:
                    {
                        output = "Museum-General Exhibition";
                        break;
                    }
                case LightingSpaceType.Museum_Restoration:
                    {
                        output = "Museum-Restoration";
                        break;
                    }
                case LightingSpaceType.BankOffice_BankingActivityArea:
                    {
                        output = "Bank/Office-Banking Activity Area";
                        break;
                    }
                case LightingSpaceType.Religious_WorshipPulpitChoir:
                    {
                        // The comma is part of the label text ("Worship Pulpit, Choir"), so
                        // splitting results on commas would cut this label in two.
                        output = "Religious Buildings-Worship Pulpit, Choir";
                        break;
                    }
                case LightingSpaceType.Religious_FellowshipHall:
                    {
                        output = "Religious Buildings-Fellowship Hall";
                        break;
                    }
                case LightingSpaceType.Retail_SalesArea:
                    {
                        output = "Retail-Sales Area";
                        break;
                    }
                case LightingSpaceType.Retail_MallConcourse:
                    {
                        output = "Retail-Mall Concourse";
                        break;
                    }
                // Sports arena has three playing-area labels here. The 2010 mapping splits court
                // sports into four classes and adds audience seating.
                case LightingSpaceType.SportsArena_RingSports:
                    {
                        output = "Sports Arena-Ring Sports Area";
                        break;
                    }
                case LightingSpaceType.SportsArena_CourtSports:
                    {
                        output = "Sports Arena-Court Sports Area";
                        break;
                    }
                case LightingSpaceType.SportsArena_IndoorPlayingField:
                    {
                        output = "Sports Arena-Indoor Playing Field Area";
                        break;
                    }
                case LightingSpaceType.Warehouse_FineMaterialStorage:
                    {
                        output = "Warehouse-Fine Material Storage";
                        break;
                    }
                case LightingSpaceType.Warehouse_MediumBulkyMaterialStorage:
                    {
                        output = "Warehouse-Medium/Bulky Material Storage";
                        break;
                    }
                case LightingSpaceType.ParkingGarage_GarageArea:
                    {
                        output = "Parking Garage-Garage Area";
                        break;
                    }
                // Transportation labels chain two hyphens, for category, mode or place, and area,
                // e.g. "Transportation-Air/Train/Bus-Baggage Area".
                case LightingSpaceType.Transportation_AirportConcourse:
                    {
                        output = "Transportation-Airport-Concourse";
                        break;
                    }
                case LightingSpaceType.Transportation_AirTrainBusBaggageArea:
                    {
                        output = "Transportation-Air/Train/Bus-Baggage Area";
                        break;
                    }
                case LightingSpaceType.Transportation_TerminalTicketCounter:
                    {
                        output = "Transportation-Terminal-Ticket Counter";
                        break;
                    }
            }

            // Returns "" for Unassigned, Various and any member not listed above. Callers can only
            // read "" as "no type", never as a valid label.
            return output;
        }
        /// <summary>
        /// Does the same job for LightingSpaceType2010: each member becomes verbatim label text.
        /// These labels use lower case after the first word and a spaced " - " separator ("Office -
        /// enclosed"). Several also contain doubled or trailing spaces, em dashes or a
        /// parenthetical note, all of which are part of the returned string.
        /// </summary>
        public static string LightingSpaceTypeEnumToExcelString_v4(LightingSpaceType2010 type)
        {
            // Fallback for members without a case, so an unmatched member produces the same result
            // as Unassigned.
            string output = "";

            switch (type)
            {
                // Unassigned and Various give "", as they do in the 2009 mapping.
                case LightingSpaceType2010.Unassigned:
                    output = "";
                    break;
                case LightingSpaceType2010.Various:
                    output = "";
                    break;
                // Atrium is split by height here, the first 40 ft versus above 40 ft, rather than
                // by floors as in the 2009 enum.
                case LightingSpaceType2010.Atrium_First40ft:
                    output = "Atrium - first 40 ft (13 m) in height";
                    break;
                case LightingSpaceType2010.Atrium_Above40ft:
                    output = "Atirum - height above 40 ft (13 m)";
                    break;
                // The three audience-seating labels have two spaces before the hyphen, and these
                // spaces are returned exactly as written.
                case LightingSpaceType2010.AudienceSeatingAreaPerm_Auditorium:
                    output = "Audience/seating  - auditorium";
                    break;
                case LightingSpaceType2010.AudienceSeatingAreaPerm_PerformingArtsTheater:
                    output = "Audience/seating  - performing arts theater";
                    break;
                case LightingSpaceType2010.AudienceSeatingAreaPerm_MotionPictureTheater:
                    output = "Audience/seating  - motion picture theater";
                    break;
                case LightingSpaceType2010.ClassroomLectureTraining:
                    output = "Classroom/lecture/training";
                    break;
                case LightingSpaceType2010.ConferenceMeetingMultipurpose:
                    output = "Conference/meeting/multipurpose";
                    break;
                case LightingSpaceType2010.CorridorTransition:
                    output = "Corridor/transition";
                    break;
                // The plain DiningArea member returns "", just like Unassigned. Only its
                // bar-lounge and family sub-types produce a label.
                case LightingSpaceType2010.DiningArea:
                    output = "";
                    break;
                case LightingSpaceType2010.DiningArea_BarLoungeLeisureDining:
                    output = "Dining area - bar lounge/leisure dining";
                    break;
                case LightingSpaceType2010.DiningArea_FamilyDining:
                    output = "Dining area - family dining";
                    break;
                // This label attaches its qualifier with a colon instead of " - ". It is a
                // separate member from Retail_DressingFittingRoom and LockerRoom further down.
                case LightingSpaceType2010.DressingFittingRoomPerformingArtsTheater:
                    output = "Dressing/fitting room: performing arts theater";
                    break;
                case LightingSpaceType2010.ElectricalMechanical:
                    output = "Electrical/mechanical";
                    break;
                case LightingSpaceType2010.FoodPreparation:
                    output = "Food preparation";
                    break;
                // Laboratory has two sub-types here, classroom and medical/industrial/research,
                // whereas the 2009 enum has a single Laboratory member.
                case LightingSpaceType2010.Laboratory_Classrooms:
                    output = "Laboratory - classroom";
                    break;
                case LightingSpaceType2010.Laboratory_MedicalIndustrialResearch:
                    output = "Laboratory - medical/industrial/research";
                    break;
                case LightingSpaceType2010.Lobby:
                    output = "Lobby";
                    break;
                // This label has no space before the hyphen ("Lobby- elevator"), and it is
                // returned as written.
                case LightingSpaceType2010.Lobby_Elevator:
                    output = "Lobby- elevator";
                    break;
                case LightingSpaceType2010.Lobby_PerformingArtsTheater:
                    output = "Lobby - performing arts theater";
                    break;
                case LightingSpaceType2010.Lobby_MotionPictureTheater:
                    output = "Lobby - motion picture theater";
                    break;
                case LightingSpaceType2010.LockerRoom:
                    output = "Locker room";
                    break;
                case LightingSpaceType2010.LoungeRecreation:
                    output = "Lounge/recreation";
                    break;
                case LightingSpaceType2010.Office_Enclosed:
                    output = "Office - enclosed";
                    break;
                case LightingSpaceType2010.Office_OpenPlan:
                    output = "Office - open plan";
                    break;
                case LightingSpaceType2010.Restrooms:
                    output = "Restrooms";
                    break;
                case LightingSpaceType2010.SalesArea:
                    output = "Sales area";
                    break;
                case LightingSpaceType2010.Stairway:
                    output = "Stairway";
                    break;
                case LightingSpaceType2010.Storage:
                    output = "Storage";
                    break;
                case LightingSpaceType2010.Workshop:
                    output = "Workshop";
                    break;
                case LightingSpaceType2010.Automotive_ServiceRepair:
                    output = "Automotive - service/repair";
                    break;
                case LightingSpaceType2010.BankOffice_BankingActivityArea:
                    output = "Bank/office - banking activity area";
                    break;
                case LightingSpaceType2010.ConventionCenter_AudienceSeating:
                    output = "Convention center - audience seating";
                    break;
                case LightingSpaceType2010.ConventionCenter_ExhibitSpace:
                    output = "Convention center - exhibit space";
                    break;
                // Court labels use the short "Court/police/penitentiary" prefix. The
                // confinement-cell and judges'-chamber labels have two spaces after the hyphen.
                // The penitentiary seating, classroom and dining members drop the prefix entirely
                // (e.g. "Penitentiary dining").
                case LightingSpaceType2010.CourthousePoliceStationPenitentiary_Courtroom:
                    output = "Court/police/penitentiary - courtroom";
                    break;
                case LightingSpaceType2010.CourthousePoliceStationPenitentiary_ConfinementCells:
                    output = "Court/police/penitentiary -  confinement cells";
                    break;
                case LightingSpaceType2010.CourthousePoliceStationPenitentiary_JudgesChambers:
                    output = "Court/police/penitentiary -  judges' chambers";
                    break;
                case LightingSpaceType2010.CourthousePoliceStationPenitentiary_PenitentiaryAudienceSeating:
                    output = "Penitentiary audience seating";
                    break;
                case LightingSpaceType2010.CourthousePoliceStationPenitentiary_PenitentiaryClassroom:
                    output = "Penitentiary classroom";
                    break;
                case LightingSpaceType2010.CourthousePoliceStationPenitentiary_PenitentiaryDining:
                    output = "Penitentiary dining";
                    break;
                case LightingSpaceType2010.Dormitory_LivingQuarters:
                    output = "Dormitory - living quarters";
                    break;
                case LightingSpaceType2010.FireStation_EngineRoom:
                    output = "Fire station - engine room";
                    break;
                case LightingSpaceType2010.FireStation_SleepingQuarters:
                    output = "Fire station - sleeping quarters";
                    break;
                // Gym labels mix the "Gym/fitness center" and "Gymnasium/fitness center" prefixes.
                // The audience-seating member returns "Gymnasium audience seating" with no
                // separator at all.
                case LightingSpaceType2010.GymnasiumFitnessCenter_FitnessArea:
                    output = "Gym/fitness center - fitness area";
                    break;
                case LightingSpaceType2010.GymnasiumFitnessCenter_GymnasiumAudienceSeating:
                    output = "Gymnasium audience seating";
                    break;
                case LightingSpaceType2010.GymnasiumFitnessCenter_PlayingArea:
                    output = "Gymnasium/fitness center - playing area";
                    break;
                // Hospital corridor and lounge are Hospital_ members in this enum, unlike the 2009
                // enum, where they are variants of Corridor/Transition and Lounge/Recreation.
                case LightingSpaceType2010.Hospital_CorridorTransition:
                    output = "Hospital - corridor/transition";
                    break;
                case LightingSpaceType2010.Hospital_Emergency:
                    output = "Hospital - emergency";
                    break;
                case LightingSpaceType2010.Hospital_ExamTreatment:
                    output = "Hospital - exam/treatment";
                    break;
                case LightingSpaceType2010.Hospital_LaundryWashing:
                    output = "Hospital - laundry/washing";
                    break;
                case LightingSpaceType2010.Hospital_LoungeRecreation:
                    output = "Hospital - lounge/recreation";
                    break;
                case LightingSpaceType2010.Hospital_MedicalSupply:
                    output = "Hospital - medical supply";
                    break;
                case LightingSpaceType2010.Hospital_Nursery:
                    output = "Hospital - nursery";
                    break;
                case LightingSpaceType2010.Hospital_NursesStation:
                    output = "Hospital - nurses' station";
                    break;
                case LightingSpaceType2010.Hospital_OperatingRoom:
                    output = "Hospital - operating room";
                    break;
                case LightingSpaceType2010.Hospital_PatientRoom:
                    output = "Hospital - patient room";
                    break;
                case LightingSpaceType2010.Hospital_Pharmacy:
                    output = "Hospital - pharmacy";
                    break;
                case LightingSpaceType2010.Hospital_PhysicalTherapy:
                    output = "Hospital - physical therapy";
                    break;
                case LightingSpaceType2010.Hospital_RadiologyImaging:
                    output = "Hospital - radiology/imaging";
                    break;
                case LightingSpaceType2010.Hospital_Recovery:
                    output = "Hospital - recovery";
                    break;
                // Hotel and highway-lodging labels have no " - " separator, and the
                // HotelHighwayLodging_ member prefix does not appear in the text.
                case LightingSpaceType2010.HotelHighwayLodging_HotelDining:
                    output = "Hotel dining";
                    break;
                case LightingSpaceType2010.HotelHighwayLodging_HotelGuestRooms:
                    output = "Hotel guest rooms";
                    break;
                case LightingSpaceType2010.HotelHighwayLodging_HotelLobby:
                    output = "Hotel lobby";
                    break;
                case LightingSpaceType2010.HotelHighwayLodging_HighwayLodgingDining:
                    output = "Highway lodging dining";
                    break;
                case LightingSpaceType2010.HotelHighwayLodging_HighwayLodgingGuestRooms:
                    output = "Highway lodging guest rooms";
                    break;
                case LightingSpaceType2010.Library_CardFileCataloging:
                    output = "Library - card file and cataloging";
                    break;
                case LightingSpaceType2010.Library_ReadingArea:
                    output = "Library - reading area";
                    break;
                case LightingSpaceType2010.Library_Stacks:
                    output = "Library - stacks";
                    break;
                // Several labels from here down end with a trailing space, including
                // manufacturing, museum, religious, retail, sports and transportation entries. The
                // space is part of the returned string, so exact matches must include it.
                case LightingSpaceType2010.Manufacturing_CorridorTransition:
                    output = "Manufacturing - corridor/transition ";
                    break;
                case LightingSpaceType2010.Manufacturing_DetailedManufacturing:
                    output = "Manufacturing - detailed manufacturing ";
                    break;
                case LightingSpaceType2010.Manufacturing_EquipmentRoom:
                    output = "Manufacturing - equipment room ";
                    break;
                case LightingSpaceType2010.Manufacturing_ExtraHighBay:
                    output = "Manufacturing - extra high bay ";
                    break;
                case LightingSpaceType2010.Manufacturing_HighBay:
                    output = "Manufacturing - high bay ";
                    break;
                case LightingSpaceType2010.Manufacturing_LowBay:
                    output = "Manufacturing - low bay ";
                    break;
                case LightingSpaceType2010.Museum_GeneralExhibition:
                    output = "Museum - general exhibition ";
                    break;
                case LightingSpaceType2010.Museum_Restoration:
                    output = "Museum - restoration";
                    break;
                case LightingSpaceType2010.ParkingGarage_GarageArea:
                    output = "Parking garage - garage area";
                    break;
                case LightingSpaceType2010.PostOffice_SortingArea:
                    output = "Post office - sorting area";
                    break;
                case LightingSpaceType2010.ReligiousBuildings_AudienceSeating:
                    output = "Religious buildings - audience seating ";
                    break;
                case LightingSpaceType2010.ReligiousBuildings_FellowshipHall:
                    output = "Religious buildings - fellowship hall ";
                    break;
                case LightingSpaceType2010.ReligiousBuildings_WorshipPulpitChoir:
                    output = "Religious buildings - worship pulpit, choir";
                    break;
                case LightingSpaceType2010.Retail_DressingFittingRoom:
                    output = "Retail - dressing/fitting room ";
                    break;
                case LightingSpaceType2010.Retail_MallConcourse:
                    output = "Retail - mall concourse ";
                    break;
                case LightingSpaceType2010.Retail_SalesArea:
                    // The parenthetical "(see 9.6.3(c) for accent ltg)" is part of the label
                    // string itself and is returned with it.
                    output = "Retail - sales area (see 9.6.3(c) for accent ltg)";
                    break;
                case LightingSpaceType2010.SportsArena_AudienceSeating:
                    output = "Sports arena - audience seating ";
                    break;
                // The four court-sports classes run from 4 down to 1 and differ only in the digit.
                // Each uses an em dash before "class", which any text comparison has to reproduce.
                case LightingSpaceType2010.SportsArena_CourtSportsArenaClass4:
                    output = "Sports arena - court sports arena—class 4 ";
                    break;
                case LightingSpaceType2010.SportsArena_CourtSportsArenaClass3:
                    output = "Sports arena - court sports arena—class 3 ";
                    break;
                case LightingSpaceType2010.SportsArena_CourtSportsArenaClass2:
                    output = "Sports arena - court sports arena—class 2 ";
                    break;
                case LightingSpaceType2010.SportsArena_CourtSportsArenaClass1:
                    output = "Sports arena - court sports arena—class 1 ";
                    break;
                case LightingSpaceType2010.SportsArena_RingSportsArena:
                    output = "Sports arena - ring sports arena";
                    break;
                // Transportation labels use an em dash between mode and area
                // ("air/train/bus—baggage area") and end with a trailing space, except the
                // ticket-counter label.
                case LightingSpaceType2010.Transportation_AirTrainBusBaggageArea:
                    output = "Transportation - air/train/bus—baggage area ";
                    break;
                case LightingSpaceType2010.Transportation_AirportConcourse:
                    output = "Transportation - airport—concourse ";
                    break;
                case LightingSpaceType2010.Transportation_AudienceSeating:
                    output = "Transportation - audience seating ";
                    break;
                case LightingSpaceType2010.Transportation_TerminalTicketCounter:
                    output = "Transportation - terminal—ticket counter";
                    break;
                case LightingSpaceType2010.Warehouse_FineMaterialStorage:
                    output = "Warehouse - fine material storage";
                    break;
                case LightingSpaceType2010.Warehouse_MediumBulkyMaterialStorage:
                    output = "Warehouse - medium/bulky material storage";
                    break;
            }
            // Returns "" for Unassigned, Various, DiningArea and any member without a case.
            return output;
        }
        #endregion Excel_String

        #endregion

    }
}
