/*
 * Reads an array of DOE input lines and turns each record of a handled type into an object in the
 * model held by PM.INP: materials, layers, constructions, glass types, floors, spaces, surfaces,
 * windows, zones, activities, holidays, and day, week and annual schedules. DOEtoClasses is the
 * single entry point; it splits each line into a name, a record type and alternating keyword/value
 * tokens, then calls one ConvertDOE method per type, which walks those pairs, converts units
 * according to PM.INP.UseMetric and appends the result to the matching list. Placement is
 * positional: a space links to the latest floor, a surface to the latest space, and a window to
 * the latest surface and space, so records must come in the file's nesting order. SET-DEFAULT
 * records fill PM.INP.Defaults, whose values the Duplicate methods copy into later records of that
 * kind, and LIKE keys copy fields from an earlier record found by name.
 */
using DOE_INP_Converter.Classes;
using DOE_INP_Converter.Properties;
using System;
using System.Linq;

namespace DOE_INP_Converter
{
    /// <summary>
    /// Static conversion routines with no fields of their own; all state they read and write lives
    /// in the clsProjectManager passed to each method, chiefly PM.INP, its model lists and its
    /// Defaults templates.
    /// </summary>
    internal static class modLoadDOE
    {
        /// <summary>
        /// Scans myArray from index 0 up to Length - 2. A line that is a bare command word is
        /// ignored; any other line becomes a token array routed by token 0 when it is a command
        /// name, by token 2 for SET-DEFAULT, and otherwise by token 1, the record type. Units are
        /// applied while each record is parsed, so an INPUT record choosing METRIC affects only the
        /// records after it.
        /// </summary>
        public static void DOEtoClasses(clsProjectManager PM, string[] myArray)
        {
            string[] lineArray;
            // Both '$' and '=' separate tokens, and with RemoveEmptyEntries a run of separators
            // collapses, so "A=$B" and "A$B" both split into [A, B].
            char[] delimiterChars = new char[] { '$', '=' };
            // Reset on every call, so English units are assumed until an INPUT record selects
            // METRIC; every converter reads this flag when it parses a value.
            PM.INP.UseMetric = false;
            // Runs once before the loop, ahead of every record conversion.
            modData.CreateINPNullConstructionBE(PM);
            for (int i = 0; i < myArray.Length - 1; i++)
            {
                // The line is trimmed and then handed by reference to ProcessString2016, which may
                // rewrite it; all matching below uses the rewritten text.
                string thisLine = myArray[i].Trim();
                modData.ProcessString2016(ref thisLine);
                // First the whole line is compared with command words that can stand alone on a
                // line; these carry no data and nothing is stored for them.
                switch (thisLine)
                {
                    case "ABORT$ERRORS":
                    case "COMPUTE":
                    case "COMPUTE$ECONOMICS":
                    case "COMPUTE$LOADS":
                    case "COMPUTE$PLANT":
                    case "COMPUTE$SYSTEMS":
                    case "DIAGNOSTIC$WARNINGS":
                    case "ECONOMICS-REPORT":
                    case "END":
                    case "INPUT":
                    case "LIST$COMMENTS":
                    case "LIST$WARNINGS":
                    case "PLANT-REPORT":
                    case "PROJECT-DATA":
                    case "SAVE-FILES":
                    case "SYSTEMS-REPORT":
                    case "TITLE":
                    case "DIAGNOSTIC$CAUTIONS":
                    case "STOP":
                    case "COMPUTE=LOADS":
                    case "PLANT-PARAMETERS":
                        break;

                    default:
                        // A record such as NAME$TYPE$KEY1$VAL1 gives [NAME, TYPE, KEY1, VAL1]:
                        // token 0 is the record name, token 1 its type, and the rest alternate
                        // keyword and value.
                        lineArray = thisLine.Split(delimiterChars, StringSplitOptions.RemoveEmptyEntries);
                        // A line that yields a single token has no type to dispatch on and is
                        // reported as an unrecognised keyword.
                        if (lineArray.Length == 1)
                        {
                            modMisc.ErrorAndExit(PM, Strings.FMT_UnrecognisedKeyword, lineArray[0], "1028");
                        }
                        // Token 0 is checked against command names that may carry parameters on
                        // the same line; apart from INPUT and SET-DEFAULT these records are
                        // skipped.
                        switch (lineArray[0])
                        {
                            case "BUILDING-LOCATION":
                            case "ECONOMICS-REPORT":
                            case "ENERGY-RESOURCE":
                            case "EQUIPMENT-QUAD":
                            case "LOADS-REPORT":
                            case "MASTER-METERS":
                            case "PARAMETER":
                            case "PART-LOAD-RATIO":
                            case "PLANT-PARAMETERS":
                            case "PLANT-REPORT":
                            case "RUN-PERIOD":
                            case "RUN-PERIOD-PD":
                            case "SYSTEMS-REPORT":
                            case "TITLE":
                            case "DIAGNOSTIC":
                            case "LOAD-MANAGEMENT":
                                break;

                            case "INPUT":
                                {
                                    // Searches the tokens from index 2 onward for INPUT-UNITS and
                                    // reads the token that follows it as the unit system.
                                    int j = 2;
                                    while (j < lineArray.Length)
                                    {
                                        if (lineArray[j] == "INPUT-UNITS")
                                        {
                                            // INPUT-UNITS as the last token has no value to read.
                                            if (j == lineArray.Length - 1)
                                            {
                                                modMisc.ErrorAndExit(PM, Strings.FMT_UnrecognisedInputsForType, "INPUT-UNITS", "1029");
                                            }
                                            else
                                            {
                                                if (lineArray[j + 1] == "METRIC")
                                                {
                                                    PM.INP.UseMetric = true;
                                                    // This break leaves the while loop rather than the
                                                    // switch, so the first METRIC or ENGLISH found ends
                                                    // the scan and later tokens are not examined.
                                                    break;
                                                }
                                                else if (lineArray[j + 1] == "ENGLISH")
                                                {
                                                    PM.INP.UseMetric = false;
                                                    break;
                                                }
                                                else
                                                {
                                                    // Any unit name other than METRIC or ENGLISH is
                                                    // reported together with the keyword it belongs to.
                                                    modMisc.ErrorAndExit(PM, Strings.FMT_UnrecognisedInputNameForType, lineArray[j + 1], "INPUT-UNITS", "1030");
                                                }
                                            }
                                        }
                                        j += 1;
                                    }
                                    break;
                                }
                            case "SET-DEFAULT":

                                // SET-DEFAULT lines carry the target type in token 2, so the
                                // converters are called with isDefault true and begin their
                                // keyword scan at index 3; the result goes into PM.INP.Defaults
                                // instead of the model lists.
                                switch (lineArray[2])
                                {
                                    // Defaults for these types are accepted and dropped.
                                    case "CIRCULATION-LOOP":
                                    case "CHILLER":
                                    case "SYSTEM":
                                    case "DESIGN-DAY":
                                        break;
                                    // Among surface defaults only exterior walls are kept;
                                    // ConvertDOESurface stores the result in Defaults.ExtWall.
                                    case "EXTERIOR-WALL":
                                        ConvertDOESurface(PM, lineArray, true);
                                        break;
                                    case "SPACE":
                                        ConvertDOESpace(PM, lineArray, true);
                                        break;
                                    case "WINDOW":
                                        ConvertDOEWindow(PM, lineArray, true);
                                        break;
                                    case "ZONE":
                                        ConvertDOEZone(PM, lineArray, true);
                                        break;
                                    case "FLOOR":
                                        ConvertDOEFloor(PM, lineArray, true);
                                        break;

                                    default:
                                        modMisc.ErrorAndExit(PM, Strings.FMT_UnrecognisedInputNameForType, lineArray[2], "SET-DEFAULT", "1031");
                                        break;
                                }

                                break;

                            default:
                                // Ordinary records: token 1 is the record type. Several types
                                // accept a short alias (CONS, E-W, G-T, I-W, MAT, S-C, U-W, Z-C)
                                // that reaches the same converter as the long name.
                                switch (lineArray[1])
                                {
                                    // These record types are recognised and skipped; nothing is
                                    // stored for them.
                                    case "BASELINE":
                                    case "BLOCK-CHARGE":
                                    case "BOILER":
                                    case "BUILD-PARAMETERS":
                                    case "CHILLER":
                                    case "CIRCULATION-LOOP":
                                    case "COMPLIANCE":
                                    case "CURVE-FIT":
                                    case "DW-HEATER":
                                    case "ELEC-METER":
                                    case "EQUIP-CTRL":
                                    case "HEAT-REJECTION":
                                    case "HOURLY-REPORT":
                                    case "LOAD-MANAGEMENT":
                                    case "MASTER-METERS":
                                    case "P-E":
                                    case "PLANT-ASSIGNMENT":
                                    case "PLANT-EQUIPMENT":
                                    case "PUMP":
                                    case "REPORT-BLOCK":
                                    case "RUN-PERIOD-PD":
                                    case "SITE-PARAMETERS":
                                    case "SYSTEM":
                                    case "THERMAL-STORAGE":
                                    case "UTILITY-RATE":
                                    case "SYSTEM-CONTROL":
                                    case "STEAM-METER":
                                    case "CHW-METER":
                                    case "BUILDING-SHADE":
                                    case "DESIGN-DAY":
                                    case "GLASS-TYPE-CODE":
                                        break;

                                    case "CONSTRUCTION":
                                    case "CONS":
                                        // Constructions refer to LAYERS records by name, so the
                                        // order of the two in the file does not matter for this
                                        // step.
                                        ConvertDOEConstruction(PM, lineArray);
                                        break;

                                    case "DAY-SCHEDULE":
                                    case "DAY-SCHEDULE-PD":
                                        ConvertDOEDaySchedule(PM, lineArray);
                                        break;

                                    // Exterior walls, interior walls, roofs and both underground
                                    // kinds all go through ConvertDOESurface, which chooses the
                                    // surface type from the type token itself.
                                    case "EXTERIOR-WALL":
                                    case "E-W":
                                        ConvertDOESurface(PM, lineArray, false);
                                        break;

                                    case "FLOOR":
                                        ConvertDOEFloor(PM, lineArray, false);
                                        break;

                                    case "GLASS-TYPE":
                                    case "G-T":
                                        ConvertDOEGlassType(PM, lineArray);
                                        break;

                                    case "HOLIDAYS":
                                        ConvertDOEHolidays(PM, lineArray);
                                        break;

                                    case "INTERIOR-WALL":
                                    case "I-W":
                                        ConvertDOESurface(PM, lineArray, false);
                                        break;

                                    case "LAYERS":
                                        ConvertDOELayers(PM, lineArray);
                                        break;

                                    case "MATERIAL":
                                    case "MAT":
                                        ConvertDOEMaterial(PM, lineArray);
                                        break;

                                    case "POLYGON":
                                        ConvertDOEPolygon(PM, lineArray);
                                        break;

                                    case "ROOF":
                                        ConvertDOESurface(PM, lineArray, false);
                                        break;

                                    // SCHEDULE and SCHEDULE-PD have different layouts: SCHEDULE
                                    // lists THRU blocks with inline day values or day names,
                                    // SCHEDULE-PD gives parallel MONTH, DAY and WEEK-SCHEDULES
                                    // lists.
                                    case "SCHEDULE":
                                        ConvertDOEScheduleOther(PM, lineArray);
                                        break;

                                    case "SCHEDULE-PD":
                                        ConvertDOESchedulePD(PM, lineArray);
                                        break;

                                    case "SPACE":
                                        ConvertDOESpace(PM, lineArray, false);
                                        break;

                                    case "SPACE-CONDITIONS":
                                    case "S-C":
                                        ConvertDOEActivity(PM, lineArray);
                                        break;

                                    case "UNDERGROUND-FLOOR":
                                        ConvertDOESurface(PM, lineArray, false);
                                        break;

                                    case "UNDERGROUND-WALL":
                                    case "U-W":
                                        ConvertDOESurface(PM, lineArray, false);
                                        break;

                                    case "WEEK-SCHEDULE-PD":
                                    case "WEEK-SCHEDULE":
                                        // Both week-schedule forms share one converter.
                                        ConvertDOEWeekSchedule(PM, lineArray);
                                        break;

                                    case "WINDOW":
                                    case "DOOR":
                                        // Doors are parsed as windows; ConvertDOEWindow sets
                                        // IsDoor when token 1 is DOOR.
                                        ConvertDOEWindow(PM, lineArray, false);
                                        break;

                                    case "ZONE":
                                        ConvertDOEZone(PM, lineArray, false);
                                        break;

                                    case "Z-C":
                                    case "ZONE-CONTROL":
                                        // Zone-control records become clsINPZoneType entries that
                                        // zones name through their Z-C key.
                                        ConvertDOEZoneType(PM, lineArray);
                                        break;

                                    default:
                                        // Any other type in token 1 is reported as an unrecognised
                                        // keyword.
                                        modMisc.ErrorAndExit(PM, Strings.FMT_UnrecognisedKeyword, lineArray[1], "1032");
                                        break;
                                }

                                break;
                        }

                        break;
                }

            }

        }

