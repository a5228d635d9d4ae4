/*
 * Defines the enumerations used while converting INP input, and helpers that translate them to and
 * from their upper-case keywords or from the TBD library's building element types. Each
 * StringToEnum parser accepts an exact keyword and hands anything else to modMisc.ErrorAndExit
 * with its own numeric code, so the code identifies which parser rejected the input. The two
 * EnumToString helpers go the other way and report an undeclared value the same way.
 * EnumsBETypeTBDtoTas3D is the one mapping that reports nothing and falls back to NOBETYPE
 * instead.
 */
namespace DOE_INP_Converter
{
    using TBD;
    using DOE_INP_Converter.Classes;

    public static class modEnums
    {
        /// <summary>
        /// Explicit values 0 to 20; EnumsBETypeTBDtoTas3D fills this by matching member names, so a
        /// member added here needs a matching case there before that method can return it.
        /// </summary>
        public enum T3DBET
        {
            NOBETYPE = 0,
            INTERNALWALL = 1,
            EXTERNALWALL = 2,
            ROOFELEMENT = 3,
            INTERNALFLOOR = 4,
            SHADEELEMENT = 5,
            UNDERGROUNDWALL = 6,
            UNDERGROUNDSLAB = 7,
            CEILING = 8,
            UNDERGROUNDCEILING = 9,
            RAISEDFLOOR = 10,
            SLABONGRADE = 11,
            GLAZING = 12,
            ROOFLIGHT = 13,
            DOORELEMENT = 14,
            FRAMEELEMENT = 15,
            CURTAINWALL = 16,
            NULLELEMENT = 17,
            SOLARPANEL = 18,
            EXPOSEDFLOOR = 19,
            VEHICLEDOOR = 20
        }

        /// <summary>
        /// Values are fixed explicitly, so reordering members does not change the stored numbers.
        /// </summary>
        public enum T3DWP
        {
            WALLENTITY = 0,
            ROOFENTITY = 1,
            WALLFLOORLEVEL = 2,
            GROUPENTITY = 3,
            FLOORENTITY = 4,
            IMPORTED3DENTITY = 5,
            WALLFULLHEIGHT = 6
        }




        /// <summary>
        /// Every member except Unspecified comes from exactly one keyword in
        /// StringToEnumScheduleType, e.g. "FRAC/DESIGN" gives FracDesign (8).
        /// </summary>
        public enum ScheduleType
        {
            Unspecified = 0,
            Temperature = 1,
            OnOffFlag = 2,
            Multiplier = 3,
            Fraction = 4,
            ResetTemp = 5,
            OnOff = 6,
            Flag = 7,
            FracDesign = 8
        }

        /// <summary>
        /// Unspecified (0) is what StringToEnumZoneINPType returns after reporting an unknown
        /// keyword.
        /// </summary>
        public enum ZoneINPType
        {
            Unspecified = 0,
            Unconditioned = 1,
            Conditioned = 2,
            Plenum = 3
        }

        public enum SurfaceType
        {
            Unspecified = 0,
            ExteriorWall = 1,
            UndergroundWall = 2,
            InteriorWall = 3
        }

        /// <summary>
        /// StringToEnumIntWallType produces only Standard, Air and Adiabatic; AdiabaticMerged and
        /// Partition are not produced by any method in this class.
        /// </summary>
        public enum IntWallType
        {
            Unspecified = 0,
            Standard = 1,
            Air = 2,
            Adiabatic = 3,
            AdiabaticMerged = 4,
            Partition = 5
        }

        public enum ConstructionType
        {
            Unspecified = 0,
            Layers = 1,
            UValue = 2
        }

        /// <summary>
        /// Placeholder is not produced by StringToEnumGTType, which maps only the two keyword
        /// forms.
        /// </summary>
        public enum GlassTypeType
        {
            Unspecified = 0,
            GlassTypeCode = 1,
            ShadingCoef = 2,
            Placeholder = 3
        }

        public enum MaterialType
        {
            Unspecified = 0,
            Properties = 1,
            Resistance = 2
        }

        public enum FeatureShadeType
        {
            Unspecified = 0,
            Fin = 1,
            Overhang = 2,
            Both = 3
        }

