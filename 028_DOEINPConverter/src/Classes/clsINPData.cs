/*
 * Collects every list built from a parsed .inp model in one object, and stores cross-references
 * between entries as integer positions into these lists. Windows point at their surface by
 * position, so a surface must be removed through DeleteSurface to keep those positions aligned.
 * AddBlankZones appends one unconditioned zone per space, matched by space name.
 */
using System.Collections.Generic;

namespace DOE_INP_Converter.Classes
{
    public class clsINPData
    {
        public float AdditionalHeatTransfer { get; set; }                                                            // Image.AdditionalHeatTransfer -- rarely used
        public bool Autofit { get; set; }                                                                            // Image.Autofit-- true as default
        public string LibFolderPath { get; set; }
        public float BuildingHeight { get; set; }
        public List<int> Holidays { get; }
        public string LogFileString { get; set; }                                                                   // Log file information
        public bool UseMetric { get; set; }
        public bool WithDummyFloor { get; set; }                                                                    // whether to save this model as one with an exposed dummy zero-volume floor
        public clsINPDefaults Defaults { get; set; }

        // PRIMITIVE.IDF data
        public List<clsINPSpace> Spaces { get; }
        /// <summary>
        /// Window entries refer back into this list by position through ParentSurfaceIndex, which
        /// DeleteSurface keeps in step.
        /// </summary>
        public List<clsINPSurface> Surfaces { get; }
        public List<clsINPWindow> Windows { get; }
        public List<clsINPPane> Panes { get; }
        public List<clsINPZoneType> ZoneTypes { get; }
        public List<clsINPGlassType> GlassTypes { get; }
        public List<clsINPLayer> Layers { get; }
        public List<clsINPMaterial> Materials { get; }
        public List<clsINPYearlyProfile> ThermostatProfiles { get; }
        public List<clsINPYearlyProfile> GainProfiles { get; }
        public List<clsINPGain> InternalGains { get; }
        public List<clsINPAnnualSchedule> AnnualSchedules { get; }
        public List<clsINPWeekSchedule> WeekSchedules { get; }
        public List<clsINPDaySchedule> DaySchedules { get; }
        public List<clsINPInternalCondition> ICs { get; }
        public List<clsINPActivity> Activities { get; }

        // imported from tbd.INP
        public List<clsINPBuildingElement> BuildingElements { get; }
        public List<clsINPConstruction> Constructions { get; }
        public List<clsINPFeatureShade> FeatureShades { get; }
        public List<clsINPFloor> Floors { get; }
        public List<clsINPGlassBE> GlassBEs { get; }
        public List<clsINPPolygon> Polygons { get; }
        public List<string> TBDBENames { get; }
        public List<clsINPZoneINP> ZonesINP { get; }
        public List<GlazingHelper> GlazingHelpers { get; }

        /// <summary>
        /// Every list property is get-only and created here, so callers add to the lists in place
        /// and can read Count without null checks.
        /// </summary>
        public clsINPData()
        {
            Activities = new List<clsINPActivity>();
            AnnualSchedules = new List<clsINPAnnualSchedule>();
            BuildingElements = new List<clsINPBuildingElement>();
            Constructions = new List<clsINPConstruction>();
            DaySchedules = new List<clsINPDaySchedule>();
            FeatureShades = new List<clsINPFeatureShade>();
            Floors = new List<clsINPFloor>();
            GlassBEs = new List<clsINPGlassBE>();
            GlassTypes = new List<clsINPGlassType>();
            Holidays = new List<int>();
            ICs = new List<clsINPInternalCondition>();
            Layers = new List<clsINPLayer>();
            Materials = new List<clsINPMaterial>();
            Panes = new List<clsINPPane>();
            Polygons = new List<clsINPPolygon>();
            Spaces = new List<clsINPSpace>();
            Surfaces = new List<clsINPSurface>();
            TBDBENames = new List<string>();
            WeekSchedules = new List<clsINPWeekSchedule>();
            Windows = new List<clsINPWindow>();
            ZonesINP = new List<clsINPZoneINP>();
            ZoneTypes = new List<clsINPZoneType>();
            ThermostatProfiles = new List<clsINPYearlyProfile>();
            GainProfiles = new List<clsINPYearlyProfile>();
            InternalGains = new List<clsINPGain>();
            GlazingHelpers = new List<GlazingHelper>();

            // null objects
            Defaults = new clsINPDefaults();

            // Starts empty rather than null so text can be appended to it directly.
            LogFileString = "";
        }

        // deleting a surface moves the parent surface indices of all windows
        // at or above it down by 1
        public void DeleteSurface(int delIndex)
        {
            // The surface is removed first. The loop then adjusts only the entries in Windows and
            // no other list.
            Surfaces.RemoveAt(delIndex);
            for (int i = 0, loopTo = Windows.Count - 1; i <= loopTo; i++)
            {
                // Example: deleting index 2 turns a window's parent 5 into 4 and leaves parent 1
                // unchanged.
                if (Windows[i].ParentSurfaceIndex >= delIndex)
                    Windows[i].ParentSurfaceIndex -= 1;
            }
        }

        /// <summary>
        /// Adds one zone per space each time it runs, so calling it twice gives each space two
        /// zones. With no spaces it adds nothing.
        /// </summary>
        public void AddBlankZones()
        {
            foreach (clsINPSpace s in Spaces)
            {
                var z = new clsINPZoneINP();
                z.Name = "Blank Zone";
                // Every blank zone is unconditioned, has both thermostat schedule names set to the
                // same marker text, and shares one name, so only SpaceName tells them apart.
                z.ZType = modEnums.ZoneINPType.Unconditioned;
                z.HeatSchedName = "APPLY NO SCHEDULE";
                z.CoolSchedName = "APPLY NO SCHEDULE";
                z.SpaceName = s.Name;

                ZonesINP.Add(z);
            }
        }
    }
}