        /// <summary>
        /// Builds one clsINPSurface from a wall, roof or underground record, or the exterior-wall
        /// default when isDefault is true. Keyword/value pairs are read in order, so a later key
        /// overwrites an earlier one and LIKE copies a named earlier surface over whatever was set
        /// before it. An ordinary surface is tied to the last space read, then receives any
        /// exterior-wall special defaults, and is appended to PM.INP.Surfaces; a default replaces
        /// Defaults.ExtWall.
        /// </summary>
        public static void ConvertDOESurface(clsProjectManager PM, string[] IDString, bool isDefault)
        {
            int i;
            int Ub;
            string tString = null;
            string cString = null;
            clsINPSurface newSurface = new clsINPSurface();
            // Set here and again after the default copy, because DuplicateSurfaceDetails also
            // copies the template's Name.
            newSurface.Name = modMisc.RemoveQuotes(IDString[0]);
            // The default template is copied only when token 1 is exactly EXTERIOR-WALL; an E-W,
            // ROOF or other surface record starts from a fresh object.
            if (IDString[1] == "EXTERIOR-WALL")
            {
                if (PM.INP.Defaults.ExtWall != null)
                {
                    if (isDefault == false)
                    {
                        DuplicateSurfaceDetails(ref newSurface, PM.INP.Defaults.ExtWall);
                        newSurface.Name = modMisc.RemoveQuotes(IDString[0]);
                    }
                }
            }

            // i points at the first keyword: 2 for NAME$TYPE$..., 3 for SET-DEFAULT lines whose
            // type sits in token 2, so IDString[i - 1] is the type token in both layouts.
            if (isDefault == false)
            {
                i = 2;
            }
            else
            {
                i = 3;
            }

            Ub = IDString.Length;
            // ROOF is stored with the exterior-wall type and UNDERGROUND-FLOOR with the
            // underground-wall type; only the interior kind also resets IntWallType to
            // Unspecified. Any other type token is reported.
            switch (IDString[i - 1] ?? "")
            {
                case "EXTERIOR-WALL":
                case "ROOF":
                case "E-W":
                    {
                        newSurface.SType = modEnums.SurfaceType.ExteriorWall;
                        break;
                    }

                case "UNDERGROUND-WALL":
                case "UNDERGROUND-FLOOR":
                case "U-W":
                    {
                        newSurface.SType = modEnums.SurfaceType.UndergroundWall;
                        break;
                    }

                case "INTERIOR-WALL":
                case "I-W":
                    {
                        newSurface.SType = modEnums.SurfaceType.InteriorWall;
                        newSurface.IntWallType = modEnums.IntWallType.Unspecified;
                        break;
                    }

                default:
                    {
                        modMisc.ErrorAndExit(PM, Strings.STR_UnexpectedError, "1033");
                        break;
                    }
            }

            // Each pass reads IDString[i] as a keyword and IDString[i + 1] as its value and then
            // steps by 2, so every keyword must be followed by its value token.
            while (i < Ub)
            {
                tString = IDString[i];
                cString = IDString[i + 1];
                switch (tString)
                {
                    case "A":
                    case "AREA":
                        {
                            // Areas and lengths go through the modMisc converters with UseMetric,
                            // so the same number in the file gives a different stored value
                            // depending on the INPUT record read earlier.
                            newSurface.Area = modMisc.ConvertArea(cString, PM.INP.UseMetric);
                            break;
                        }

                    case "AZIMUTH":
                    case "AZ":
                        {
                            // Azimuth, tilt and emissivity are plain numbers parsed without unit
                            // conversion; Convert.ToSingle parses with the current culture.
                            newSurface.Azimuth = Convert.ToSingle(cString);
                            break;
                        }

                    case "CONSTRUCTION":
                    case "CONS":
                        {
                            // A value starting with '{' opens a braced special default that may
                            // span several tokens. ExtractSpecialDefaultData receives the whole
                            // array and the keyword position, then i moves one token at a time
                            // until the value ends with '}'. Example: CONS, {a, b} at i, i+1, i+2:
                            // i becomes i+1, cString is b}, the loop stops, and the closing i += 2
                            // lands on the token after b}.
                            if (cString.StartsWith("{"))
                            {
                                modSpecialDefault.ExtractSpecialDefaultData(PM, IDString, i);
                                while (cString.EndsWith("}") == false)
                                {
                                    i += 1;
                                    cString = IDString[i + 1];
                                }
                            }
                            else
                            {
                                newSurface.ConstructionName = modMisc.RemoveQuotes(cString);
                            }

                            break;
                        }

                    case "HEIGHT":
                    case "H":
                        {
                            newSurface.Height = modMisc.ConvertLength(cString, PM.INP.UseMetric);
                            break;
                        }

                    case "INSIDE-SOL-ABS":
                    case "I-S-A":
                        {
                            // After RemoveBrackets the value may still be a comma list; only its
                            // first entry is kept, so 0.7,0.5 gives 0.7.
                            cString = modMisc.RemoveBrackets(cString);
                            cString = cString.Split(new char[] { ',' })[0];
                            newSurface.InsideSolAbs = Convert.ToSingle(cString);
                            break;
                        }

                    case "INT-WALL-TYPE":
                        {
                            // This can overwrite the Unspecified value set for interior-wall
                            // records, and the NEXT-TO check further down can overwrite it again.
                            newSurface.IntWallType = modEnums.StringToEnumIntWallType(PM, cString);
                            break;
                        }

                    case "LIKE":
                        {
                            // Copies geometry, construction name and optical values from the first
                            // earlier surface of that name; fields set before LIKE in this record
                            // are overwritten, fields set after it are kept.
                            DuplicateLikeSurfaceFromName(PM, ref newSurface, modMisc.RemoveQuotes(cString));
                            break;
                        }

                    case "LOCATION":
                        {
                            // LOCATION and POLYGON both switch the surface to polygon placement;
                            // LOCATION's raw value is resolved through modPolygon before it is
                            // stored.
                            newSurface.UsePolygon = true;
                            newSurface.LocationName = modPolygon.LocationNameForSurface(PM, cString);
                            break;
                        }

                    case "NEXT-TO":
                    case "N-T":
                        {
                            // Stored without quotes so it can be compared with space names, which
                            // are also stored without quotes.
                            newSurface.LinkSpaceName = modMisc.RemoveQuotes(cString);
                            break;
                        }

                    case "OUTSIDE-EMISS":
                    case "O-E":
                        {
                            newSurface.OutsideEmiss = Convert.ToSingle(cString);
                            break;
                        }

                    case "POLYGON":
                        {
                            newSurface.UsePolygon = true;
                            newSurface.PolygonName = modMisc.RemoveQuotes(cString);
                            break;
                        }

                    case "TILT":
                        {
                            newSurface.Tilt = Convert.ToSingle(cString);
                            break;
                        }

                    case "WIDTH":
                    case "W":
                        {
                            newSurface.Width = modMisc.ConvertLength(cString, PM.INP.UseMetric);
                            break;
                        }

                    case "X":
                        {
                            // The FileDefined flags record that the coordinate came from the file
                            // rather than staying at its initial value.
                            newSurface.FileDefinedXY = true;
                            newSurface.XCoord = modMisc.ConvertLength(cString, PM.INP.UseMetric);
                            break;
                        }

                    case "Y":
                        {
                            newSurface.FileDefinedXY = true;
                            newSurface.YCoord = modMisc.ConvertLength(cString, PM.INP.UseMetric);
                            break;
                        }

                    case "Z":
                        {
                            newSurface.FileDefinedZ = true;
                            newSurface.ZCoord = modMisc.ConvertLength(cString, PM.INP.UseMetric);
                            break;
                        }

                    // Recognised but not stored; listing them keeps these keys out of the error
                    // branch below.
                    case "SURFACE-TYPE":
                    case "SKY-FORM-FACTOR":
                    case "GND-FORM-FACTOR":
                    case "SHADING-DIVISION":
                    case "GND-REFLECTANCE":
                    case "SHADING-SURFACE":
                    case "S-S":
                    case "MULTIPLIER":
                    case "INSIDE-VIS-REFL":
                    case "SOLAR-FRACTION":
                    case "SHAPE":
                        {
                            break;
                        }

                    default:
                        {
                            modMisc.ErrorAndExit(PM, Strings.FMT_UnrecognisedInputNameForType, tString, IDString[1], "1034");
                            break;
                        }
                }

                // Steps over the keyword and its value together.
                i += 2;
            }

            if (isDefault == false)
            {
                // A surface belongs to the space read most recently, so wall records must follow
                // their SPACE record; with no space read yet the index is -1.
                newSurface.ParentSpaceIndex = PM.INP.Spaces.Count - 1;

                // If the space that the newSurface is being added to is a polygon, it does not yet exist. It must be resolved later
                if (newSurface.UsePolygon == false && newSurface.Tilt == 180f && newSurface.ZCoord > 1f)
                {
                    // Only exterior and underground walls are flipped to tilt 0; ROOF records were
                    // typed as exterior walls above, so they are covered too, while interior walls
                    // keep 180.
                    if (newSurface.SType == modEnums.SurfaceType.ExteriorWall || newSurface.SType == modEnums.SurfaceType.UndergroundWall)
                    {
                        newSurface.Tilt = 0f; // This is safe, could not have been defaulted when it was supposed to in that scenario
                    }
                }
            }

            // Special defaults are applied only after every key of the record has been read, and
            // only to ordinary surfaces.
            Ub = PM.INP.Defaults.SpecialDefaults.Count;
            if (isDefault == false)
            {
                for (i = 0; i < Ub; i++)
                {
                    clsINPSpecialDefault SD = PM.INP.Defaults.SpecialDefaults[i];
                    // An entry applies when it targets class SURFACE and type EXTERIOR-WALL and
                    // the new surface is of the exterior-wall type, which includes ROOF and E-W
                    // records.
                    if (SD.TargetClass == "SURFACE")
                    {
                        if (SD.TargetType == "EXTERIOR-WALL")
                        {
                            if (newSurface.SType == modEnums.SurfaceType.ExteriorWall)
                            {
                                // k holds the number of paired values and l the index of the pair
                                // handed to SetTargetValueExtWall, one call per pair.
                                for (int k = SD.PairedValues.Count, l = 0; l < k; l++)
                                {
                                    modSpecialDefault.SetTargetValueExtWall(PM, SD, newSurface, l);
                                }
                            }
                        }
                    }
                }
            }

            if (isDefault == false)
            {
                // A NEXT-TO that names the surface's own parent space is logged and the surface is
                // made adiabatic; the name comparison is exact and case-sensitive.
                if (newSurface.LinkSpaceName == newSurface.ParentSpace(PM).Name)
                {
                    modMisc.AddCommentToLogFile(PM, modMisc.FmtStr(Strings.FMT_SurfaceLinksToParentSpace, newSurface.Name, newSurface.LinkSpaceName));
                    newSurface.IntWallType = modEnums.IntWallType.Adiabatic;
                }
            }

            // A default replaces any earlier exterior-wall default; only surface records read
            // after this line start from it.
            if (isDefault == true)
            {
                PM.INP.Defaults.ExtWall = newSurface;
            }
            else
            {
                PM.INP.Surfaces.Add(newSurface);
            }
        }

        /// <summary>
        /// Builds a window or door, or the window default when isDefault is true. Ordinary records
        /// start from a copy of Defaults.Window, then keyword/value pairs are parsed, overhang
        /// sizes are scaled for a non-90-degree OVERHANG-ANGLE, a frame conductivity is supplied
        /// when only a frame width is given, and the window is tied to the last surface and space
        /// read. A MULTIPLIER above 1 expands into that many windows side by side, and the list
        /// index of each one is recorded on the parent surface.
        /// </summary>
        public static void ConvertDOEWindow(clsProjectManager PM, string[] IDString, bool isDefault)
        {
            int i;
            int Ub;
            int qty = 1;
            int j;
            float angle = 90f;
            clsINPWindow newWindow = new clsINPWindow();
            if (PM.INP.Defaults.Window != null)
            {
                if (isDefault == false)
                {
                    // DuplicateWindowDetails copies every field, including Name and both parent
                    // indices; the name is replaced next and the parent indices are reassigned
                    // below when the lists are non-empty.
                    DuplicateWindowDetails(ref newWindow, PM.INP.Defaults.Window);
                }
            }

            newWindow.Name = modMisc.RemoveQuotes(IDString[0]);
            newWindow.IsDoor = IDString[1] == "DOOR";

            // dev is the record type used in error messages; default lines keep it in token 2.
            string dev = isDefault ? IDString[2] : IDString[1];

            if (isDefault == false)
            {
                i = 2;
            }
            else
            {
                i = 3;
            }

            Ub = IDString.Length;
            while (i < Ub)
            {
                string tString = IDString[i];
                string cString = IDString[i + 1];
                switch (tString)
                {
                    // Accepted and discarded, including the OVERHANG-A/W and fin B/H forms; only
                    // the offset and depth keys below are stored.
                    case "MAX-SOLAR-SCH":
                    case "OPEN-SHADE-SCH":
                    case "VIS-TRANS-SCH":
                    case "C-UFACTOR-METHOD":
                    case "C-SHGC-METHOD":
                    case "C-PRODUCT-TYPE":
                    case "C-FRAME-TYPE":
                    case "DIFFUSING-GLASS":
                    case "SHADING-SCHEDULE":
                    case "SPACER-TYPE":
                    case "OVERHANG-A":
                    case "OVERHANG-W":
                    case "OH-A":
                    case "OH-W":
                    case "LEFT-FIN-B":
                    case "LEFT-FIN-H":
                    case "RIGHT-FIN-B":
                    case "RIGHT-FIN-H":
                    case "SETBACK":
                    case "C-UFACTOR":
                    case "C-SHGC":
                    case "C-GLASS-DOOR":
                    case "WINDOW-TYPE":
                    case "C-IS-SKYLIGHT":
                    case "SHADING-DIVISION":
                        {
                            break;
                        }
                    case "CONS":
                    case "CONSTRUCTION":
                        {
                            // A CONSTRUCTION given on a window or door record is kept as
                            // DoorConstrName.
                            newWindow.DoorConstrName = modMisc.RemoveQuotes(cString);
                            break;
                        }
                    case "LEFT-FIN-A":
                        {
                            newWindow.LeftFinOffset = modMisc.ConvertLength(cString, PM.INP.UseMetric);
                            break;
                        }
                    case "LEFT-FIN-D":
                        {
                            // Any fin depth or overhang offset or depth marks the window as
                            // shaded; fin offsets alone do not.
                            newWindow.HasFeatureShade = true;
                            newWindow.LeftFinDepth = modMisc.ConvertLength(cString, PM.INP.UseMetric);
                            break;
                        }
                    case "RIGHT-FIN-A":
                        {
                            newWindow.RightFinOffset = modMisc.ConvertLength(cString, PM.INP.UseMetric);
                            break;
                        }
                    case "RIGHT-FIN-D":
                        {
                            newWindow.HasFeatureShade = true;
                            newWindow.RightFinDepth = modMisc.ConvertLength(cString, PM.INP.UseMetric);
                            break;
                        }
                    case "FRAME-CONDUCT":
                        {
                            newWindow.FrameConductivity = modMisc.ConvertUValue(cString, PM.INP.UseMetric);
                            break;
                        }
                    case "FRAME-WIDTH":
                        {
                            newWindow.FrameWidth = modMisc.ConvertLength(cString, PM.INP.UseMetric);
                            break;
                        }
                    case "GLASS-TYPE":
                    case "G-T":
                        {
                            newWindow.GlassTypeName = modMisc.RemoveQuotes(cString);
                            break;
                        }
                    case "HEIGHT":
                    case "H":
                        {
                            newWindow.Height = modMisc.ConvertLength(cString, PM.INP.UseMetric);
                            break;
                        }
                    case "MULTIPLIER":
                        {
                            // Parsed as a float and then converted to int, so 2.0 gives 2;
                            // Convert.ToInt32 on a float rounds to the nearest integer with ties
                            // to even, so 2.5 also gives 2.
                            qty = Convert.ToInt32(Convert.ToSingle(cString));
                            break;
                        }
                    case "OVERHANG-ANGLE":
                    case "OH-ANG":
                        {
                            // Kept in a local and applied after all keys are read, so
                            // OVERHANG-ANGLE may come before or after the depth and offset keys.
                            angle = Convert.ToSingle(cString);
                            break;
                        }
                    case "OVERHANG-B":
                    case "OH-B":
                        {
                            newWindow.HasFeatureShade = true;
                            newWindow.OverhangOffset = modMisc.ConvertLength(cString, PM.INP.UseMetric);
                            break;
                        }
                    case "OVERHANG-D":
                    case "OH-D":
                        {
                            newWindow.HasFeatureShade = true;
                            newWindow.OverhangDepth = modMisc.ConvertLength(cString, PM.INP.UseMetric);
                            break;
                        }
                    case "WIDTH":
                    case "W":
                        {
                            newWindow.Width = modMisc.ConvertLength(cString, PM.INP.UseMetric);
                            break;
                        }
                    case "X":
                        {
                            newWindow.XCoord = modMisc.ConvertLength(cString, PM.INP.UseMetric);
                            break;
                        }
                    case "Y":
                        {
                            newWindow.YCoord = modMisc.ConvertLength(cString, PM.INP.UseMetric);
                            break;
                        }

                    default:
                        {
                            modMisc.ErrorAndExit(PM, Strings.FMT_UnrecognisedInputNameForType, tString, dev, "1035");
                            break;
                        }
                }
                i += 2;
            }

            // With the initial 90 degrees nothing changes. Otherwise both offset and depth are
            // multiplied by the sine of the angle in radians: angle 30 and depth 2 give 2 × 0.5 =
            // 1.
            if (angle != 90f)
            {
                float dTheta = angle * Convert.ToSingle(Math.PI / (double)180);
                newWindow.OverhangOffset = newWindow.OverhangOffset * Convert.ToSingle(Math.Sin(dTheta));
                newWindow.OverhangDepth = newWindow.OverhangDepth * Convert.ToSingle(Math.Sin(dTheta));
            }

            // A frame width with FRAME-CONDUCT absent or zero gets the fixed conductivity 17.24
            // and a log entry naming the window.
            if (newWindow.FrameWidth > 0f && newWindow.FrameConductivity == 0f)
            {
                newWindow.FrameConductivity = 17.24f;
                modMisc.AddCommentToLogFile(PM, Strings.FMT_NoConductanceFigureFrame, newWindow.Name);
            }

            // Windows attach to the latest surface and space by index; when either list is empty
            // the field keeps what the default copy or the constructor left in it.
            Ub = PM.INP.Surfaces.Count;
            if (Ub > 0)
            {
                newWindow.ParentSurfaceIndex = Ub - 1;
            }

            Ub = PM.INP.Spaces.Count;
            if (Ub > 0)
            {
                newWindow.ParentSpaceIndex = Ub - 1;
            }

            if (isDefault == true)
            {
                PM.INP.Defaults.Window = newWindow;
            }
            else
            {
                // i records where this window will sit in PM.INP.Windows; the indices given to the
                // parent surface below start here.
                i = PM.INP.Windows.Count;
                if (qty == 1)
                {
                    PM.INP.Windows.Add(newWindow);
                }
                else
                {
                    PM.INP.Windows.Add(newWindow);
                    // Each copy is shifted along X by j × (XCoord + Width) of the first window: X
                    // = 2 and Width = 3 with MULTIPLIER 3 put copies at 7 and 12, named "<name>
                    // number 2" and "<name> number 3".
                    for (j = 1; j < qty; j++)
                    {
                        clsINPWindow extraWindow = new clsINPWindow();
                        DuplicateWindowDetails(ref extraWindow, newWindow);
                        extraWindow.Name = extraWindow.Name + " number " + (j + 1);
                        extraWindow.XCoord = extraWindow.XCoord + (newWindow.XCoord + newWindow.Width) * j;
                        PM.INP.Windows.Add(extraWindow);
                    }
                }
            }

            if (isDefault == false)
            {
                // Adds indices i to i + qty − 1 to the parent surface: with four windows already
                // stored and MULTIPLIER 3 the surface gains 4, 5 and 6. ParentSurfaceIndex must
                // point at a stored surface here.
                clsINPSurface ls = PM.INP.Surfaces[newWindow.ParentSurfaceIndex];
                for (j = 0; j < qty; j++)
                {
                    ls.WindowIndices.Add(i + j);
                }
            }
        }