        /// <summary>
        /// Every declared member, Unspecified included, has a keyword, so the default branch is
        /// reached only by a value cast from an undeclared integer such as (ConstructionType)7.
        /// </summary>
        public static string EnumToStringConstructionType(clsProjectManager PM, ConstructionType c)
        {
            switch (c)
            {
                case ConstructionType.Unspecified:
                    return "UNSPECIFIED";
                case ConstructionType.Layers:
                    return "LAYERS";
                case ConstructionType.UValue:
                    return "U-VALUES";
                default:
                    // The empty string is returned only if ErrorAndExit returns; it exists because
                    // every path must yield a value, and callers should not treat it as a keyword.
                    modMisc.ErrorAndExit(PM, Properties.Strings.STR_UnexpectedError, "1116");
                    return "";
            }
        }

        public static string EnumToStringMaterialType(clsProjectManager PM, MaterialType m)
        {
            switch (m)
            {
                case MaterialType.Unspecified:
                    return "UNSPECIFIED";
                case MaterialType.Properties:
                    return "PROPERTIES";
                case MaterialType.Resistance:
                    return "RESISTANCE";
                default:
                    // Code 1117 distinguishes this failure from the construction-type one above.
                    modMisc.ErrorAndExit(PM, Properties.Strings.STR_UnexpectedError, "1117");
                    return ""; 
            }
        }

        /// <summary>
        /// Matching is exact and case-sensitive, so "air", " AIR" or null all take the default
        /// branch and are reported with code 1118.
        /// </summary>
        public static IntWallType StringToEnumIntWallType(clsProjectManager PM, string s)
        {
            switch (s)
            {
                case "ADIABATIC":
                    return IntWallType.Adiabatic;
                case "AIR":
                    return IntWallType.Air;
                case "STANDARD":
                    return IntWallType.Standard;
                default:
                    modMisc.ErrorAndExit(PM, Properties.Strings.STR_UnexpectedError, "1118");
                    return IntWallType.Unspecified;
            }
        }

        /// <summary>
        /// Only "LAYERS" and "U-VALUE" are accepted; any other text, including an empty string, is
        /// reported with code 1119 and yields Unspecified if execution continues.
        /// </summary>
        public static ConstructionType StringToEnumConstrType(clsProjectManager PM, string s)
        {
            switch (s)
            {
                case "LAYERS":
                    return ConstructionType.Layers;
                case "U-VALUE":
                    return ConstructionType.UValue;
                default:
                    modMisc.ErrorAndExit(PM, Properties.Strings.STR_UnexpectedError, "1119");
                    return ConstructionType.Unspecified;
            }
        }

        public static GlassTypeType StringToEnumGTType(clsProjectManager PM, string s)
        {
            switch (s)
            {
                case "GLASS-TYPE-CODE":
                    return GlassTypeType.GlassTypeCode;
                case "SHADING-COEF":
                    return GlassTypeType.ShadingCoef;
                default:
                    modMisc.ErrorAndExit(PM, Properties.Strings.STR_UnexpectedError, "1120");
                    return GlassTypeType.Unspecified;
            }
        }

        /// <summary>
        /// Like the other parsers, a rejected keyword gives Unspecified (0) after the error call,
        /// so code that continues must be ready for that value.
        /// </summary>
        public static MaterialType StringToEnumMaterialType(clsProjectManager PM, string s)
        {
            switch (s)
            {
                case "PROPERTIES":
                    return MaterialType.Properties;
                case "RESISTANCE":
                    return MaterialType.Resistance;
                default:
                    modMisc.ErrorAndExit(PM, Properties.Strings.STR_UnexpectedError, "1121");
                    return MaterialType.Unspecified;
            }
        }

        /// <summary>
        /// Slash-separated keywords are matched as whole strings, not split, so "ON/OFF" gives
        /// OnOff (6) and "ON/OFF/FLAG" gives OnOffFlag (2), never a combination of separate flags.
        /// </summary>
        public static ScheduleType StringToEnumScheduleType(clsProjectManager PM, string s)
        {
            switch (s)
            {
                case "FLAG":
                    return ScheduleType.Flag;
                case "FRACTION":
                    return ScheduleType.Fraction;
                case "FRAC/DESIGN":
                    return ScheduleType.FracDesign;
                case "MULTIPLIER":
                    return ScheduleType.Multiplier;
                case "ON/OFF":
                    return ScheduleType.OnOff;
                case "ON/OFF/FLAG":
                    return ScheduleType.OnOffFlag;
                case "RESET-TEMP":
                    return ScheduleType.ResetTemp;
                case "TEMPERATURE":
                    return ScheduleType.Temperature;
                default:
                    modMisc.ErrorAndExit(PM, Properties.Strings.STR_UnexpectedError, "1122");
                    return ScheduleType.Unspecified;
            }
        }

        /// <summary>
        /// Plenum is accepted alongside the two conditioning keywords; rejected text is reported
        /// with code 1123.
        /// </summary>
        public static ZoneINPType StringToEnumZoneINPType(clsProjectManager PM, string s)
        {
            switch (s)
            {
                case "CONDITIONED":
                    return ZoneINPType.Conditioned;
                case "UNCONDITIONED":
                    return ZoneINPType.Unconditioned;
                case "PLENUM":
                    return ZoneINPType.Plenum;
                default:
                    modMisc.ErrorAndExit(PM, Properties.Strings.STR_UnexpectedError, "1123");
                    return ZoneINPType.Unspecified;
            }
        }

        /// <summary>
        /// Maps by member name rather than numeric value, so the result does not depend on how
        /// BuildingElementType numbers its members; e.g. BuildingElementType.GLAZING gives
        /// T3DBET.GLAZING (12).
        /// </summary>
        public static T3DBET EnumsBETypeTBDtoTas3D(BuildingElementType o)
        {
            switch (o)
            {
                case BuildingElementType.CEILING:
                    return T3DBET.CEILING;
                case BuildingElementType.CURTAINWALL:
                    return T3DBET.CURTAINWALL;
                case BuildingElementType.DOORELEMENT:
                    return T3DBET.DOORELEMENT;
                case BuildingElementType.EXPOSEDFLOOR:
                    return T3DBET.EXPOSEDFLOOR;
                case BuildingElementType.EXTERNALWALL:
                    return T3DBET.EXTERNALWALL;
                case BuildingElementType.FRAMEELEMENT:
                    return T3DBET.FRAMEELEMENT;
                case BuildingElementType.GLAZING:
                    return T3DBET.GLAZING;
                case BuildingElementType.INTERNALFLOOR:
                    return T3DBET.INTERNALFLOOR;
                case BuildingElementType.INTERNALWALL:
                    return T3DBET.INTERNALWALL;
                case BuildingElementType.NOBETYPE:
                    return T3DBET.NOBETYPE;
                case BuildingElementType.NULLELEMENT:
                    return T3DBET.NULLELEMENT;
                case BuildingElementType.RAISEDFLOOR:
                    return T3DBET.RAISEDFLOOR;
                case BuildingElementType.ROOFELEMENT:
                    return T3DBET.ROOFELEMENT;
                case BuildingElementType.ROOFLIGHT:
                    return T3DBET.ROOFLIGHT;
                case BuildingElementType.SHADEELEMENT:
                    return T3DBET.SHADEELEMENT;
                case BuildingElementType.SLABONGRADE:
                    return T3DBET.SLABONGRADE;
                case BuildingElementType.SOLARPANEL:
                    return T3DBET.SOLARPANEL;
                case BuildingElementType.UNDERGROUNDCEILING:
                    return T3DBET.UNDERGROUNDCEILING;
                case BuildingElementType.UNDERGROUNDSLAB:
                    return T3DBET.UNDERGROUNDSLAB;
                case BuildingElementType.UNDERGROUNDWALL:
                    return T3DBET.UNDERGROUNDWALL;
                case BuildingElementType.VEHICLEDOOR:
                    return T3DBET.VEHICLEDOOR;
                // A value with no case here, such as one cast from an out-of-range integer,
                // becomes NOBETYPE silently, so callers cannot tell it apart from a real NOBETYPE
                // input.
                default:
                    return T3DBET.NOBETYPE;

            }
        }



    }



}