        /// <summary>
        /// Builds a layer set from parallel MATERIAL and THICKNESS lists and appends it to
        /// PM.INP.Layers. Thicknesses are matched to materials by position, and missing ones are
        /// padded with -1 so the two lists end up the same length.
        /// </summary>
        public static void ConvertDOELayers(clsProjectManager PM, string[] IDString)
        {
            string[] mArray;
            string[] tArray;
            int j;
            clsINPLayer L = new clsINPLayer();
            L.Name = modMisc.RemoveQuotes(IDString[0]);
            for (int i = 2, Ub = IDString.Length; i < Ub; i += 2)
            {
                string tString = IDString[i];
                string cString = IDString[i + 1];
                switch (tString)
                {
                    // Inside film resistance is accepted but not stored.
                    case "INSIDE-FILM-RES":
                    case "I-F-R":
                        {
                            break;
                        }

                    case "MATERIAL":
                    case "MAT":
                        {
                            cString = modMisc.RemoveBrackets(cString);
                            // Material names are split only at commas outside quotes, so a quoted
                            // name containing a comma stays whole; quotes are removed from each
                            // name afterwards.
                            mArray = modData.SplitStringUnquotedCommas(cString);
                            mArray = modMisc.RemoveSpaces(mArray);
                            for (int k = 0; k < mArray.Length; k++)
                            {
                                L.MaterialName.Add(modMisc.RemoveQuotes(mArray[k]));
                            }

                            break;
                        }

                    case "THICKNESS":
                    case "TH":
                        {
                            cString = modMisc.RemoveBrackets(cString);
                            // Thickness values are split at every comma, as they are numbers or
                            // &D.
                            mArray = cString.Split(new char[] { ',' });
                            tArray = modMisc.RemoveSpaces(mArray);
                            for (j = 0; j < tArray.Length; j++)
                            {
                                // &D in the thickness list is stored as -1 rather than copying the
                                // previous thickness.
                                if (tArray[j] == "&D")
                                {
                                    L.Thicknesses.Add(-1f);
                                }
                                else
                                {
                                    L.Thicknesses.Add(modMisc.ConvertLength(tArray[j], PM.INP.UseMetric));
                                }
                            }

                            break;
                        }

                    default:
                        {
                            modMisc.ErrorAndExit(PM, Strings.FMT_UnrecognisedInputNameForType, tString, IDString[1], "1036");
                            break;
                        }
                }

            }

            // Three materials and one thickness give two appended -1 entries, [t1, -1, -1].
            // Surplus thicknesses are left in place.
            if (L.MaterialName.Count > L.Thicknesses.Count)
            {
                for (j = L.Thicknesses.Count; j < L.MaterialName.Count; j++)
                {
                    L.Thicknesses.Add(-1f);
                }
            }

            PM.INP.Layers.Add(L);
        }

        /// <summary>
        /// Builds one material from keyword/value pairs, converting each physical quantity
        /// according to UseMetric, and appends it to PM.INP.Materials. Keys apply in order, so LIKE
        /// copies over everything set before it and is itself overridden by keys after it.
        /// </summary>
        public static void ConvertDOEMaterial(clsProjectManager PM, string[] IDString)
        {
            clsINPMaterial M = new clsINPMaterial();
            M.Name = modMisc.RemoveQuotes(IDString[0]);
            // A library-entry material returns before it reaches the list, so a later LIKE naming
            // it finds nothing and reaches the report in DuplicateLikeMaterialFromName.
            if (IDString[2].Contains("LIBRARY-ENTRY"))
            {
                // Not in this version
                return;
            }

            // Read once into a local; every quantity in this record uses the same unit system.
            bool isMetric = PM.INP.UseMetric;
            for (int i = 2, Ub = IDString.Length; i < Ub; i += 2)
            {
                string tString = IDString[i];
                string cString = IDString[i + 1];
                switch (tString)
                {
                    case "CONDUCTIVITY":
                    case "COND":
                        {
                            M.Conductivity = modMisc.ConvertConductivity(cString, isMetric);
                            break;
                        }

                    case "DENSITY":
                    case "DENS":
                        {
                            M.Density = modMisc.ConvertDensity(cString, isMetric);
                            break;
                        }

                    case "LIKE":
                        {
                            DuplicateLikeMaterialFromName(PM, ref M, modMisc.RemoveQuotes(cString));
                            break;
                        }

                    case "RESISTANCE":
                        {
                            // A RESISTANCE marks the material as resistance-only; a TYPE key read
                            // later can change that.
                            M.MType = modEnums.MaterialType.Resistance;
                            M.Resistance = modMisc.ConvertResistance(cString, isMetric);
                            break;
                        }

                    case "SPECIFIC-HEAT":
                    case "S-H":
                        {
                            M.SpecificHeat = modMisc.ConvertSpecHt(cString, isMetric);
                            break;
                        }

                    case "THICKNESS":
                    case "TH":
                        {
                            M.Thickness = modMisc.ConvertLength(cString, isMetric);
                            break;
                        }

                    case "TYPE":
                        {
                            M.MType = modEnums.StringToEnumMaterialType(PM, cString);
                            break;
                        }

                    default:
                        {
                            modMisc.ErrorAndExit(PM, Strings.FMT_UnrecognisedInputNameForType, tString, IDString[1], "1037");
                            break;
                        }
                }
            }

            PM.INP.Materials.Add(M);
        }

        /// <summary>
        /// Builds a construction that refers either to a LAYERS set by name or to a single U-VALUE,
        /// and appends it to PM.INP.Constructions. LAYERS, U-VALUE and TYPE each set ConsType, so
        /// whichever of them comes last decides it.
        /// </summary>
        public static void ConvertDOEConstruction(clsProjectManager PM, string[] IDString)
        {
            clsINPConstruction C = new clsINPConstruction();
            C.Name = modMisc.RemoveQuotes(IDString[0]);
            for (int i = 2, Ub = IDString.Length; i < Ub; i += 2)
            {
                string tString = IDString[i];
                string cString = IDString[i + 1];
                switch (tString)
                {
                    case "ROUGHNESS":
                    case "C-USE-TABLE":
                    case "C-TABLE":
                    case "C-ROW":
                    case "C-RIGID-INS-RVAL":
                    case "RO":
                        {
                            break;
                        }

                    case "ABSORPTANCE":
                    case "ABS":
                        {
                            C.Absorptance = Convert.ToSingle(cString);
                            break;
                        }

                    case "LAYERS":
                    case "LA":
                        {
                            // Only the layer set's name is stored here; LayersIndex is not set by
                            // this method.
                            C.LayersName = modMisc.RemoveQuotes(cString);
                            C.ConsType = modEnums.ConstructionType.Layers;
                            break;
                        }

                    case "LIKE":
                        {
                            DuplicateLikeConstructionFromName(PM, ref C, modMisc.RemoveQuotes(cString));
                            break;
                        }

                    case "TYPE":
                        {
                            C.ConsType = modEnums.StringToEnumConstrType(PM, cString);
                            break;
                        }

                    case "U-VALUE":
                        {
                            C.ConsType = modEnums.ConstructionType.UValue;
                            // A braced U-value is not handled for constructions and is reported.
                            if (cString.Contains("{"))
                            {
                                modMisc.ErrorAndExit(PM, Strings.FMT_UnrecognisedInputsForType, IDString[1], "1110");
                            }
                            else
                            {
                                C.UValue = modMisc.ConvertUValue(cString, PM.INP.UseMetric);
                            }

                            break;
                        }

                    default:
                        {
                            modMisc.ErrorAndExit(PM, Strings.FMT_UnrecognisedInputNameForType, tString, IDString[1], "1038");
                            break;
                        }
                }

            }

            PM.INP.Constructions.Add(C);
        }

        /// <summary>
        /// Builds a floor, starting from a copy of Defaults.Floor for ordinary records, and stores
        /// it either as the new default or at the end of PM.INP.Floors, where spaces read
        /// afterwards pick it up as their parent.
        /// </summary>
        public static void ConvertDOEFloor(clsProjectManager PM, string[] IDString, bool isDefault)
        {
            clsINPFloor F = new clsINPFloor();
            F.Name = modMisc.RemoveQuotes(IDString[0]);
            if (PM.INP.Defaults.Floor != null)
            {
                if (isDefault == false)
                {
                    // DuplicateFloorDetails does not copy Name, so the record's own name, set just
                    // above, survives the copy.
                    DuplicateFloorDetails(ref F, PM.INP.Defaults.Floor);
                }
            }

            // Default lines begin their keywords at index 3, ordinary records at 2.
            int i = isDefault ? 3 : 2;
            for (int Ub = IDString.Length; i < Ub; i += 2)
            {
                string tString = IDString[i];
                string cString = IDString[i + 1];
                switch (tString)
                {
                    case "SHAPE":
                    case "C-DIAGRAM-DATA":
                        {
                            break;
                        }

                    case "AZIMUTH":
                        {
                            F.Azimuth = Convert.ToSingle(cString);
                            break;
                        }

                    case "FLOOR-HEIGHT":
                        {
                            // The literal {no_def} leaves FloorHeight as the default copy or the
                            // constructor set it.
                            if (cString != "{no_def}")
                            {
                                F.FloorHeight = modMisc.ConvertLength(cString, PM.INP.UseMetric);
                            }

                            break;
                        }

                    case "MULTIPLIER":
                        {
                            // The value must be an integer literal such as 3.
                            F.Multiplier = Convert.ToInt32(cString);
                            break;
                        }

                    case "POLYGON":
                        {
                            F.UsePolygon = true;
                            F.PolygonName = modMisc.RemoveQuotes(cString);
                            break;
                        }

                    case "SPACE-HEIGHT":
                        {
                            F.SpaceHeight = modMisc.ConvertLength(cString, PM.INP.UseMetric);
                            break;
                        }

                    case "X":
                        {
                            F.XValue = modMisc.ConvertLength(cString, PM.INP.UseMetric);
                            break;
                        }

                    case "Y":
                        {
                            F.YValue = modMisc.ConvertLength(cString, PM.INP.UseMetric);
                            break;
                        }

                    case "Z":
                        {
                            F.ZValue = modMisc.ConvertLength(cString, PM.INP.UseMetric);
                            break;
                        }

                    default:
                        {
                            modMisc.ErrorAndExit(PM, Strings.FMT_UnrecognisedInputNameForType, tString, IDString[1], "1039");
                            break;
                        }
                }
            }

            if (isDefault == true)
            {
                PM.INP.Defaults.Floor = F;
            }
            else
            {
                PM.INP.Floors.Add(F);
            }
        }

        /// <summary>
        /// Builds a glass type defined either by a glass-type code or by a shading coefficient,
        /// then checks that one of those two kinds was chosen and supplies a glass conductance for
        /// shading-coefficient glass that lacks one. The result is appended to PM.INP.GlassTypes.
        /// </summary>
        public static void ConvertDOEGlassType(clsProjectManager PM, string[] IDString)
        {
            clsINPGlassType G = new clsINPGlassType();
            G.Name = modMisc.RemoveQuotes(IDString[0]);
            for (int i = 2, Ub = IDString.Length; i < Ub; i += 2)
            {
                string tString = IDString[i];
                string cString = IDString[i + 1];
                switch (tString)
                {
                    case "C-PRODUCT-TYPE":
                    case "C-TYPE":
                    case "C-LOW-E-COATING":
                    case "C-TINT":
                    case "C-FRAME-TYPE":
                    case "C-AIR-SPACE":
                    case "C-NUM-PANES":
                    case "PANES":
                        {
                            G.NumPanes = Convert.ToInt32(cString);
                            break;
                        }

                    case "GLASS-CONDUCTANCE":
                    case "GLASS-CONDUCT":
                        {
                            G.GlassConductance = modMisc.ConvertUValue(cString, PM.INP.UseMetric);
                            break;
                        }

                    // A code always sets the kind to GlassTypeCode, even when SHADING-COEF came
                    // first.
                    case "GLASS-TYPE-CODE":
                        {
                            G.GlassTypeCode = modMisc.RemoveQuotes(cString);
                            G.GTType = modEnums.GlassTypeType.GlassTypeCode;
                            break;
                        }

                    case "OUTSIDE-EMISS":
                        {
                            G.OutsideEmiss = Convert.ToSingle(cString);
                            break;
                        }

                    case "SHADING-COEF":
                    case "S-C":
                        {
                            G.ShadingCoef = Convert.ToSingle(cString);
                            // SHADING-COEF sets the kind only while it is Unspecified, so with
                            // both keys present the code kind wins in either order: code first is
                            // left alone, code second overwrites.
                            if (G.GTType == modEnums.GlassTypeType.Unspecified)
                            {
                                G.GTType = modEnums.GlassTypeType.ShadingCoef;
                            }

                            break;
                        }

                    case "TYPE":
                        {
                            G.GTType = modEnums.StringToEnumGTType(PM, cString);
                            break;
                        }

                    case "VIS-TRANS":
                        {
                            G.VisTrans = Convert.ToSingle(cString);
                            break;
                        }

                    default:
                        {
                            modMisc.ErrorAndExit(PM, Strings.FMT_UnrecognisedInputNameForType, tString, IDString[1], "1040");
                            break;
                        }
                }
            }

            // Neither a code, a shading coefficient nor a TYPE key chose a kind.
            if (G.GTType == modEnums.GlassTypeType.Unspecified)
            {
                modMisc.ErrorAndExit(PM, Strings.STR_UnexpectedError, "1041");
            }

            // A TYPE value naming any kind other than the two handled here is reported.
            if (G.GTType != modEnums.GlassTypeType.GlassTypeCode)
            {
                if (G.GTType != modEnums.GlassTypeType.ShadingCoef)
                {
                    modMisc.ErrorAndExit(PM, Strings.STR_UnexpectedError, "1042");
                }
            }

            // A shading-coefficient glass with no GLASS-CONDUCTANCE, still 0, gets 5.028 and a log
            // entry naming it.
            if (G.GTType == modEnums.GlassTypeType.ShadingCoef)
            {
                if (G.GlassConductance == 0f)
                {
                    modMisc.AddCommentToLogFile(PM, Strings.FMT_NoConductanceGlassType, G.Name);
                    G.GlassConductance = 5.028f;
                }
            }

            PM.INP.GlassTypes.Add(G);
        }

        /// <summary>
        /// Builds a space and, for ordinary records, the activity that carries its internal loads.
        /// The space starts from Defaults.Space and the activity from Defaults.Activity;
        /// keyword/value pairs fill both, some keys consume extra tokens for parenthesised values,
        /// and loads given in kW or as a head count are turned into per-area figures with the space
        /// area. Ordinary spaces go to PM.INP.Spaces under the last floor, defaults replace
        /// Defaults.Space and Defaults.Activity, and SHAPE BOX generates a rectangular polygon.
        /// </summary>
        public static void ConvertDOESpace(clsProjectManager PM, string[] IDString, bool isDefault)
        {
            clsINPSpace S = new clsINPSpace();
            clsINPActivity A = new clsINPActivity();
            if (PM.INP.Defaults.Space != null)
            {
                if (isDefault == false)
                {
                    // DuplicateSpaceDetails copies Name too; it is replaced just below.
                    DuplicateSpaceDetails(ref S, PM.INP.Defaults.Space);
                }
            }

            if (PM.INP.Defaults.Activity != null)
            {
                if (isDefault == false)
                {
                    // Appends the default activity's list entries to the fresh object's empty
                    // lists; EquipSensible and EquipLatent are not copied and are rebuilt after
                    // parsing.
                    DuplicateActivityDetails(ref A, PM.INP.Defaults.Activity);
                }
            }

            S.Name = modMisc.RemoveQuotes(IDString[0]);
            int i = isDefault ? 3 : 2;
            int Ub = IDString.Length;
            float D = 0f;
            float W = 0f;
            // Shape stays NO-SHAPE unless SHAPE BOX is read; D and W are used only in that case.
            string Shape = "NO-SHAPE";
            // Set when the space names its activity with S-C; then no new activity is created for
            // it.
            bool doNotNeedSpaceCondition = false;
            while (i < Ub)
            {
                string tString = IDString[i];
                string cString = IDString[i + 1];
                switch (tString)
                {
                    case "AREA":
                    case "A":
                        {
                            S.Area = modMisc.ConvertArea(cString, PM.INP.UseMetric);
                            break;
                        }

                    case "AZIMUTH":
                    case "AZ":
                        {
                            S.BaseAzimuth = Convert.ToSingle(cString);
                            break;
                        }

                    case "D":
                        {
                            // D and W are used only for the BOX polygon and are converted to
                            // metric like other lengths.
                            D = modMisc.ConvertLength(cString, PM.INP.UseMetric);
                            break;
                        }

                    case "FLOOR-MULTIPLIER":
                    case "F-M":
                        {
                            S.FloorMultiplier = Convert.ToInt32(cString);
                            break;
                        }

                    case "HEIGHT":
                    case "H":
                        {
                            S.Height = modMisc.ConvertLength(cString, PM.INP.UseMetric);
                            break;
                        }

                    case "LOCATION":
                        {
                            S.LocationName = modPolygon.LocationNameForSpace(PM, cString);
                            break;
                        }

                    case "POLYGON":
                        {
                            S.UsePolygon = true;
                            S.PolygonName = modMisc.RemoveQuotes(cString);
                            break;
                        }

                    case "SHAPE":
                        {
                            // NO-SHAPE and POLYGON leave Shape unchanged; the break in the POLYGON
                            // branch leaves the switch, not the loop. Any other shape value is
                            // reported.
                            if (cString != "NO-SHAPE")
                            {
                                if (cString == "POLYGON")
                                {
                                    break;
                                }
                                else if (cString == "BOX")
                                {
                                    Shape = "BOX";
                                }
                                else
                                {
                                    modMisc.ErrorAndExit(PM, Strings.FMT_UnrecognisedInputNameForType, cString, tString, "1043");
                                }
                            }

                            break;
                        }

                    case "VOLUME":
                    case "V":
                        {
                            S.Volume = modMisc.ConvertVolume(cString, PM.INP.UseMetric);
                            break;
                        }

                    case "W":
                        {
                            W = modMisc.ConvertLength(cString, PM.INP.UseMetric);
                            break;
                        }

                    case "X":
                        {
                            S.XCoord = modMisc.ConvertLength(cString, PM.INP.UseMetric);
                            break;
                        }

                    case "Y":
                        {
                            S.YCoord = modMisc.ConvertLength(cString, PM.INP.UseMetric);
                            break;
                        }

                    case "Z":
                        {
                            S.ZCoord = modMisc.ConvertLength(cString, PM.INP.UseMetric);
                            break;
                        }

                    case "AIR-CHANGES/HR":
                        {
                            // Activity keys write to A, not S; they reach the model only if an
                            // activity is stored after parsing.
                            A.InfACH = Convert.ToSingle(cString);
                            break;
                        }

                    case "AREA/PERSON":
                        {
                            A.AreaPP = modMisc.ConvertArea(cString, PM.INP.UseMetric);
                            break;
                        }

                    case "C-ACTIVITY-DESC":
                        {
                            A.Description = modMisc.RemoveAsterix(modMisc.RemoveQuotes(cString));
                            break;
                        }

                    case "EQUIP-SCHEDULE":
                        {
                            cString = modMisc.RemoveBrackets(cString);
                            // Schedule lists are split at plain commas; each entry loses spaces
                            // and quotes and becomes one schedule name.
                            string[] mArray = cString.Split(new char[] { ',' });
                            mArray = modMisc.RemoveSpaces(mArray);
                            for (int j = 0; j < mArray.Length; j++)
                            {
                                A.EquipSchedName.Add(modMisc.RemoveQuotes(mArray[j]));
                            }

                            break;
                        }

                    case "EQUIP-SENSIBLE":
                        {
                            cString = modMisc.RemoveBrackets(cString);
                            string[] mArray = cString.Split(new char[] { ',' });
                            mArray = modMisc.RemoveSpaces(mArray);
                            for (int j = 0; j < mArray.Length; j++)
                            {
                                // Each entry is a fraction parsed without unit conversion; these
                                // lists are padded after parsing to match the equipment gains.
                                A.EquipSensible.Add(Convert.ToSingle(mArray[j]));
                            }

                            break;
                        }

                    case "EQUIP-LATENT":
                        {
                            cString = modMisc.RemoveBrackets(cString);
                            string[] mArray = cString.Split(new char[] { ',' });
                            mArray = modMisc.RemoveSpaces(mArray);
                            for (int j = 0; j < mArray.Length; j++)
                            {
                                A.EquipLatent.Add(Convert.ToSingle(mArray[j]));
                            }

                            break;
                        }

                    case "EQUIPMENT-W/AREA":
                    case "EQUIPMENT-KW":
                        {
                            // Once EQUIPMENT-KW has been read, a later EQUIPMENT-W/AREA is logged
                            // and skipped. The skip has to advance i itself because continue
                            // bypasses the i += 2 at the end of the loop.
                            if (tString == "EQUIPMENT-KW")
                            {
                                A.SpecEqBykW = true;
                            }
                            else if (A.SpecEqBykW)
                            {
                                // Case of someone entering area first with C-EQUIP-UNITS set to KW, then entering the KW value as well
                                // Ignore the area value
                                modMisc.AddCommentToLogFile(PM, Strings.FMT_EqWattsAreaIgnoredKWAlreadyDefined, S.Name);
                                i += 2;
                                continue;
                            }

                            cString = modMisc.RemoveBrackets(cString);
                            string[] mArray = cString.Split(new char[] { ',' });
                            mArray = modMisc.RemoveSpaces(mArray);
                            for (int j = 0; j < mArray.Length; j++)
                            {
                                // kW values and metric W/area values are stored as read; English
                                // W/area values are multiplied by 10.76391. kW figures are divided
                                // by the space area after parsing.
                                if (PM.INP.UseMetric || A.SpecEqBykW)
                                {
                                    // Don't convert these here is converted later on
                                    A.EquipWattsPerArea.Add(Convert.ToSingle(mArray[j]));
                                }
                                else
                                {
                                    A.EquipWattsPerArea.Add(Convert.ToSingle(mArray[j]) * Convert.ToSingle(10.76391));
                                }
                            }

                            break;
                        }

                    case "INF-FLOW/AREA":
                        {
                            if (PM.INP.UseMetric)
                            {
                                modMisc.DBGMSG("Metric and Inf-flow/Area");
                            }

                            // Stored unconverted in both unit systems; the metric case only emits
                            // a debug message.
                            A.InfFlowPerArea = Convert.ToSingle(cString);
                            break;
                        }

                    case "INF-METHOD":
                        {
                            if (cString != "AIR-CHANGE" && cString != "NONE")
                            {
                                modMisc.ErrorAndExit(PM, Strings.FMT_UnrecognisedInputNameForType, cString, tString, "1044");
                            }

                            break;
                        }

                    case "INF-SCHEDULE":
                        {
                            // Parenthesised form KEY, (, name, ): with KEY at 10, i moves to 11,
                            // the name is read from 12, token 13 must be ')', i moves to 12, and
                            // the closing i += 2 lands on 14, just past ')'.
                            if (cString == "(")
                            {
                                // Special PD case
                                i += 1; // Move past open parenthesis
                                cString = modMisc.RemoveQuotes(IDString[i + 1]);
                                if (IDString[i + 2] != ")")
                                {
                                    modMisc.ErrorAndExit(PM, Strings.STR_UnexpectedError, "1045");
                                }

                                i += 1; // Move past close parenthesis
                            }

                            A.InfSchedName = modMisc.RemoveQuotes(cString);
                            break;
                        }

                    case "LIGHTING-SCHEDULE":
                    case "LIGHTING-SCHEDUL":
                        {
                            if (cString == "(")
                            {
                                // Special PD case
                                i += 1; // Move past open parenthesis
                                cString = modMisc.RemoveQuotes(IDString[i + 1]);
                                if (IDString[i + 2] != ")")
                                {
                                    modMisc.ErrorAndExit(PM, Strings.STR_UnexpectedError, "1046");
                                }

                                i += 1; // Move past close parenthesis
                            }

                            cString = modMisc.RemoveBrackets(cString);
                            string[] mArray = cString.Split(new char[] { ',' });
                            mArray = modMisc.RemoveSpaces(mArray);
                            // Only one lighting schedule per space is accepted; a list of more
                            // than one is reported.
                            if (mArray.Length > 1)
                            {
                                // Error check as this will break monthly scheds
                                modMisc.ErrorAndExit(PM, Strings.STR_UnexpectedError, "1047");
                            }

                            A.LightSchedName.Add(modMisc.RemoveQuotes(mArray[0]));
                            break;
                        }

                    case "LIGHTING-W/AREA":
                    case "LIGHTING-KW":
                        {
                            if (tString == "LIGHTING-KW")
                            {
                                A.SpecLtBykW = true;
                            }

                            cString = modMisc.RemoveBrackets(cString);
                            // A single value, not a list; English W/area values get the same
                            // 10.76391 factor as equipment, kW values are kept for division by
                            // area later.
                            float f = Convert.ToSingle(cString);
                            if (!PM.INP.UseMetric && !A.SpecLtBykW)
                            {
                                // Don't convert this here is converted later on if is _IP
                                f = f * Convert.ToSingle(10.76391);
                            }

                            A.LightWattsPerArea.Add(f);
                            break;
                        }

                    case "NUMBER-OF-PEOPLE":
                        {
                            A.SpecNumPpl = true;
                            // The head count is parked in AreaPP and turned into area per person
                            // after parsing.
                            A.AreaPP = Convert.ToSingle(cString);
                            break;
                        }

                    case "PEOPLE-HG-LAT":
                        {
                            A.OccLatPP = modMisc.ConvertGain(cString, PM.INP.UseMetric);
                            break;
                        }

                    case "PEOPLE-HG-SENS":
                        {
                            A.OccSensPP = modMisc.ConvertGain(cString, PM.INP.UseMetric);
                            break;
                        }

                    case "PEOPLE-SCHEDULE":
                        {
                            A.OccSchedName = modMisc.RemoveQuotes(cString);
                            break;
                        }

                    case "S-C":
                    case "SPACE-CONDITIONS":
                        {
                            // The raw value is kept, quotes included, as the space's activity
                            // description.
                            S.ActivityDescr = cString;
                            doNotNeedSpaceCondition = true;
                            break;
                        }

                    case "SOURCE-POWER":
                        {
                            S.SourcePower = modMisc.ConvertGain(cString, PM.INP.UseMetric);
                            break;
                        }

                    case "ZONE-TYPE":
                        {
                            // Only the value PLENUM changes the space; other zone types leave
                            // IsPlenum as it was.
                            if (cString == "PLENUM")
                            {
                                S.IsPlenum = true;
                            }

                            break;
                        }

                    case "LIGHTING-TYPE":
                    case "FURNITURE-TYPE":
                    case "FURN-FRACTION":
                    case "FURN-WEIGHT":
                    case "LIGHT-REF-POINT1":
                    case "ZONE-FRACTION1":
                    case "LIGHT-SET-POINT1":
                    case "LIGHT-CTRL-TYPE1":
                    case "MAX-GLARE":
                    case "C-SCHEDULE-TYPE":
                    case "C-SUB-AREA":
                    case "C-OCC-TYPE":
                    case "C-SUB-SRC-BTUH":
                    case "C-SUB-SRC-KW":
                    case "C-LTG-AREA-TYP":
                    case "C-LTG-AREA":
                    case "C-LTG-CTRL-KW":
                    case "C-LTG-CTRL-TYPE":
                    case "LTG-CTRL-METHOD1":
                    case "TEMPERATURE":
                    case "MULTIPLIER":
                    case "TASK-LT-W/AREA":
                    case "TASK-LIGHT-SCH":
                    case "FLOOR-WEIGHT":
                    case "LIGHT-TO-SPACE":
                    case "DAYLIGHTING":
                    case "MIN-POWER-FRAC":
                    case "MIN-LIGHT-FRAC":
                    case "LTG-SPEC-METHOD":
                    case "LIGHT-RAD-FRAC":
                        {
                            break;
                        }

                    default:
                        {
                            // An unknown key is reported unless its value token is ')'.
                            if (cString != ")")
                            {
                                modMisc.ErrorAndExit(PM, Strings.FMT_UnrecognisedInputNameForType, tString, IDString[1], "1048");
                            }

                            break;
                        }
                }
                i += 2;
            }

            // A space belongs to the floor read most recently; with no floor read yet
            // ParentFloorIndex keeps its initial value, which DuplicateSpaceDetails does not copy.
            Ub = PM.INP.Floors.Count;
            if (Ub > 0)
            {
                S.ParentFloorIndex = Ub - 1;
            }

            // We have finished the defaulting etc. of the static values. Now fill in nonstored ones

            // Sort out Equip-Watts/Area but now its there are Equip Sensible/Latent mismatches
            for (int j = 0; j < A.EquipWattsPerArea.Count; j++)
            {
                // Ensures one sensible and one latent fraction per equipment gain: both missing
                // gives 1 and 0; only sensible missing gives 1 − latent, so latent 0.2 gives
                // sensible 0.8; only latent missing gives 1 − sensible.
                bool itemMissing1 = j >= A.EquipSensible.Count;
                bool itemMissing2 = j >= A.EquipLatent.Count;
                if (itemMissing1 && itemMissing2)
                {
                    A.EquipSensible.Add(1f);
                    A.EquipLatent.Add(0f);
                }
                else if (itemMissing1 && itemMissing2 == false)
                {
                    A.EquipSensible.Add(1f - A.EquipLatent[j]);
                }
                else if (itemMissing2 && itemMissing1 == false)
                {
                    A.EquipLatent.Add(1f - A.EquipSensible[j]);
                }
            }

            // An activity is created only for an ordinary space that did not name one with S-C; a
            // default space's activity becomes Defaults.Activity whether or not S-C was given.
            if (doNotNeedSpaceCondition == false && isDefault == false)
            {
                // A space named Office1 that still carries the placeholder description gets an
                // activity called ACTIVITY Office1.
                if (A.Description == "DOES NOT EXIST")
                {
                    // this space used default data for the activity and was
                    // not associated with an activity
                    A.Description = "ACTIVITY " + S.Name;
                }

                // Added before its index is taken, so ActivityIndex is the position of this
                // activity in PM.INP.Activities.
                PM.INP.Activities.Add(A);
                S.ActivityDescr = A.Description;
                S.ActivityIndex = PM.INP.Activities.Count - 1;
                // kW and head-count figures are converted only when the space has a non-zero area;
                // with area 0 the values stay raw and the Spec flags stay set.
                if (A.SpecEqBykW || A.SpecLtBykW || A.SpecNumPpl)
                {
                    if (S.Area != 0f)
                    {
                        if (A.SpecEqBykW)
                        {
                            Ub = A.EquipWattsPerArea.Count;
                            for (i = 0; i < Ub; i++)
                            {
                                // 2 kW over an area of 40 becomes 1000 × 2 / 40 = 50 per unit
                                // area.
                                A.EquipWattsPerArea[i] = 1000f * (A.EquipWattsPerArea[i] / S.Area); // Pretty big division error potential here, means that it is always in W/m/2
                            }

                            A.SpecEqBykW = false;
                        }

                        if (A.SpecLtBykW)
                        {
                            Ub = A.LightWattsPerArea.Count;
                            for (i = 0; i < Ub; i++)
                            {
                                // Same conversion as equipment: 1.5 kW over 30 becomes 50.
                                A.LightWattsPerArea[i] = 1000f * (A.LightWattsPerArea[i] / S.Area); // Pretty big division error potential here, means that it is always in W/m/2
                            }

                            A.SpecLtBykW = false;
                        }

                        // The head count becomes area per person: area 200 with 10 people gives
                        // 20. Zero people clears the occupancy schedule name instead of dividing.
                        if (A.SpecNumPpl)
                        {
                            if (A.AreaPP == 0f)
                            {
                                A.OccSchedName = "";
                            }
                            else
                            {
                                // A.AreaPP is Nppl on input
                                A.AreaPP = S.Area / A.AreaPP; // Pretty big division error potential here, means that it is always in m2/p
                            }
                        }

                        A.SpecNumPpl = false;
                    }
                }
            }
            else if (isDefault)
            {
                PM.INP.Defaults.Activity = A;
            }

            if (isDefault == false)
            {
                i = PM.INP.Spaces.Count;
                PM.INP.Spaces.Add(S);
            }
            else
            {
                PM.INP.Defaults.Space = S;
            }

            // SHAPE BOX creates a polygon named "BOX " + space name with corners (0,0), (W,0),
            // (W,D), (0,D) labelled FRONT, RIGHT, BACK, LEFT; W = 10, D = 6 gives a 10 × 6
            // rectangle. The space is switched to polygon placement under that name.
            if (Shape == "BOX")
            {
                clsINPPolygon BoxPoly = new clsINPPolygon();
                BoxPoly.Name = "BOX " + S.Name;
                S.PolygonName = BoxPoly.Name;
                S.UsePolygon = true;
                BoxPoly.AddVertex(0f, 0f, "FRONT");
                BoxPoly.AddVertex(W, 0f, "RIGHT");
                BoxPoly.AddVertex(W, D, "BACK");
                BoxPoly.AddVertex(0f, D, "LEFT");
                PM.INP.Polygons.Add(BoxPoly);
            }
        }

        /// <summary>
        /// Builds a polygon from vertex tokens: each pair is a vertex name and an (x, y) value.
        /// Brackets are removed, the text is split at commas, and the first two parts are trimmed
        /// and converted as lengths, so each value needs at least one comma.
        /// </summary>
        public static void ConvertDOEPolygon(clsProjectManager PM, string[] IDString)
        {
            clsINPPolygon polygonData = new clsINPPolygon();
            polygonData.Name = modMisc.RemoveQuotes(IDString[0]);
            for (int i = 2, Ub = IDString.Length; i < Ub; i += 2)
            {
                string id = IDString[i];
                string xString, yString;
                string vString = modMisc.RemoveBrackets(IDString[i + 1]);
                xString = vString.Split(new char[] { ',' })[0];
                yString = vString.Split(new char[] { ',' })[1];
                float x = modMisc.ConvertLength(xString.Trim(), PM.INP.UseMetric);
                float y = modMisc.ConvertLength(yString.Trim(), PM.INP.UseMetric);
                clsINPVertex V = new clsINPVertex();
                V.Name = id;
                V.AddCoord(x, y);
                polygonData.Vertices.Add(V);
            }

            PM.INP.Polygons.Add(polygonData);
        }

        /// <summary>
        /// Fills PM.INP.Holidays with day-of-year numbers. A record named "Standard US Holidays"
        /// adds a fixed list of ten days; any other record must give MONTHS and DAYS lists of equal
        /// length, each pair becoming one day number. New entries are appended after any already
        /// present.
        /// </summary>
        public static void ConvertDOEHolidays(clsProjectManager PM, string[] IDString)
        {
            int I = PM.INP.Holidays.Count();
            string[] aArray = null;
            bool gotDandR = false;
            string[] mArray = null;
            bool usingUSHols = true;
            if (modMisc.RemoveQuotes(IDString[0]) == "Standard US Holidays")
            {
                PM.INP.Holidays.Add(1);
                PM.INP.Holidays.Add(15);
                PM.INP.Holidays.Add(50);
                PM.INP.Holidays.Add(148);
                PM.INP.Holidays.Add(185);
                PM.INP.Holidays.Add(246);
                PM.INP.Holidays.Add(281);
                PM.INP.Holidays.Add(282);
                PM.INP.Holidays.Add(326);
                PM.INP.Holidays.Add(359);
            }
            else
            {
                // Only TYPE, DAYS and MONTHS are accepted; TYPE is read past without being stored.
                for (int i = 2, Ub = IDString.Length; i < Ub; i += 2)
                {
                    string tString = IDString[i];
                    string cString = IDString[i + 1];
                    switch (tString)
                    {
                        case "TYPE":
                            {
                                break;
                            }

                        case "DAYS":
                            {
                                gotDandR = true;
                                cString = modMisc.RemoveBrackets(cString);
                                aArray = cString.Split(new char[] { ',' });
                                aArray = modMisc.RemoveSpaces(aArray);
                                break;
                            }

                        case "MONTHS":
                            {
                                gotDandR = true;
                                cString = modMisc.RemoveBrackets(cString);
                                mArray = cString.Split(new char[] { ',' });
                                mArray = modMisc.RemoveSpaces(mArray);
                                break;
                            }

                        default:
                            {
                                modMisc.ErrorAndExit(PM, Strings.FMT_UnrecognisedInputNameForType, tString, IDString[1], "1049");
                                break;
                            }
                    }
                }

                // usingUSHols is never set false, so a named holiday record without DAYS or MONTHS
                // is always reported here.
                if (usingUSHols && (gotDandR == false))
                {
                    modMisc.ErrorAndExit(PM, Strings.STR_UnexpectedError, "1050");
                }

                if (gotDandR)
                {
                    // Both lists are needed once either one is given.
                    if (mArray is null || aArray is null)
                    {
                        modMisc.ErrorAndExit(PM, Strings.STR_UnexpectedError, "1051");
                    }
                }

                int j, k, l = 0;
                // Each month needs a matching day at the same position.
                if (gotDandR && mArray.Length != aArray.Length)
                {
                    modMisc.ErrorAndExit(PM, Strings.STR_UnexpectedError, "1052");
                }

                if (gotDandR)
                {
                    for (int i = 0; i < mArray.Length; i++)
                    {
                        j = Convert.ToInt32(mArray[i]);
                        k = Convert.ToInt32(aArray[i]);
                        // l is the number of days before month j in a 365-day year, so MONTHS 3
                        // with DAYS 17 gives 59 + 17 = 76. A month outside 1–12 leaves l at its
                        // previous value.
                        switch (j)
                        {
                            case 1:
                                {
                                    l = 0;
                                    break;
                                }

                            case 2:
                                {
                                    l = 31;
                                    break;
                                }

                            case 3:
                                {
                                    l = 59;
                                    break;
                                }

                            case 4:
                                {
                                    l = 90;
                                    break;
                                }

                            case 5:
                                {
                                    l = 120;
                                    break;
                                }

                            case 6:
                                {
                                    l = 151;
                                    break;
                                }

                            case 7:
                                {
                                    l = 181;
                                    break;
                                }

                            case 8:
                                {
                                    l = 212;
                                    break;
                                }

                            case 9:
                                {
                                    l = 243;
                                    break;
                                }

                            case 10:
                                {
                                    l = 273;
                                    break;
                                }

                            case 11:
                                {
                                    l = 304;
                                    break;
                                }

                            case 12:
                                {
                                    l = 334;
                                    break;
                                }
                        }

                        PM.INP.Holidays.Add(l + k);
                        I += 1;
                    }
                }
            }
        }

        /// <summary>
        /// Builds a zone tied to a space by name. The zone name is taken from the record name plus
        /// " Zone" before any key is read, so a SPACE key changes SpaceName but not Name.
        /// Unconditioned and plenum zones have both temperature schedules replaced by "APPLY NO
        /// SCHEDULE" after parsing. The result becomes the default or is appended to
        /// PM.INP.ZonesINP.
        /// </summary>
        public static void ConvertDOEZone(clsProjectManager PM, string[] IDString, bool isDefault)
        {
            clsINPZoneINP Z = new clsINPZoneINP();
            if (PM.INP.Defaults.Zone != null)
            {
                if (isDefault == false)
                {
                    // DuplicateZoneDetails copies SpaceName; it is replaced just below.
                    DuplicateZoneDetails(ref Z, PM.INP.Defaults.Zone);
                }
            }

            Z.SpaceName = modMisc.RemoveQuotes(IDString[0]);
            Z.Name = Z.SpaceName + " Zone";
            int i = isDefault ? 3 : 2;
            for (int Ub = IDString.Length; i < Ub; i += 2)
            {
                string tString = IDString[i];
                string cString = IDString[i + 1];
                switch (tString)
                {
                    case "SIZING-OPTION":
                    case "TERMINAL-TYPE":
                    case "C-EXH-FAN-BHP":
                    case "C-EF-MOTOR-EFF":
                    case "C-EXH-FAN-NOM-HP":
                    case "BBRD-LOOP":
                    case "BASEBOARD-CTRL":
                    case "EXHAUST-FAN-CTRL":
                    case "FLOW/AREA":
                    case "OA-FLOW/PER":
                    case "OA-CFM/PER":
                    case "THERMOSTAT-TYPE":
                    case "THROTTLING-RANGE":
                    case "MIN-CFM-RATIO":
                    case "OUTSIDE-AIR-FLOW":
                    case "EXHAUST-FLOW":
                    case "EXHAUST-EFF":
                    case "EXHAUST-STATIC":
                    case "MIN-FLOW-RATIO":
                    case "MIN-FLOW/AREA":
                    case "OA-FLOW/AREA":
                    case "MIN-FLOW-SCH":
                    case "ASSIGNED-FLOW":
                    case "MAX-HEAT-RATE":
                    case "MAX-COOL-RATE":
                    case "HMAX-FLOW-RATIO":
                    case "HMIN-FLOW-RATIO":
                    case "MIN-FLOW-CTRL":
                    case "EXHAUST-KW/FLOW":
                        {
                            break;
                        }
                    case "COOL-TEMP-SCH":
                        {
                            Z.CoolSchedName = modMisc.RemoveQuotes(cString);
                            break;
                        }
                    case "DESIGN-COOL-T":
                        {
                            Z.CoolT = modMisc.ConvertTemp(cString, PM.INP.UseMetric);
                            break;
                        }
                    case "DESIGN-HEAT-T":
                        {
                            Z.HeatT = modMisc.ConvertTemp(cString, PM.INP.UseMetric);
                            break;
                        }
                    case "HEAT-TEMP-SCH":
                        {
                            Z.HeatSchedName = modMisc.RemoveQuotes(cString);
                            break;
                        }
                    case "SPACE":
                        {
                            Z.SpaceName = modMisc.RemoveQuotes(cString);
                            break;
                        }
                    case "TYPE":
                    case "ZONE-TYPE":
                        {
                            Z.ZType = modEnums.StringToEnumZoneINPType(PM, cString);
                            break;
                        }
                    case "Z-C":
                    case "ZONE-CONTROL":
                        {
                            // Stored as given, quotes included, unlike the schedule names above.
                            Z.ZoneTypeName = cString;
                            break;
                        }
                    default:
                        {
                            modMisc.ErrorAndExit(PM, Strings.FMT_UnrecognisedInputNameForType, tString, IDString[1], "1053");
                            break;
                        }
                }
            }

            // Runs after every key, so HEAT-TEMP-SCH and COOL-TEMP-SCH values are discarded for
            // these zone types. The non-short-circuit | on two bools gives the same result as ||.
            if (Z.ZType == modEnums.ZoneINPType.Unconditioned | Z.ZType == modEnums.ZoneINPType.Plenum)
            {
                Z.HeatSchedName = "APPLY NO SCHEDULE";
                Z.CoolSchedName = "APPLY NO SCHEDULE";
            }

            if (isDefault == true)
            {
                PM.INP.Defaults.Zone = Z;
            }
            else
            {
                PM.INP.ZonesINP.Add(Z);
            }
        }

        /// <summary>
        /// Builds an annual schedule from three parallel lists: MONTH and DAY give the end date of
        /// each period and WEEK-SCHEDULES names the week schedule used up to it. All three must be
        /// present with the same count, e.g. MONTH (6,12), DAY (30,31) and two week names give two
        /// periods. Library entries are skipped without storing anything.
        /// </summary>
        public static void ConvertDOESchedulePD(clsProjectManager PM, string[] IDString)
        {
            clsINPAnnualSchedule A = new clsINPAnnualSchedule();
            A.Name = modMisc.RemoveQuotes(IDString[0]);
            if (IDString[2].Contains("LIBRARY-ENTRY"))
            {
                // Not supported for the purposes of this conversion
                return;
            }

            int i = 2;
            int Ub = IDString.Length;
            int DayLen = 0;
            int MonLen = 0;
            int WeekLen = 0;
            while (i < Ub)
            {
                string tString = IDString[i];
                string cString = IDString[i + 1];
                switch (tString)
                {
                    case "DAY":
                        {
                            cString = modMisc.RemoveBrackets(cString);
                            string[] eArray = cString.Split(new char[] { ',' });
                            eArray = modMisc.RemoveSpaces(eArray);
                            for (int j = 0; j < eArray.Length; j++)
                            {
                                // &D repeats the previous entry, so it cannot be first. The list
                                // index matches j only while the list started empty, so each of
                                // these keys is read once per record.
                                if (eArray[j] == "&D")
                                {
                                    A.EndDays.Add(A.EndDays[j - 1]);
                                }
                                else
                                {
                                    A.EndDays.Add(Convert.ToInt32(eArray[j]));
                                }
                            }

                            DayLen = eArray.Length;
                            break;
                        }

                    case "MONTH":
                        {
                            cString = modMisc.RemoveBrackets(cString);
                            string[] eArray = cString.Split(new char[] { ',' });
                            eArray = modMisc.RemoveSpaces(eArray);
                            for (int j = 0; j < eArray.Length; j++)
                            {
                                if (eArray[j] == "&D")
                                {
                                    A.EndMonths.Add(A.EndMonths[j - 1]);
                                }
                                else
                                {
                                    A.EndMonths.Add(Convert.ToInt32(eArray[j]));
                                }
                            }

                            MonLen = eArray.Length;
                            break;
                        }

                    case "TYPE":
                        {
                            // The schedule type is parsed by modEnums from the raw value.
                            A.ASType = modEnums.StringToEnumScheduleType(PM, cString);
                            break;
                        }

                    case "WEEK-SCHEDULES":
                        {
                            cString = modMisc.RemoveBrackets(cString);
                            string[] eArray = cString.Split(new char[] { ',' });
                            eArray = modMisc.RemoveSpaces(eArray);
                            for (int j = 0; j < eArray.Length; j++)
                            {
                                if (eArray[j] == "&D")
                                {
                                    A.WeekSchedName.Add(A.WeekSchedName[j - 1]);
                                }
                                else
                                {
                                    A.WeekSchedName.Add(modMisc.RemoveQuotes(eArray[j]));
                                }
                            }

                            WeekLen = eArray.Length;
                            break;
                        }

                    default:
                        {
                            modMisc.ErrorAndExit(PM, Strings.FMT_UnrecognisedInputNameForType, tString, IDString[1], "1054");
                            break;
                        }
                }

                i += 2;
            }

            // MONTH is required, and then all three lists must have matching counts.
            if (MonLen == 0)
            {
                modMisc.ErrorAndExit(PM, Strings.STR_UnexpectedError, "1055");
            }

            if (MonLen != DayLen || DayLen != WeekLen)
            {
                modMisc.ErrorAndExit(PM, Strings.STR_UnexpectedError, "1056");
            }

            PM.INP.AnnualSchedules.Add(A);
        }

        /// <summary>
        /// Converts a SCHEDULE record, whose THRU month/day blocks each describe one week, into an
        /// annual schedule plus the week and day schedules it refers to. Each THRU starts a block
        /// with fresh day-schedule objects named after the annual schedule and the block number;
        /// day tags such as (WD) or (ALL) either name existing day schedules or carry inline hourly
        /// values. Values go into the day objects, the tags map them into the week schedule's ten
        /// day slots, and the finished schedules are appended. DoingMultiValues and
        /// ConvertingHOURLY keep the setting of the last tag processed and decide what is stored
        /// after the loop.
        /// </summary>
        public static void ConvertDOEScheduleOther(clsProjectManager PM, string[] IDString)
        {
            string s;
            string[] tVals;
            string[] tArray;
            int maxidx;
            int NumBlocks = 0;
            // doAll records whether the last tag read was (ALL); doAllAndWEH is only ever set
            // false in the code shown.
            bool doAll = false;
            bool doAllAndWEH = false;
            bool DoingMultiValues = false;
            bool ConvertingHOURLY = false;
            clsINPDaySchedule tA = new clsINPDaySchedule();
            // The per-weekday holders are created once and not renewed at each THRU block.
            clsINPDaySchedule monSched = new clsINPDaySchedule();
            clsINPDaySchedule tueSched = new clsINPDaySchedule();
            clsINPDaySchedule wedSched = new clsINPDaySchedule();
            clsINPDaySchedule thuSched = new clsINPDaySchedule();
            clsINPDaySchedule friSched = new clsINPDaySchedule();
            clsINPDaySchedule tE = new clsINPDaySchedule();
            clsINPDaySchedule tF = new clsINPDaySchedule();
            clsINPDaySchedule hol = new clsINPDaySchedule();
            clsINPDaySchedule weH = new clsINPDaySchedule();
            clsINPDaySchedule tWeek = new clsINPDaySchedule();
            clsINPWeekSchedule weekSched = new clsINPWeekSchedule();
            clsINPAnnualSchedule annualSched = new clsINPAnnualSchedule();
            annualSched.Name = modMisc.RemoveQuotes(IDString[0]);
            // Stops at Ub - 1 so IDString[i + 1] always exists; several cases advance i by extra
            // tokens inside the switch.
            for (int i = 2, Ub = IDString.Length; i < Ub - 1; i += 2)
            {
                string tString = IDString[i];
                string cString = IDString[i + 1];
                switch (tString)
                {
                    case "THRU":
                        {
                            // The tokens after THRU are a month name and a day number: THRU, DEC,
                            // 31 stores the end month from MonthNameToNumber and end day 31.
                            annualSched.EndMonths.Add(modMisc.MonthNameToNumber(cString));
                            annualSched.EndDays.Add(Convert.ToInt32(IDString[i + 2]));
                            NumBlocks += 1;
                            // The previous block's week schedule is stored when a new block
                            // starts; the last block's is stored after the loop, so N THRU blocks
                            // yield N week schedules.
                            if (NumBlocks > 1)
                            {
                                PM.INP.WeekSchedules.Add(weekSched);
                            }

                            tWeek = new clsINPDaySchedule();
                            tA = new clsINPDaySchedule();
                            tE = new clsINPDaySchedule();
                            tF = new clsINPDaySchedule();
                            hol = new clsINPDaySchedule();
                            weH = new clsINPDaySchedule();
                            weekSched = new clsINPWeekSchedule();
                            // Names follow "<annual> Weekly N", "<annual> Weekdays N" and so on, N
                            // being the block number.
                            weekSched.Name = annualSched.Name + " Weekly "  + NumBlocks;
                            tWeek.Name = annualSched.Name + " All Days "  + NumBlocks;
                            tA.Name = annualSched.Name + " Weekdays "  + NumBlocks;
                            tE.Name = annualSched.Name + " Saturdays "  + NumBlocks;
                            tF.Name = annualSched.Name + " Sundays "  + NumBlocks;
                            hol.Name = annualSched.Name + " Holidays "  + NumBlocks;
                            weH.Name = annualSched.Name + " Weekends and Holidays "  + NumBlocks;
                            // A six-token record (name, type, THRU, month, day, week name) only
                            // references an existing week schedule: that name is recorded and the
                            // annual schedule is stored at once, with no week or day schedule
                            // created.
                            if (Ub == 6)
                            {
                                weekSched.Name = IDString[5];
                                annualSched.WeekSchedName.Add(weekSched.Name);
                                PM.INP.AnnualSchedules.Add(annualSched);
                                return;
                            }
                            else
                            {
                                annualSched.WeekSchedName.Add(weekSched.Name);
                            }

                            doAll = false;
                            doAllAndWEH = false;
                            // Together with the loop's i += 2 this steps over THRU, the month and
                            // the day.
                            i += 1; // To skip over the day number
                            break;
                        }

                    case "TYPE":
                        {
                            annualSched.ASType = modEnums.StringToEnumScheduleType(PM, cString);
                            break;
                        }

                    case "(WD)":
                    case "(WEH)":
                    case "(ALL)":
                    case "(SAT)":
                    case "(SUN)":
                    case "(HOL)":
                    case "(MON)":
                    case "(TUE)":
                    case "(WED)":
                    case "(THU)":
                    case "(FRI)":
                        {
                            // The token two places after the tag decides how the values that
                            // follow are coded.
                            if ((i + 2) <= IDString.Length)
                            {
                                if (IDString.Length > i + 2 && IDString[i + 2] == "TEMP")
                                {
                                    // we have a temperature schedule
                                    annualSched.ASType = modEnums.ScheduleType.Temperature;
                                    weekSched.WSType = modEnums.ScheduleType.Temperature;
                                    // Skipping two tokens leaves i on TEMP, so the value list read
                                    // below is the token after TEMP.
                                    i += 2;
                                    DoingMultiValues = false;
                                }
                                else if (IDString.Length > i + 2 && IDString[i + 2] == "VALUES")
                                {
                                    // A second VALUES three tokens later means hour-range/value
                                    // groups, and only (ALL) may use that form.
                                    if (i + 5 < IDString.Length && IDString[i + 5] == "VALUES")
                                    {
                                        DoingMultiValues = true;
                                        // Process seperately below. Have to do these now as the values are stored as schedule defns not refs
                                        if (tString != "(ALL)")
                                        {
                                            modMisc.ErrorAndExit(PM, Strings.STR_UnexpectedError, "1057");
                                        }
                                        // Annual schedule shifts over so no +=2
                                    }
                                    else
                                    {
                                        // We have a fractional schedule
                                        annualSched.ASType = modEnums.ScheduleType.Multiplier;
                                        weekSched.WSType = modEnums.ScheduleType.Multiplier;
                                        // As with TEMP, i now rests on VALUES and the value list
                                        // is the next token.
                                        i += 2;
                                        DoingMultiValues = false;
                                    }
                                }
                                else if (PM.PathINP.ToLowerInvariant().EndsWith(".in"))
                                {
                                    // This will probably be a GenOPT/OCC file or Conditions List saved as a DOE schedule
                                    DoingMultiValues = true;
                                    // For a file path ending in .in, a tag followed by neither
                                    // TEMP nor VALUES is also read as hour-range groups, again
                                    // only for (ALL).
                                    if (tString != "(ALL)")
                                    {
                                        modMisc.ErrorAndExit(PM, Strings.STR_UnexpectedError, "1058");
                                    }
                                }
                                else
                                {
                                    // Otherwise the tag's value names an existing day schedule,
                                    // and the week schedule takes the annual schedule's type.
                                    weekSched.WSType = annualSched.ASType;
                                    ConvertingHOURLY = true;
                                }
                            }
                            else
                            {
                                modMisc.ErrorAndExit(PM, Strings.STR_UnexpectedError, "1059");
                            }

                            if (tString == "(ALL)")
                            {
                                doAll = true;
                            }
                            else
                            {
                                doAll = false;
                            }

                            if (DoingMultiValues)
                            {
                                // Counts the tokens after the tag that start with '(' while
                                // stepping over VALUES tokens, which are counted in nG2. From the
                                // tag at i, the tokens (1,8), VALUES, (0.1), (9,17), VALUES, (1)
                                // give numGroups 4 and nG2 2.
                                int numGroups = 0;
                                int nG2 = 0;
                                while (true)
                                {
                                    if ((i + numGroups + nG2 + 1) >= Ub)
                                    {
                                        break;
                                    }

                                    if (IDString[i + numGroups + nG2 + 1] == "VALUES")
                                    {
                                        nG2 += 1;
                                    }

                                    if (IDString[i + numGroups + nG2 + 1].StartsWith("(") == false)
                                    {
                                        break;
                                    }

                                    numGroups += 1;
                                }

                                // Groups come in hour-range/value pairs, so the count must be even
                                // and non-zero.
                                if (numGroups % 2 != 0 | numGroups == 0)
                                {
                                    modMisc.ErrorAndExit(PM, Strings.STR_UnexpectedError, "1060");
                                }

                                // Can do the pieces in sequential order
                                for (int k = 0; k <= (numGroups + nG2 - 1); k += 2)
                                {
                                    // In the example above, k = 0 reads (1,8), steps over VALUES
                                    // and writes 0.1 to hours 1–8; k = 3 reads (9,17), steps over
                                    // VALUES and writes 1 to hours 9–17. A range with a single
                                    // number covers one hour, and hours not named keep their
                                    // earlier values.
                                    s = IDString[i + 1 + k];
                                    s = modMisc.RemoveBrackets(s);
                                    int hStart = Convert.ToInt32(s.Split(new char[] { ',' })[0]);
                                    int hEnd;
                                    if (s.Split(new char[] { ',' }).Length == 1)
                                    {
                                        // Sub-day with no comma (probably)
                                        hEnd = hStart;
                                    }
                                    else
                                    {
                                        hEnd = Convert.ToInt32(s.Split(new char[] { ',' })[1]);
                                    }
                                    // Now handle values (lots of ways it can be coded)
                                    if (IDString[i + 2 + k] == "VALUES")
                                    {
                                        k += 1; // Some options have a repeated 'VALUE'
                                    }

                                    s = modMisc.RemoveBrackets(IDString[i + 2 + k]);
                                    float v = Convert.ToSingle(s);
                                    for (int h = hStart; h <= hEnd; h++)
                                    {
                                        // Hours are 1-based in the file and 0-based in Values, so
                                        // hour 1 is Values[0].
                                        tWeek.Values[h - 1] = v;
                                    }
                                }

                                PM.INP.DaySchedules.Add(tWeek);
                                // In the example i advances 4 + 2 − 1 = 5 here and 2 more at the
                                // loop end, 7 tokens in all: the tag and six group tokens.
                                i += numGroups + nG2 - 1; // Have already picked up 1 and the loop adds another
                            }
                            else
                            {
                                if (ConvertingHOURLY)
                                {
                                    // The tag's value is a day-schedule name; a bare (1,24)
                                    // becomes "<annual> daily" instead.
                                    string valueString1 = modMisc.RemoveQuotes(cString);
                                    if (valueString1 == "(1,24)")
                                    {
                                        valueString1 = annualSched.Name + " daily"; // Only one (1,24) allowed so won't produce duplicates
                                    }

                                    // In this mode the day objects only carry the name into the
                                    // week schedule; they are not stored as day schedules.
                                    switch (tString)
                                    {
                                        case "(ALL)":
                                            {
                                                tWeek.Name = valueString1;
                                                break;
                                            }

                                        case "(WD)":
                                            {
                                                tA.Name = valueString1;
                                                break;
                                            }

                                        case "(WEH)":
                                            {
                                                weH.Name = valueString1;
                                                break;
                                            }

                                        case "(MON)":
                                            {
                                                monSched.Name = valueString1;
                                                break;
                                            }

                                        case "(TUE)":
                                            {
                                                tueSched.Name = valueString1;
                                                break;
                                            }

                                        case "(WED)":
                                            {
                                                wedSched.Name = valueString1;
                                                break;
                                            }

                                        case "(THU)":
                                            {
                                                thuSched.Name = valueString1;
                                                break;
                                            }

                                        case "(FRI)":
                                            {
                                                friSched.Name = valueString1;
                                                break;
                                            }

                                        case "(SAT)":
                                            {
                                                tE.Name = valueString1;
                                                break;
                                            }

                                        case "(SUN)":
                                            {
                                                tF.Name = valueString1;
                                                break;
                                            }

                                        case "(HOL)":
                                            {
                                                hol.Name = valueString1;
                                                break;
                                            }

                                        default:
                                            {
                                                modMisc.ErrorAndExit(PM, Strings.STR_UnexpectedError, "1115");
                                                break;
                                            }
                                    }
                                }
                                else
                                {
                                    // variables for those inputs that are split acrss several lines
                                    s = IDString[i + 1];
                                    // A value list split over several tokens has the following
                                    // tokens joined on until the text ends with ')'.
                                    if (s.EndsWith(")") == false)
                                        s += RestOfLongString(IDString, i);
                                    s = modMisc.RemoveBrackets(s);
                                    // Exactly 24 hourly slots, all blank to start, since the file
                                    // may give fewer values.
                                    tVals = new string[24];
                                    for (int col = 0; col <= 23; col++)
                                    {
                                        tVals[col] = "";
                                    }
                                    // This is to ensure that blank spaces are defaulted to the previous
                                    // value in the rest of the process
                                    tArray = s.Split(new char[] { ',' });
                                    maxidx = tArray.Length;
                                    // The list may hold at most 24 values.
                                    for (int j = 0; j < maxidx; j++)
                                    {
                                        tVals[j] = tArray[j];
                                    }

                                    tVals = modMisc.RemoveSpaces(tVals);
                                    for (int j = 0; j < maxidx; j++)
                                    {
                                        // &D copies the hour before, so (0,0,&D,1) becomes 0, 0,
                                        // 0, 1; it cannot be first.
                                        if (tVals[j] == "&D")
                                        {
                                            tVals[j] = tVals[j - 1];
                                        }
                                    }

                                    // Hours after the last given value repeat it: four values fill
                                    // hours 5–24 with the fourth.
                                    for (int j = maxidx; j < 24; j++)
                                    {
                                        tVals[j] = tVals[j - 1];
                                    }

                                    // Each tag parses its 24 values into its own day object, typed
                                    // like the annual schedule, and stores it. (MON) to (FRI) have
                                    // no case here, so in this inline form they are reported; they
                                    // are accepted only as named day-schedule references.
                                    switch (tString)
                                    {
                                        case "(ALL)":
                                            {
                                                tWeek.DSType = annualSched.ASType;
                                                for (int j = 0; j < 24; j++)
                                                {
                                                    tWeek.Values[j] = Convert.ToSingle(tVals[j]);
                                                }

                                                PM.INP.DaySchedules.Add(tWeek);
                                                break;
                                            }

                                        case "(WD)":
                                            {
                                                tA.DSType = annualSched.ASType;
                                                for (int j = 0; j < 24; j++)
                                                {
                                                    tA.Values[j] = Convert.ToSingle(tVals[j]);
                                                }

                                                PM.INP.DaySchedules.Add(tA);
                                                break;
                                            }

                                        case "(WEH)":
                                            {
                                                weH.DSType = annualSched.ASType;
                                                for (int j = 0; j < 24; j++)
                                                {
                                                    weH.Values[j] = Convert.ToSingle(tVals[j]);
                                                }

                                                PM.INP.DaySchedules.Add(weH);
                                                break;
                                            }

                                        case "(SAT)":
                                            {
                                                tE.DSType = annualSched.ASType;
                                                for (int j = 0; j < 24; j++)
                                                {
                                                    tE.Values[j] = Convert.ToSingle(tVals[j]);
                                                }

                                                PM.INP.DaySchedules.Add(tE);
                                                break;
                                            }

                                        case "(SUN)":
                                            {
                                                tF.DSType = annualSched.ASType;
                                                for (int j = 0; j < 24; j++)
                                                {
                                                    tF.Values[j] = Convert.ToSingle(tVals[j]);
                                                }

                                                PM.INP.DaySchedules.Add(tF);
                                                break;
                                            }

                                        case "(HOL)":
                                            {
                                                hol.DSType = annualSched.ASType;
                                                for (int j = 0; j < 24; j++)
                                                {
                                                    hol.Values[j] = Convert.ToSingle(tVals[j]);
                                                }

                                                PM.INP.DaySchedules.Add(hol);
                                                break;
                                            }

                                        default:
                                            {
                                                modMisc.ErrorAndExit(PM, Strings.STR_UnexpectedError, "1061");
                                                break;
                                            }
                                    }
                                }
                            }

                            // Fills the week schedule's ten name slots: 0–4 Monday to Friday, 5
                            // Saturday, 6 Sunday, 7–9 holidays. (ALL) fills 0–9, (WD) 0–4, (WEH)
                            // 5–9 and (HOL) 7–9, so a later tag overwrites the slots an earlier
                            // one set.
                            switch (tString)
                            {
                                case "(ALL)":
                                    {
                                        for (int j = 0; j <= 9; j++)
                                        {
                                            weekSched.DaySchedName[j] = tWeek.Name;
                                        }

                                        break;
                                    }

                                case "(WD)":
                                    {
                                        for (int j = 0; j <= 4; j++)
                                        {
                                            weekSched.DaySchedName[j] = tA.Name;
                                        }

                                        break;
                                    }

                                case "(WEH)":
                                    {
                                        for (int j = 5; j <= 9; j++)
                                        {
                                            weekSched.DaySchedName[j] = weH.Name;
                                        }

                                        break;
                                    }

                                case "(MON)":
                                    {
                                        weekSched.DaySchedName[0] = monSched.Name;
                                        break;
                                    }

                                case "(TUE)":
                                    {
                                        weekSched.DaySchedName[1] = tueSched.Name;
                                        break;
                                    }

                                case "(WED)":
                                    {
                                        weekSched.DaySchedName[2] = wedSched.Name;
                                        break;
                                    }

                                case "(THU)":
                                    {
                                        weekSched.DaySchedName[3] = thuSched.Name;
                                        break;
                                    }

                                case "(FRI)":
                                    {
                                        weekSched.DaySchedName[4] = friSched.Name;
                                        break;
                                    }

                                case "(SAT)":
                                    {
                                        weekSched.DaySchedName[5] = tE.Name;
                                        break;
                                    }

                                case "(SUN)":
                                    {
                                        weekSched.DaySchedName[6] = tF.Name;
                                        break;
                                    }

                                case "(HOL)":
                                    {
                                        for (int j = 7; j <= 9; j++)
                                        {
                                            weekSched.DaySchedName[j] = hol.Name;
                                        }

                                        break;
                                    }

                                default:
                                    {
                                        modMisc.ErrorAndExit(PM, Strings.STR_UnexpectedError, "1062");
                                        break;
                                    }
                            }

                            break;
                        }

                    default:
                        {
                            modMisc.ErrorAndExit(PM, Strings.FMT_UnrecognisedInputNameForType, tString, IDString[1], "1063");
                            break;
                        }
                }

            }

            // This has to go at the end as we need values, as objects, for each day, some of them may be x9
            if (DoingMultiValues == false && ConvertingHOURLY == false)
            {
                // After the loop, when the last tag used inline value lists, the final block's day
                // objects are stored: tWeek when that tag was (ALL), otherwise tA followed by tE,
                // tF and hol.
                if (doAll)
                {
                    PM.INP.DaySchedules.Add(tWeek);
                }
                else
                {
                    PM.INP.DaySchedules.Add(tA);
                    if (doAllAndWEH)
                    {
                        PM.INP.DaySchedules.Add(weH);
                    }
                    else
                    {
                        PM.INP.DaySchedules.Add(tE);
                        PM.INP.DaySchedules.Add(tF);
                        PM.INP.DaySchedules.Add(hol);
                    }
                }
            }

            // The final block's week schedule and then the annual schedule are stored last.
            PM.INP.WeekSchedules.Add(weekSched);
            PM.INP.AnnualSchedules.Add(annualSched);
        }

        /// <summary>
        /// Builds a week schedule whose ten day-slot names come from a DAY-SCHEDULES or (ALL) list,
        /// or from a dummy day schedule for library entries, and appends it to
        /// PM.INP.WeekSchedules.
        /// </summary>
        public static void ConvertDOEWeekSchedule(clsProjectManager PM, string[] IDString)
        {
            clsINPWeekSchedule W = new clsINPWeekSchedule();
            W.Name = modMisc.RemoveQuotes(IDString[0]);
            for (int i = 2, Ub = IDString.Length; i < Ub; i += 2)
            {
                string tString = IDString[i];
                string cString = IDString[i + 1];
                switch (tString)
                {
                    case "DAY-SCHEDULES":
                    case "(ALL)":
                        {
                            cString = modMisc.RemoveBrackets(cString);
                            string[] dArray = cString.Split(new char[] { ',' });
                            dArray = modMisc.RemoveSpaces(dArray);
                            int j;
                            for (j = 0; j < dArray.Length; j++)
                            {
                                // &D repeats the previous slot's name, so it cannot be first; the
                                // list may hold at most ten names.
                                if (dArray[j] == "&D")
                                {
                                    W.DaySchedName[j] = W.DaySchedName[j - 1];
                                }
                                else
                                {
                                    W.DaySchedName[j] = modMisc.RemoveQuotes(dArray[j]);
                                }
                            }

                            // Slots after the last listed name repeat it: three names fill slots
                            // 3–9 with the third.
                            for (int k = j; k <= 9; k++)
                            {
                                W.DaySchedName[k] = W.DaySchedName[k - 1];
                            }

                            break;
                        }

                    case "TYPE":
                        {
                            W.WSType = modEnums.StringToEnumScheduleType(PM, cString);
                            break;
                        }

                    case "LIBRARY-ENTRY":
                        {
                            // Not supported. Have to change both weekly schedules AND the DS that point to them.
                            // In theory, could have several entries for the same library entry, so can't delete.
                            clsINPDaySchedule D = new clsINPDaySchedule();
                            // The dummy is an on/off day schedule at 1 for all 24 hours, stored
                            // under a fixed name and used in all ten slots; each such record
                            // stores another copy of it.
                            D.Name = "DUMMY SCHEDULE FOR LIBRARY ENTRY WEEK SCHEDULE";
                            D.DSType = modEnums.ScheduleType.OnOff;
                            for (int j = 0; j < 24; j++)
                            {
                                D.Values[j] = 1f;
                            }

                            PM.INP.DaySchedules.Add(D);
                            for (int j = 0; j <= 9; j++)
                            {
                                W.DaySchedName[j] = D.Name;
                            }

                            modMisc.AddCommentToLogFile(PM, Strings.STR_LibraryEntryNotSupportedWeekSchedules);
                            break;
                        }

                    default:
                        {
                            modMisc.ErrorAndExit(PM, Strings.FMT_UnrecognisedInputNameForType, tString, IDString[1], "1064");
                            break;
                        }
                }
            }

            PM.INP.WeekSchedules.Add(W);
        }

        /// <summary>
        /// Builds a 24-value day schedule from TYPE and VALUES and appends it to
        /// PM.INP.DaySchedules. TYPE has to come before VALUES, because the sentinel replacements
        /// test DSType while the values are parsed; temperatures are converted once all keys are
        /// read.
        /// </summary>
        public static void ConvertDOEDaySchedule(clsProjectManager PM, string[] IDString)
        {
            clsINPDaySchedule D = new clsINPDaySchedule();
            D.Name = modMisc.RemoveQuotes(IDString[0]);
            int i = 2;
            int Ub = IDString.Length;
            while (i < Ub)
            {
                string tString = IDString[i];
                string cString = IDString[i + 1];
                switch (tString)
                {
                    case "TYPE":
                        {
                            D.DSType = modEnums.StringToEnumScheduleType(PM, cString);
                            break;
                        }

                    case "VALUES":
                        {
                            cString = modMisc.RemoveBrackets(cString);
                            string[] gArray = cString.Split(new char[] { ',' });
                            gArray = modMisc.RemoveSpaces(gArray);
                            // Short lists and &D repeat the previous hour: (5,&D,7) gives 5, 5, 7
                            // and 7 for every later hour.
                            for (int j = 0; j < 24; j++)
                            {
                                if (j >= gArray.Length)
                                {
                                    D.Values[j] = D.Values[j - 1];
                                }
                                else if (gArray[j] == "&D")
                                {
                                    D.Values[j] = D.Values[j - 1];
                                }
                                else
                                {
                                    float tVal = Convert.ToSingle(gArray[j]);
                                    // In OnOffFlag schedules 999 is stored as 0; in FracDesign
                                    // schedules -999 is stored as 1.
                                    if (D.DSType == modEnums.ScheduleType.OnOffFlag)
                                    {
                                        // A-S99 day schedules
                                        if (tVal == 999f)
                                        {
                                            tVal = 0f;
                                        }
                                    }

                                    if (D.DSType == modEnums.ScheduleType.FracDesign)
                                    {
                                        // PD1 day schedules
                                        if (tVal == -999f)
                                        {
                                            tVal = 1f;
                                        }
                                    }

                                    D.Values[j] = tVal;
                                }
                            }

                            break;
                        }

                    case "(1,24)":
                        {
                            // (1,24) is a lone token with no value: i moves by one so the next
                            // keyword/value pair starts right after it.
                            i += 1;
                            continue;
                        }

                    case "HOURS":
                    case "OUTSIDE-HI":
                    case "OUTSIDE-LO":
                    case "SUPPLY-HI":
                    case "SUPPLY-LO":
                        {
                            break;
                        }

                    default:
                        {
                            modMisc.ErrorAndExit(PM, Strings.FMT_UnrecognisedInputNameForType, tString, IDString[1], "1065");
                            break;
                        }
                }

                i += 2;
            }

            // Temperature values read in English units are converted in place; metric ones are
            // kept as read.
            if (D.DSType == modEnums.ScheduleType.Temperature)
            {
                if (PM.INP.UseMetric == false)
                {
                    for (int j = 0; j < 24; j++)
                    {
                        D.Values[j] = modMisc.ConvertTemp(D.Values[j], false);
                    }
                }
            }

            PM.INP.DaySchedules.Add(D);
        }

        /// <summary>
        /// Builds an activity from a SPACE-CONDITIONS record, with its quoted name as Description,
        /// and appends it to PM.INP.Activities. Unlike ConvertDOESpace, per-area gains go through
        /// ConvertGainPerArea, LIGHTING-KW is kept in LightKW without dividing by an area, and
        /// schedule names are stored as given, quotes included.
        /// </summary>
        public static void ConvertDOEActivity(clsProjectManager PM, string[] IDString)
        {
            clsINPActivity A = new clsINPActivity();
            A.Description = modMisc.RemoveQuotes(IDString[0]);
            for (int i = 2, Ub = IDString.Length; i < Ub; i += 2)
            {
                string tString = IDString[i];
                string cString = IDString[i + 1];
                switch (tString)
                {
                    case "LIGHTING-TYPE":
                    case "FURNITURE-TYPE":
                    case "FURN-FRACTION":
                    case "FURN-WEIGHT":
                    case "FLOOR-WEIGHT":
                    case "Z-TYPE":
                    case "ZONE-TYPE":
                    case "TEMPERATURE":
                    case "LIGHT-TO-SPACE":
                    case "T": // Temp
                    case "SOURCE-SCHEDULE":
                    case "SOURCE-TYPE":
                    case "SOURCE-SENSIBLE":
                    case "SOURCE-LATENT":
                    case "LIGHT-RAD-FRAC":
                    case "SUNSPACE":
                        {
                            break;
                        }
                    case "AREA/PERSON":
                        {
                            A.AreaPP = modMisc.ConvertArea(cString, PM.INP.UseMetric);
                            break;
                        }
                    case "EQUIP-SCHEDULE":
                        {
                            A.EquipSchedName.Add(cString);
                            break;
                        }

                    case "EQUIPMENT-W/AREA":
                        {
                            A.EquipWattsPerArea.Add(modMisc.ConvertGainPerArea(cString, PM.INP.UseMetric));
                            break;
                        }

                    case "INF-FLOW/AREA":
                        {
                            A.InfFlowPerArea = modMisc.ConvertVolPerArea(cString, PM.INP.UseMetric);
                            break;
                        }

                    case "I-M":
                    case "INF-METHOD":
                        {
                            if (cString != "AIR-CHANGE" && cString != "NONE")
                            {
                                modMisc.ErrorAndExit(PM, Strings.FMT_UnrecognisedInputNameForType, cString, tString, "1106");
                            }

                            break;
                        }

                    case "INF-SCHEDULE":
                        {
                            A.InfSchedName = cString;
                            break;
                        }

                    case "L-SCH":
                    case "LIGHTING-SCHEDULE":
                        {
                            A.LightSchedName.Add(cString);
                            break;
                        }

                    case "LIGHTING-KW":
                        {
                            A.LightKW = Convert.ToSingle(cString);
                            break;
                        }

                    case "LIGHTING-W/AREA":
                        {
                            A.LightWattsPerArea.Add(modMisc.ConvertGainPerArea(cString, PM.INP.UseMetric));
                            break;
                        }

                    case "PEOPLE-HEAT-GAIN":
                        {
                            // Only the sensible gain per person is set; OccLatPP is not set by
                            // this record type.
                            A.OccSensPP = modMisc.ConvertGain(cString, PM.INP.UseMetric); // Per person here
                            break;
                        }

                    case "PEOPLE-SCHEDULE":
                        {
                            A.OccSchedName = cString;
                            break;
                        }

                    default:
                        {
                            modMisc.ErrorAndExit(PM, Strings.FMT_UnrecognisedInputNameForType, tString, IDString[1], "1066");
                            break;
                        }
                }
            }

            // Sort out Equip-Watts/Area but now its there are Equip Sensible/Latent mismatches
            for (int i = 0; i < A.EquipWattsPerArea.Count; i++)
            {
                // Same sensible/latent completion as in ConvertDOESpace; this record has no keys
                // for those fractions, so every equipment gain gets sensible 1 and latent 0.
                bool itemMissing1 = i >= A.EquipSensible.Count;
                bool itemMissing2 = i >= A.EquipLatent.Count;
                if (itemMissing1 && itemMissing2)
                {
                    A.EquipSensible.Add(1f);
                    A.EquipLatent.Add(0f);
                }
                else if (itemMissing1 && itemMissing2 == false)
                {
                    A.EquipSensible.Add(1f - A.EquipLatent[i]);
                }
                else if (itemMissing2 && itemMissing1 == false)
                {
                    A.EquipLatent.Add(1f - A.EquipSensible[i]);
                }
            }

            PM.INP.Activities.Add(A);
        }

        /// <summary>
        /// Builds a zone-control entry holding heating and cooling schedule names and design
        /// temperatures, appended to PM.INP.ZoneTypes; ConvertDOEZone keeps the Z-C value that
        /// names such an entry in ZoneTypeName.
        /// </summary>
        public static void ConvertDOEZoneType(clsProjectManager PM, string[] IDString)
        {
            clsINPZoneType Z = new clsINPZoneType();
            Z.Name = modMisc.RemoveQuotes(IDString[0]);
            for (int i = 2, Ub = IDString.Length; i < Ub; i += 2)
            {
                string tString = IDString[i];
                string cString = IDString[i + 1];
                switch (tString)
                {
                    case "THERMOSTAT-TYPE":
                    case "THROTTLING-RANGE":
                        {
                            break;
                        }

                    case "COOL-TEMP-SCH":
                        {
                            Z.CoolSchedName = cString;
                            break;
                        }

                    case "DESIGN-COOL-T":
                        {
                            // The float overload of ConvertTemp is used here, whereas
                            // ConvertDOEZone passes the raw string.
                            Z.DesCool = modMisc.ConvertTemp(Convert.ToSingle(cString), PM.INP.UseMetric);
                            break;
                        }

                    case "DESIGN-HEAT-T":
                        {
                            Z.DesHeat = modMisc.ConvertTemp(Convert.ToSingle(cString), PM.INP.UseMetric);
                            break;
                        }

                    case "HEAT-TEMP-SCH":
                        {
                            Z.HeatSchedName = cString;
                            break;
                        }

                    default:
                        {
                            modMisc.ErrorAndExit(PM, Strings.FMT_UnrecognisedInputNameForType, tString, IDString[1], "1067");
                            break;
                        }
                }
            }

            PM.INP.ZoneTypes.Add(Z);
        }

        /// <summary>
        /// Copies each listed field of originalWindow onto targetWindow, name and parent indices
        /// included; the method never reassigns targetWindow, so the caller's variable keeps
        /// pointing at the same object.
        /// </summary>
        public static void DuplicateWindowDetails(ref clsINPWindow targetWindow, clsINPWindow originalWindow)
        {
            targetWindow.DoorConstrName = originalWindow.DoorConstrName;
            targetWindow.FeatureShadeIndex = originalWindow.FeatureShadeIndex;
            targetWindow.FrameAbs = originalWindow.FrameAbs;
            targetWindow.FrameConductivity = originalWindow.FrameConductivity;
            targetWindow.FrameWidth = originalWindow.FrameWidth;
            targetWindow.GlassTypeName = originalWindow.GlassTypeName;
            targetWindow.HasFeatureShade = originalWindow.HasFeatureShade;
            targetWindow.Height = originalWindow.Height;
            targetWindow.IsDoor = originalWindow.IsDoor;
            targetWindow.LeftFinDepth = originalWindow.LeftFinDepth;
            targetWindow.LeftFinOffset = originalWindow.LeftFinOffset;
            targetWindow.Name = originalWindow.Name;
            targetWindow.OverhangDepth = originalWindow.OverhangDepth;
            targetWindow.OverhangOffset = originalWindow.OverhangOffset;
            targetWindow.ParentSpaceIndex = originalWindow.ParentSpaceIndex;
            targetWindow.ParentSurfaceIndex = originalWindow.ParentSurfaceIndex;
            targetWindow.RightFinDepth = originalWindow.RightFinDepth;
            targetWindow.RightFinOffset = originalWindow.RightFinOffset;
            targetWindow.Width = originalWindow.Width;
            targetWindow.XCoord = originalWindow.XCoord;
            targetWindow.YCoord = originalWindow.YCoord;
        }

        /// <summary>
        /// Finds the first material in PM.INP.Materials whose Name equals myCodeName exactly and
        /// copies its physical fields onto myMat, leaving Name alone. Only materials stored before
        /// this call are searched; with no match the lookup is reported.
        /// </summary>
        public static void DuplicateLikeMaterialFromName(clsProjectManager PM, ref clsINPMaterial myMat, string myCodeName)
        {
            int mc = PM.INP.Materials.Count;
            for (int i = 0; i < mc; i++)
            {
                if (myCodeName == PM.INP.Materials[i].Name)
                {
                    myMat.Conductivity = PM.INP.Materials[i].Conductivity;
                    myMat.Density = PM.INP.Materials[i].Density;
                    myMat.MType = PM.INP.Materials[i].MType;
                    myMat.Resistance = PM.INP.Materials[i].Resistance;
                    myMat.SpecificHeat = PM.INP.Materials[i].SpecificHeat;
                    myMat.Thickness = PM.INP.Materials[i].Thickness;
                    return;
                }
            }

            modMisc.ErrorAndExit(PM, Strings.FMT_ErrorDuplicatingProperties, myMat.Name, myCodeName, "1068");
        }

        /// <summary>
        /// Same lookup for constructions: the first earlier construction with that exact name
        /// supplies absorptance, layer reference, U-value, type and set-up flags; Name is left
        /// alone and a missing name is reported.
        /// </summary>
        public static void DuplicateLikeConstructionFromName(clsProjectManager PM, ref clsINPConstruction myCons, string myCodeName)
        {
            int mc = PM.INP.Constructions.Count;
            for (int i = 0; i < mc; i++)
            {
                if (myCodeName == PM.INP.Constructions[i].Name)
                {
                    myCons.Absorptance = PM.INP.Constructions[i].Absorptance;
                    myCons.HasBeenSetUp = PM.INP.Constructions[i].HasBeenSetUp;
                    myCons.IsExposedOrGround = PM.INP.Constructions[i].IsExposedOrGround;
                    myCons.LayersIndex = PM.INP.Constructions[i].LayersIndex;
                    myCons.LayersName = PM.INP.Constructions[i].LayersName;
                    myCons.ConsType = PM.INP.Constructions[i].ConsType;
                    myCons.UValue = PM.INP.Constructions[i].UValue;
                    return;
                }
            }

            modMisc.ErrorAndExit(PM, Strings.FMT_ErrorDuplicatingProperties, myCons.Name, myCodeName, "1069");
        }

        /// <summary>
        /// Copies space fields from the template onto a new space, Name included; ParentFloorIndex
        /// is not among them.
        /// </summary>
        public static void DuplicateSpaceDetails(ref clsINPSpace targetSpace, clsINPSpace originalSpace)
        {
            targetSpace.ActivityDescr = originalSpace.ActivityDescr;
            targetSpace.ActivityIndex = originalSpace.ActivityIndex;
            targetSpace.Area = originalSpace.Area;
            targetSpace.BaseAzimuth = originalSpace.BaseAzimuth;
            targetSpace.FloorMultiplier = originalSpace.FloorMultiplier;
            targetSpace.Height = originalSpace.Height;
            targetSpace.IsPlenum = originalSpace.IsPlenum;
            targetSpace.LocationName = originalSpace.LocationName;
            targetSpace.Name = originalSpace.Name;
            targetSpace.PolygonName = originalSpace.PolygonName;
            targetSpace.UsePolygon = originalSpace.UsePolygon;
            targetSpace.Volume = originalSpace.Volume;
            targetSpace.XCoord = originalSpace.XCoord;
            targetSpace.YCoord = originalSpace.YCoord;
            targetSpace.ZCoord = originalSpace.ZCoord;
        }

        /// <summary>
        /// Appends the source's schedule and gain list entries onto the target's lists, so a
        /// freshly created target ends with the same entries; EquipSensible and EquipLatent are not
        /// copied.
        /// </summary>
        public static void DuplicateActivityDetails(ref clsINPActivity targetActivity, clsINPActivity originalActivity)
        {
            targetActivity.AreaPP = originalActivity.AreaPP;
            targetActivity.Description = originalActivity.Description;
            for (int i = 0; i < originalActivity.EquipSchedName.Count; i++)
            {
                targetActivity.EquipSchedName.Add(originalActivity.EquipSchedName[i]);
            }

            for (int i = 0; i < originalActivity.EquipWattsPerArea.Count; i++)
            {
                targetActivity.EquipWattsPerArea.Add(originalActivity.EquipWattsPerArea[i]);
            }

            targetActivity.InfFlowPerArea = originalActivity.InfFlowPerArea;
            targetActivity.InfSchedName = originalActivity.InfSchedName;
            for (int i = 0; i < originalActivity.LightSchedName.Count; i++)
            {
                targetActivity.LightSchedName.Add(originalActivity.LightSchedName[i]);
            }

            for (int i = 0; i < originalActivity.LightWattsPerArea.Count; i++)
            {
                targetActivity.LightWattsPerArea.Add(originalActivity.LightWattsPerArea[i]);
            }

            targetActivity.OccLatPP = originalActivity.OccLatPP;
            targetActivity.OccSchedName = originalActivity.OccSchedName;
            targetActivity.OccSensPP = originalActivity.OccSensPP;
            targetActivity.SpecEqBykW = originalActivity.SpecEqBykW;
            targetActivity.SpecLtBykW = originalActivity.SpecLtBykW;
            targetActivity.SpecNumPpl = originalActivity.SpecNumPpl;
        }

        /// <summary>
        /// Copies surface fields including SType and Name; ZCoord, Area and the FileDefined flags
        /// are not among them.
        /// </summary>
        public static void DuplicateSurfaceDetails(ref clsINPSurface targetSurface, clsINPSurface originalSurface)
        {
            targetSurface.Azimuth = originalSurface.Azimuth;
            targetSurface.ConstructionName = originalSurface.ConstructionName;
            targetSurface.Height = originalSurface.Height;
            targetSurface.InsideSolAbs = originalSurface.InsideSolAbs;
            targetSurface.IntWallType = originalSurface.IntWallType;
            targetSurface.LinkSpaceName = originalSurface.LinkSpaceName;
            targetSurface.LocationName = originalSurface.LocationName;
            targetSurface.Name = originalSurface.Name;
            targetSurface.OutsideEmiss = originalSurface.OutsideEmiss;
            targetSurface.PolygonName = originalSurface.PolygonName;
            targetSurface.Tilt = originalSurface.Tilt;
            targetSurface.SType = originalSurface.SType;
            targetSurface.UsePolygon = originalSurface.UsePolygon;
            targetSurface.Width = originalSurface.Width;
            targetSurface.XCoord = originalSurface.XCoord;
            targetSurface.YCoord = originalSurface.YCoord;
        }

        /// <summary>
        /// Copies zone fields, cached schedule and space indices included; Name is not copied.
        /// </summary>
        public static void DuplicateZoneDetails(ref clsINPZoneINP targetZone, clsINPZoneINP originalZone)
        {
            targetZone.CoolSchedIndex = originalZone.CoolSchedIndex;
            targetZone.CoolSchedName = originalZone.CoolSchedName;
            targetZone.CoolT = originalZone.CoolT;
            targetZone.HeatSchedIndex = originalZone.HeatSchedIndex;
            targetZone.HeatSchedName = originalZone.HeatSchedName;
            targetZone.HeatT = originalZone.HeatT;
            targetZone.SpaceIndex = originalZone.SpaceIndex;
            targetZone.SpaceName = originalZone.SpaceName;
            targetZone.ZType = originalZone.ZType;
            targetZone.ZoneTypeName = originalZone.ZoneTypeName;
        }

        /// <summary>
        /// Copies floor fields, polygon index included; Name is not copied.
        /// </summary>
        public static void DuplicateFloorDetails(ref clsINPFloor targetFloor, clsINPFloor originalFloor)
        {
            targetFloor.Azimuth = originalFloor.Azimuth;
            targetFloor.FloorHeight = originalFloor.FloorHeight;
            targetFloor.Multiplier = originalFloor.Multiplier;
            targetFloor.PolygonIndex = originalFloor.PolygonIndex;
            targetFloor.PolygonName = originalFloor.PolygonName;
            targetFloor.SpaceHeight = originalFloor.SpaceHeight;
            targetFloor.UsePolygon = originalFloor.UsePolygon;
            targetFloor.XValue = originalFloor.XValue;
            targetFloor.YValue = originalFloor.YValue;
            targetFloor.ZValue = originalFloor.ZValue;
        }

        /// <summary>
        /// LIKE for surfaces: copies geometry, construction name and optical values from the first
        /// earlier surface with that exact name. Type, name, NEXT-TO, polygon and location
        /// settings, area and interior wall type are not copied; a missing name is reported.
        /// </summary>
        public static void DuplicateLikeSurfaceFromName(clsProjectManager PM, ref clsINPSurface mySurface, string myCodeName)
        {
            for (int i = 0; i < PM.INP.Surfaces.Count; i++)
            {
                if (myCodeName == PM.INP.Surfaces[i].Name)
                {
                    mySurface.Azimuth = PM.INP.Surfaces[i].Azimuth;
                    mySurface.ConstructionName = PM.INP.Surfaces[i].ConstructionName;
                    mySurface.Height = PM.INP.Surfaces[i].Height;
                    mySurface.InsideSolAbs = PM.INP.Surfaces[i].InsideSolAbs;
                    mySurface.OutsideEmiss = PM.INP.Surfaces[i].OutsideEmiss;
                    mySurface.Tilt = PM.INP.Surfaces[i].Tilt;
                    mySurface.Width = PM.INP.Surfaces[i].Width;
                    mySurface.XCoord = PM.INP.Surfaces[i].XCoord;
                    mySurface.YCoord = PM.INP.Surfaces[i].YCoord;
                    mySurface.ZCoord = PM.INP.Surfaces[i].ZCoord;
                    return;
                }
            }

            modMisc.ErrorAndExit(PM, Strings.FMT_ErrorDuplicatingProperties, mySurface.Name, myCodeName, "1070");
        }

        /// <summary>
        /// Joins the elements after Index, starting at Index + 1, until the joined text ends with
        /// ')', with no separator. From Index 4 with elements 5 and 6 equal to "2,3," and "4)" it
        /// returns "2,3,4)". If no later element closes the text with ')', indexing runs past the
        /// end of the array.
        /// </summary>
        public static string RestOfLongString(string[] myArray, int Index)
        {
            string rString = "";
            do
            {
                Index += 1;
                rString += myArray[Index];
            }
            while (rString.EndsWith(")") == false);

            return rString;
        }
    }
}
