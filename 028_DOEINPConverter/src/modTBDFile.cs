/*
 * Builds a TBD building model from an INP model held by the project manager, through the TBD COM
 * API. It writes weather, calendar, feature shades, building elements, constructions, glazings,
 * internal conditions, zones, surfaces and windows, and optionally zone daylight factors.
 * TBDDataSetup drives these steps in a fixed order, because later steps look up objects that
 * earlier steps created, by index or by name. PM.INP.TBDBENames mirrors the order in which
 * building elements are added, so a name's position is its TBD index, with position 0 held by the
 * ghost null element. Glazings given only as shading coefficient and conductance get their pane
 * properties fitted by iterative searches. AssignTBDICsConstructions separately reopens a TBD file
 * and attaches constructions and internal conditions by name.
 */
using System;
using System.Runtime.InteropServices;
using System.IO;
using System.Text;
using DOE_INP_Converter.Classes;
using TBD;
using GALDAVIA;
using System.Windows.Forms;
using System.Linq;

namespace DOE_INP_Converter
{
    /// <summary>
    /// Has no fields of its own. Every method works on the INP model and the TBD building reached
    /// through the project manager it is passed.
    /// </summary>
    public static class modTBDFile
    {
        /// <summary>
        /// Runs the whole conversion in dependency order. The calendar comes before shades and
        /// internal conditions, shades before building elements, elements before constructions,
        /// internal conditions before zones, and zones before surfaces. In Tas3D mode no null
        /// element, element list, zones or surfaces are written, and the method returns once the
        /// internal conditions exist. The progress bar runs from 0 to 100 across the stages, and
        /// DoEvents keeps the window responsive between steps.
        /// </summary>
        public static void TBDDataSetup(clsProjectManager PM, bool UseGALDAVIA, string[] LLTArray, bool BREDF, bool UseEPW, string EPWpath)
        {
            // Sets the building's north angle to zero before any surface is written. Surface
            // orientations are then taken directly from the INP azimuths.
            PM.Bldg().northAngle = 0;
            if (!PM.DoTas3D)
            {
                // The ghost null element must be added first. It then sits at index 0 both in the
                // TBD building and in TBDBENames, which name lookups skip and air-link surfaces
                // use.
                CreateNullBE(PM);
                Application.DoEvents();
            }
            // The calendar must exist before feature shades and internal conditions are set up,
            // because both enable every day type by walking the calendar until it returns null.
            TBDCalendarSetup(PM);
            Application.DoEvents();
            // Weather
            if (UseGALDAVIA)
            {
                CopyWeatherToTBD(PM);
            }
            else if (UseEPW)
            {
                CopyEPWToTBD(PM.Bldg(), EPWpath);
            }
            else
            {
                // LLTArray holds latitude, longitude and time zone in that order. Decimal commas
                // are turned into points before conversion, so "51,5" is parsed as "51.5".
                PM.Bldg().latitude = Convert.ToSingle(LLTArray[0].Replace(',', '.'));
                PM.Bldg().longitude = Convert.ToSingle(LLTArray[1].Replace(',', '.'));
                PM.Bldg().timeZone = Convert.ToSingle(LLTArray[2].Replace(',', '.'));
            }
            modMisc.ProgSetStatus2(Properties.Strings.LBL_TBDInputStep1of5);
            modMisc.ProgSetProgress(0);
            modMisc.ProgShowProgBar(true);
            modMisc.ProgRefresh();
            // Feature shades are created before building elements so that glass elements can
            // attach a shade by its index.
            TBDFSSetup(PM);
            Application.DoEvents();
            if (PM.DoTas3D == false)
            {
                TBDBESetup(PM);
                Application.DoEvents();
            }
            // Starts at 1 because INP building element 0 pairs with the null element.
            // TBDConstructionSetup relies on INP element i being TBD element i.
            int a = 1;
            int b = PM.INP.BuildingElements.Count;
            modMisc.ProgRefresh();
            Application.DoEvents();
            while (a < b)
            {
                TBDConstructionSetup(PM, a);
                a += 1;
                // Integer arithmetic keeps this stage between 5 and 10. For example, with b = 11
                // and a = 11 the value is 5 + 55 / 11 = 10.
                modMisc.ProgSetProgress(5 + a * 5 / b);
                Application.DoEvents();
            }
            a = 0;
            b = PM.INP.GlassTypes.Count;
            modMisc.ProgSetProgress(10);
            modMisc.ProgRefresh();
            Application.DoEvents();
            while (a < b)
            {
                clsINPGlassType myGT = PM.INP.GlassTypes[a];
                // Only glass types marked as used get a construction. The type decides whether
                // panes come from a glass type code, are fitted to a shading coefficient, or form
                // a fixed placeholder.
                if (myGT.IsUsed)
                {
                    switch (myGT.GTType)
                    {
                        case modEnums.GlassTypeType.GlassTypeCode:
                            TBDGlazingSetup(PM, myGT);
                            break;
                        case modEnums.GlassTypeType.ShadingCoef:
                            ShadingCoeffGlass(PM, myGT);
                            break;
                        case modEnums.GlassTypeType.Placeholder:
                            CreatePlaceholderGlassConstr(PM, myGT);
                            break;
                        default:
                            // Any other glass type kind is reported through ErrorAndExit with its
                            // own code string.
                            modMisc.ErrorAndExit(PM, Properties.Strings.FMT_UnsupportedGlassTypeEncountered, "1087");
                            break;
                    }
                }
                a += 1;
                modMisc.ProgSetProgress(10 + a * 5 / b);
                Application.DoEvents();
            }
            a = 0;
            b = PM.INP.ICs.Count;
            modMisc.ProgSetStatus2(Properties.Strings.LBL_TBDInputStep2of5);
            modMisc.ProgSetProgress(15);
            modMisc.ProgRefresh();
            Application.DoEvents();
            // Internal conditions are added in INP order, so INP condition index i addresses TBD
            // condition i when zones later call GetIC.
            while (a < b)
            {
                TBDICSetup(PM, PM.INP.ICs[a]);
                a += 1;
                modMisc.ProgSetProgress(15 + a * 20 / b);
                Application.DoEvents();
            }
            // Tas3D mode stops here, so zones, surfaces and daylight factors are never written in
            // that mode.
            if (PM.DoTas3D)
            {
                return;
            }
            modMisc.ProgSetStatus2(Properties.Strings.LBL_TBDInputStep3of5);
            modMisc.ProgSetProgress(35);
            modMisc.ProgRefresh();
            Application.DoEvents();
            // Zones are added in INP space order. ParentSpaceIndex and LinkSpaceIndex of a surface
            // can then be used directly as TBD zone indices.
            TBDZoneSetup(PM);
            a = 0;
            b = PM.INP.Surfaces.Count;
            modMisc.ProgSetStatus2(Properties.Strings.LBL_TBDInputStep4of5);
            modMisc.ProgSetProgress(45);
            modMisc.ProgRefresh();
            Application.DoEvents();
            while (a < b)
            {
                // Each surface adds its zone surfaces, room geometry and windows. Linked surfaces
                // also add to the neighbouring zone, so every zone must exist before this loop.
                TBDSurfaceAndWindowSetup(PM, PM.INP.Surfaces[a]);
                a += 1;
                modMisc.ProgSetProgress(45 + a * 55 / b);
                Application.DoEvents();
            }
            if (BREDF)
            {
                modMisc.ProgSetStatus2(Properties.Strings.LBL_TBDInputStep5of5);
                // The daylight factor needs the external glazed surfaces that the surface loop
                // created, so it must run last.
                CalcDF(PM);
                Application.DoEvents();
            }
            modMisc.ProgShowProgBar(false);
            modMisc.ProgSetStatus2("");
            modMisc.ProgRefresh();
            Application.DoEvents();
        }
        /// <summary>
        /// Estimates a daylight factor for every zone from its external, non-ghost glazing
        /// surfaces. It sums a weighted light transmittance times area over those surfaces, then
        /// divides by the total area of all the zone's surfaces.
        /// </summary>
        public static void CalcDF(clsProjectManager PM)
        {
            int i;
            int j;
            float totalArea;
            float roofDF;
            float alpha;
            float beta;
            float phi;
            float theta;
            float factor;

            // TBD collections are walked by index until GetZone or GetSurface returns null, rather
            // than by a count.
            for (j = 0; PM.Bldg().GetZone(j) != null; j++)
            {
                TBD.zone CurZone = PM.Bldg().GetZone(j);
                totalArea = 0;
                roofDF = 0;
                for (i = 0; CurZone.GetSurface(i) != null; i++)
                {
                    TBD.zoneSurface CurZS = CurZone.GetSurface(i);
                    // The total includes every surface of the zone, opaque and internal ones too,
                    // not just the glazing.
                    totalArea += CurZS.area;
                    if (CurZS.type == TBD.SurfaceType.stExternal)
                    {
                        TBD.buildingElement BE = CurZS.buildingElement;
                        if (!BE.ghost)
                        {
                            TBD.Construction Cons = BE.GetConstruction();
                            if (Cons.type == TBD.ConstructionTypes.ctGlazing)
                            {
                                theta = Cons.lightTransmittance;
                                alpha = CurZS.area;
                                phi = CurZS.inclination;
                                // Tilted glazing weighs 90 minus half its inclination. For a
                                // horizontal pane, inclination 0 gives beta 90, so the
                                // contribution is 90 × T / 0.76 × area. At inclination 60, factor
                                // is 30 and beta is 60.
                                if (CurZS.inclination < 90)
                                {
                                    factor = phi / 90 * 45;
                                    beta = 90 - factor;
                                    theta = beta * theta / 0.76f * alpha;
                                    roofDF += theta;
                                }
                                else
                                {
                                    // At 90 degrees or more the weight is fixed at 45, the same
                                    // value the tilted formula reaches as inclination approaches
                                    // 90. With T 0.76 and area 2, the contribution is 45 × 1 × 2 =
                                    // 90.
                                    factor = 45 * theta / 0.76f;
                                    theta = factor * alpha;
                                    roofDF += theta;
                                }

                            }
                        }
                    }
                }
                CurZone.daylightFactor = roofDF / totalArea;
            }
        }
        /// <summary>
        /// Reads a comma-separated EPW weather file into a new TBD weather year and sets the
        /// building's location from the file's first line. It expects exactly 365 days of 24 hourly
        /// rows after the header.
        /// </summary>
        public static void CopyEPWToTBD(TBD.Building myBuilding, string EPWpath)
        {
            string[] nextLine;
            double sumYears = 0;
            double sumRadiation = 0;
            double sumArea = 0;
            double freqArea1;
            double freqArea2;
            int nyears;

            // Reads with the system's default ANSI code page. Numbers are parsed with Convert,
            // which follows the current culture.
            StreamReader Reader = new StreamReader(EPWpath, System.Text.Encoding.Default);

            // Fields 6 to 9 of the first line are kept as text and taken as latitude, longitude,
            // time zone and altitude.
            nextLine = Reader.ReadLine().Split(',');

            string Name = Path.GetFileName(EPWpath);
            string latitude = nextLine[6];
            string longitude = nextLine[7];
            string timezone = nextLine[8];
            string Altitude = nextLine[9];

            // Four header lines are skipped. The fifth is split, and its field 1 becomes the
            // weather year's description. Two more lines are skipped before the hourly data
            // begins.
            Reader.ReadLine();
            Reader.ReadLine();
            Reader.ReadLine();
            Reader.ReadLine();

            nextLine = Reader.ReadLine().Split(',');
            string Description = nextLine[1];
            float[] GHR = new float[8760];
            float[] DHR = new float[8760];
            float[] CC = new float[8760];
            float[] DryBulb = new float[8760];
            float[] Hum = new float[8760];
            float[] WS = new float[8760];
            float[] WD = new float[8760];

            Reader.ReadLine();
            Reader.ReadLine();
            for (int d = 1; d <= 365; d++)
            {
                for (int h = 1; h <= 24; h++)
                {
                    // Each row fills slot (d − 1) × 24 + (h − 1). Day 2, hour 1 lands in slot 24,
                    // and the last row lands in slot 8759. A short file or a missing field throws
                    // here.
                    nextLine = Reader.ReadLine().Split(',');
                    // Field 0 is summed over all rows so that the year can be taken later as the
                    // average of the per-row year values.
                    sumYears = sumYears + System.Convert.ToInt32(nextLine[0]);
                    GHR[(d - 1) * 24 + (h - 1)] = System.Convert.ToSingle(nextLine[13]);
                    sumRadiation = sumRadiation + GHR[(d - 1) * 24 + (h - 1)];
                    DHR[(d - 1) * 24 + (h - 1)] = System.Convert.ToSingle(nextLine[15]);
                    // Field 22 is divided by 10 before it is stored as cloud cover. Fields 13 and
                    // 15 fill the two radiation arrays, 6 the dry bulb, 8 humidity, 21 wind speed
                    // and 20 wind direction.
                    CC[(d - 1) * 24 + (h - 1)] = System.Convert.ToSingle(nextLine[22]) / 10;
                    DryBulb[(d - 1) * 24 + (h - 1)] = System.Convert.ToSingle(nextLine[6]);
                    // sumArea is the running total of dry-bulb temperatures. Its hourly mean
                    // becomes the ground temperature.
                    sumArea = sumArea + DryBulb[(d - 1) * 24 + (h - 1)];
                    Hum[(d - 1) * 24 + (h - 1)] = System.Convert.ToSingle(nextLine[8]);
                    WS[(d - 1) * 24 + (h - 1)] = System.Convert.ToSingle(nextLine[21]);
                    WD[(d - 1) * 24 + (h - 1)] = System.Convert.ToSingle(nextLine[20]);
                }

            }
            Reader.Close();
            freqArea1 = sumRadiation / 8760;
            freqArea2 = sumArea / 8760;
            // Rounds the mean of the year column. If every row carries the same year, that year
            // results.
            nyears = System.Convert.ToInt32(sumYears / 8760);
            float groundTemp = System.Convert.ToSingle(freqArea2);
            TBD.WeatherYear WYear = myBuilding.AddWeatherYear();
            // Latitude, longitude and time zone are written both to the building and to the
            // weather year.
            myBuilding.latitude = System.Convert.ToSingle(latitude);
            myBuilding.longitude = System.Convert.ToSingle(longitude);
            myBuilding.timeZone = System.Convert.ToSingle(timezone);
            WYear.altitude = System.Convert.ToSingle(Altitude);
            WYear.description = Description;
            WYear.groundTemperature = groundTemp;
            WYear.latitude = System.Convert.ToSingle(latitude);
            WYear.longitude = System.Convert.ToSingle(longitude);
            WYear.name = Name;
            WYear.timeZone = System.Convert.ToSingle(timezone);
            WYear.year = nyears;
            // Copies the buffered hours into TBD day by day. Days and hours are passed 1-based
            // here, while the arrays are 0-based.
            for (int d = 1; d <= 365; d++)
            {
                for (int h = 1; h <= 24; h++)
                {
                    WYear.weatherDays(d).set_cloudCover(h, CC[(d - 1) * 24 + (h - 1)]);
                    WYear.weatherDays(d).set_diffuseRadiation(h, DHR[(d - 1) * 24 + (h - 1)]);
                    WYear.weatherDays(d).set_dryBulb(h, DryBulb[(d - 1) * 24 + (h - 1)]);
                    // The day's default indexer receives the field 13 value, which the other
                    // setters in this loop leave unset.
                    WYear.weatherDays(d)[h] = GHR[(d - 1) * 24 + (h - 1)];
                    WYear.weatherDays(d).set_humidity(h, Hum[(d - 1) * 24 + (h - 1)]);
                    WYear.weatherDays(d).set_windDirection(h, WD[(d - 1) * 24 + (h - 1)]);
                    WYear.weatherDays(d).set_windSpeed(h, WS[(d - 1) * 24 + (h - 1)]);
                }
            }

        }
        /// <summary>
        /// Creates a TBD weather year from a GALDAVIA weather year. It copies the location onto
        /// both the building and the new year, then the metadata, and then annual parameters 0
        /// through 6 by index.
        /// </summary>
        public static void CopyWeatherToTBD(TBD.Building building, GALDAVIA.WeatherYear wy)
        {
            int i;
            TBD.WeatherYear weatheyear = building.AddWeatherYear();
            building.latitude = wy.latitude;
            building.longitude = wy.longitude;
            building.timeZone = wy.timeZone;
            weatheyear.altitude = wy.altitude;
            weatheyear.description = wy.description;
            weatheyear.groundTemperature = wy.groundTemperature;
            weatheyear.latitude = wy.latitude;
            weatheyear.longitude = wy.longitude;
            weatheyear.name = wy.name;
            weatheyear.timeZone = wy.timeZone;
            weatheyear.year = wy.year;
            for (i = 0; i <= 6; i++)
            {
                weatheyear.SetAnnualParameter(wy.GetAnnualParameter(i), i);
            }
        }
        /// <summary>
        /// Convenience overload that uses the project manager's building and its loaded weather
        /// year.
        /// </summary>
        public static void CopyWeatherToTBD(clsProjectManager PM)
        {
            CopyWeatherToTBD(PM.Bldg(), PM.theWeatherYear);
        }
        /// <summary>
        /// Names and colours seven weekday day types, and adds an eighth holiday type when the INP
        /// lists any holidays. It then assigns a day type to each of the 365 days.
        /// </summary>
        public static void TBDCalendarSetup(clsProjectManager PM)
        {
            TBD.Calendar tbdCalender = PM.Bldg().GetCalendar();
            int numHolidays = PM.INP.Holidays.Count();
            bool holidays = (numHolidays > 0);

            // Day types 1 to 3 are named without AddDayType, so the building's calendar must
            // already hold at least three. Types 4 to 7 are added one at a time before they are
            // named.
            tbdCalender.get_dayTypes(1).name = Properties.Strings.LBL_Monday;
            tbdCalender.get_dayTypes(2).name = Properties.Strings.LBL_Tuesday;
            tbdCalender.get_dayTypes(3).name = Properties.Strings.LBL_Wednesday;
            tbdCalender.AddDayType();
            tbdCalender.get_dayTypes(4).name = Properties.Strings.LBL_Thursday;
            tbdCalender.AddDayType();
            tbdCalender.get_dayTypes(5).name = Properties.Strings.LBL_Friday;
            tbdCalender.AddDayType();
            tbdCalender.get_dayTypes(6).name = Properties.Strings.LBL_Saturday;
            tbdCalender.AddDayType();
            tbdCalender.get_dayTypes(7).name = Properties.Strings.LBL_Sunday;
            tbdCalender.get_dayTypes(1).color = modMisc.ColourToUInt(System.Drawing.Color.Red);
            tbdCalender.get_dayTypes(2).color = modMisc.ColourToUInt(System.Drawing.Color.Yellow);
            tbdCalender.get_dayTypes(3).color = modMisc.ColourToUInt(System.Drawing.Color.Cyan);
            tbdCalender.get_dayTypes(4).color = modMisc.ColourToUInt(System.Drawing.Color.LightGreen);
            tbdCalender.get_dayTypes(5).color = modMisc.ColourToUInt(System.Drawing.Color.Orange);
            tbdCalender.get_dayTypes(6).color = modMisc.ColourToUInt(System.Drawing.Color.Magenta);
            tbdCalender.get_dayTypes(7).color = modMisc.ColourToUInt(System.Drawing.Color.Green);
            // The holiday type exists only when holidays are listed, so index 8 is used only under
            // the same condition below.
            if (holidays)
            {
                tbdCalender.AddDayType();
                tbdCalender.get_dayTypes(8).name = Properties.Strings.LBL_Holiday;
                tbdCalender.get_dayTypes(8).color = modMisc.ColourToUInt(System.Drawing.Color.MediumBlue);
            }
            int currentDayType = 0;
            {
                int c;
                bool h;
                int d = 1;
                // currentDayType cycles 1..7 from day 1. Day 1 is the Monday type, day 7 the
                // Sunday type, and on day 8 the counter reaches 8 and wraps to 1.
                for (; d <= 365; d++)
                {
                    currentDayType += 1;
                    if (currentDayType == 8)
                    {
                        currentDayType = 1;
                    }
                    h = false;
                    if (holidays)
                    {
                        // Holidays are matched as day-of-year numbers, and the scan stops at the
                        // first match. A holiday day still advances the weekday cycle, so the days
                        // after it keep their weekday.
                        for (c = 0; c < numHolidays && !h; c++)
                        {
                            if (PM.INP.Holidays[c] == d)
                            {
                                h = true;
                            }
                        }
                    }
                    if (h)
                    {
                        tbdCalender.get_days(d).dayType = tbdCalender.get_dayTypes(8);
                    }
                    else
                    {
                        tbdCalender.get_days(d).dayType = tbdCalender.get_dayTypes(currentDayType);
                    }
                }
            }
        }
        /// <summary>
        /// Adds one zone per INP space, in list order, each with a single room of the same area and
        /// volume. Every zone gets its internal condition and is put into one group covering all
        /// zones.
        /// </summary>
        public static void TBDZoneSetup(clsProjectManager PM)
        {
            clsINPSpace tempINPZone;
            int color = 1;
            int i = 0;
            int j = PM.INP.Spaces.Count;
            TBD.ZoneGroup myGroup;
            TBD.InternalCondition tempTBDIC;
            myGroup = PM.Bldg().AddZoneGroup();
            myGroup.name = Properties.Strings.LBL_AllZones;
            while (i < j)
            {
                tempINPZone = PM.INP.Spaces[i];
                // ICIndex is used directly as a TBD condition index, which holds because
                // TBDICSetup added the conditions in INP order.
                tempTBDIC = PM.Bldg().GetIC(tempINPZone.ICIndex);
                TBD.zone tempTBDZone;
                tempTBDZone = PM.Bldg().AddZone();
                tempTBDZone.name = tempINPZone.Name;
                tempTBDZone.floorArea = tempINPZone.Area;
                tempTBDZone.volume = tempINPZone.Volume;
                tempTBDZone.facadeLength = tempINPZone.FacadeLength;
                tempTBDZone.exposedPerimeter = tempINPZone.ExposedPerimeter;
                tempTBDZone.GUID = tempINPZone.GUID;
                // Length is set to the square root of floor area, as for a square plan: an area of
                // 25 gives a length of 5.
                tempTBDZone.length = System.Convert.ToSingle(Math.Pow(tempINPZone.Area, 0.5));
                TBD.room tempTBDRoom;
                // The single room added here is the room 0 that TBDGeomFromSurface and
                // InsertWindow attach geometry to.
                tempTBDRoom = tempTBDZone.AddRoom();
                tempTBDRoom.name = modMisc.FmtStr(Properties.Strings.FMT_Room, tempTBDZone.name);
                tempTBDRoom.floorArea = tempTBDZone.floorArea;
                tempTBDRoom.volume = tempTBDZone.volume;
                tempTBDZone.AssignIC(tempTBDIC, true);
                tempTBDZone.colour = modMisc.ColourCycle(color++);
                myGroup.InsertZone(tempTBDZone);
                i += 1;
                // Reports progress from 30 up to 40 as the zones are created.
                modMisc.ProgSetProgress(30 + i * 10 / j, true);
            }
        }
        /// <summary>
        /// Adds the ghost building element named by LBL_Null and records its name first in
        /// TBDBENames. Being at index 0, it is the element air links use and the one that name
        /// lookups skip.
        /// </summary>
        public static void CreateNullBE(clsProjectManager PM)
        {
            TBD.buildingElement nullBE = PM.Bldg().AddBuildingElement();
            nullBE.name = Properties.Strings.LBL_Null;
            nullBE.ghost = true;
            PM.INP.TBDBENames.Add(nullBE.name);
        }
        /// <summary>
        /// Returns true only when GetConstruction completes without throwing. Any exception from
        /// the COM call is taken to mean the element has no construction.
        /// </summary>
        public static bool TBDBEHasConstruction(TBD.buildingElement myBE)
        {
            try
            {
                myBE.GetConstruction();
                return true;
            }
            catch
            {
                return false;
            }
        }
        /// <summary>
        /// Returns the spread between the highest and lowest Z of a surface's points. A surface
        /// with no points keeps the starting values and yields −199998.
        /// </summary>
        public static float GetAltitudeRange(clsINPSurface mySurf)
        {
            float myMin = 99999;
            float myMax = -99999;
            for (int i = 0; i < mySurf.NumGeomPoints; i++)
            {
                if (mySurf.Z[i] < myMin)
                {
                    myMin = mySurf.Z[i];
                }
                if (mySurf.Z[i] > myMax)
                {
                    myMax = mySurf.Z[i];
                }
            }
            return myMax - myMin;
        }
        /// <summary>
        /// Copies type, building element, orientation, tilt, altitude, area and the plan perimeter
        /// from an INP surface onto a TBD zone surface. Unexpected surface or wall kinds, and
        /// elements without a construction, go to ErrorAndExit with distinct codes.
        /// </summary>
        public static void ZoneSurfaceDetailsFromINPSurface(clsProjectManager PM, TBD.zoneSurface myZS, clsINPSurface myDS)
        {
            clsINPSpace parentZone = myDS.ParentSpace(PM);
            int BEindex = -9999;

            if (myDS.SType == modEnums.SurfaceType.ExteriorWall)
            {
                myZS.type = TBD.SurfaceType.stExternal;
            }
            else if (myDS.SType == modEnums.SurfaceType.InteriorWall)
            {
                // Adiabatic and standard interior walls become internal surfaces. Partition and
                // air walls become partitions.
                switch (myDS.IntWallType)
                {
                    case modEnums.IntWallType.Adiabatic:
                    case modEnums.IntWallType.Standard:
                        myZS.type = TBD.SurfaceType.stInternal;
                        break;
                    case modEnums.IntWallType.Partition:
                    case modEnums.IntWallType.Air:
                        myZS.type = TBD.SurfaceType.stPartition;
                        break;
                    default:
                        modMisc.ErrorAndExit(PM, Properties.Strings.STR_UnexpectedError, "1089");
                        break;
                }
            }
            else if (myDS.SType == modEnums.SurfaceType.UndergroundWall)
            {
                myZS.type = TBD.SurfaceType.stGround;
            }
            else
            {
                modMisc.ErrorAndExit(PM, Properties.Strings.STR_UnexpectedError, "1090");
            }

            // Air links use element 0, the ghost null element, instead of their own element.
            if (myDS.IsAirLink())
            {
                BEindex = 0;
            }
            else if (TBDBEHasConstruction(PM.Bldg().GetBuildingElement(myDS.BuildingElementIndex)))
            {
                BEindex = myDS.BuildingElementIndex;
            }
            else
            {
                modMisc.ErrorAndExit(PM, Properties.Strings.STR_UnexpectedError, "1091");
            }
            myZS.buildingElement = PM.Bldg().GetBuildingElement(BEindex);
            // Surfaces that belong to a named polygon have azimuths relative to their space, so
            // the space's base azimuth is added first.
            if (!(string.IsNullOrEmpty(myDS.PolygonName)))
            {
                myZS.orientation = parentZone.BaseAzimuth + myDS.Azimuth;
            }
            else
            {
                myZS.orientation = myDS.Azimuth;
            }
            // Wraps the orientation into [0, 360). For example, a base of 300 plus an azimuth of
            // 90 gives 390, which becomes 30, and −45 becomes 315.
            while (myZS.orientation < 0)
            {
                myZS.orientation += 360;
            }
            while (myZS.orientation >= 360)
            {
                myZS.orientation -= 360;
            }
            myZS.inclination = myDS.Tilt;
            myZS.altitude = myDS.TasAltitude;
            myZS.area = myDS.Area;
            // The zone surface's plan hydraulic diameter is given the INP surface's plan perimeter
            // value.
            myZS.planHydraulicDiameter = myDS.PlanPerimeter;
            // Only a horizontal surface placed at the bottom of its space is marked reversed.
            if (myDS.Tilt == 0 && myDS.LocationName == "BOTTOM")
            {
                myZS.reversed = true;
            }
            else
            {
                myZS.reversed = false;
            }
            // Horizontal surfaces, with tilt 0 or 180, get zero altitude range. Any other tilt
            // uses the actual Z spread of the surface's points.
            if (myDS.Tilt == 180)
            {
                myZS.altitudeRange = 0f;
            }
            else if (myDS.Tilt == 0)
            {
                myZS.altitudeRange = 0f;
            }
            else
            {
                myZS.altitudeRange = GetAltitudeRange(myDS);
            }
        }
        /// <summary>
        /// Adds a room surface to room 0 of the given zone, builds its face from the INP points
        /// shifted by ZAdjust, and cuts one hole per window.
        /// </summary>
        public static void TBDGeomFromSurface(clsProjectManager PM, clsINPSurface inpSurface, TBD.zoneSurface tbdSurface, int TBDZoneIndex, bool reversedPart, float ZAdjust)
        {
            TBD.RoomSurface newRS;
            newRS = PM.Bldg().GetZone(TBDZoneIndex).GetRoom(0).AddSurface();
            newRS.area = tbdSurface.area;
            newRS.zoneSurface = tbdSurface;
            newRS.CreatePerimeter();
            newRS.GetPerimeter().CreateFace();
            // The linked side takes the points in INP order and the owning side takes them in
            // reverse. The two zones therefore see the same polygon with opposite winding.
            if (reversedPart)
            {
                for (int g = 0; g < inpSurface.NumGeomPoints; g += 1)
                {
                    newRS.GetPerimeter().GetFace().AddCoordinate(inpSurface.X[g], inpSurface.Y[g], (inpSurface.Z[g] + ZAdjust));
                }
            }
            else
            {
                for (int g = inpSurface.NumGeomPoints - 1; g >= 0; g += -1)
                {
                    newRS.GetPerimeter().GetFace().AddCoordinate(inpSurface.X[g], inpSurface.Y[g], (inpSurface.Z[g] + ZAdjust));
                }
            }
            // Windows are inserted only from the owning side. InsertWindow itself creates the
            // linked-zone copies for interior walls, so inserting from both sides would duplicate
            // them.
            for (int g = 0; g < inpSurface.NumWindows(); g += 1)
            {
                CutWindowHole(newRS, PM.INP.Windows[inpSurface.WindowIndices[g]], false, reversedPart, ZAdjust);
                if (reversedPart == false)
                {
                    InsertWindow(PM, TBDZoneIndex, PM.INP.Windows[inpSurface.WindowIndices[g]], newRS, ZAdjust);
                }
            }
        }
        /// <summary>
        /// Creates the zone surface and geometry for one INP surface in its parent zone, and, for
        /// links, a mirrored surface in the linked zone. A surface with no points is logged but
        /// still processed.
        /// </summary>
        public static void TBDSurfaceAndWindowSetup(clsProjectManager PM, clsINPSurface mySurface)
        {
            if (mySurface.X.Count == 0)
            {
                modMisc.AddCommentToLogFile(PM, modMisc.FmtStr(Properties.Strings.FMT_NoTBDRoomGeometryCreated, mySurface.Name));
            }
            TBD.zoneSurface tempSurf = null;
            TBD.zoneSurface tempSurf2 = null;
            int p;
            p = mySurface.ParentSpaceIndex;
            // Roofs that RoofsToOmit marks are not created in the parent zone. tempSurf then stays
            // null, which changes how the linked copy is built below.
            if (!mySurface.RoofsToOmit(PM))
            {
                tempSurf = PM.Bldg().GetZone(p).AddSurface();
                ZoneSurfaceDetailsFromINPSurface(PM, tempSurf, mySurface);
                TBDGeomFromSurface(PM, mySurface, tempSurf, p, false, 0f);
            }
            if (mySurface.IsLink())
            {
                tempSurf2 = PM.Bldg().GetZone(mySurface.LinkSpaceIndex).AddSurface();
                // With no parent-side surface to copy, the linked surface is filled from the INP
                // data and then flipped. Orientation 90 becomes 270, inclination 0 becomes 180,
                // and the reversed flag is inverted.
                if (tempSurf == null)
                {
                    ZoneSurfaceDetailsFromINPSurface(PM, tempSurf2, mySurface);
                    if (tempSurf2.orientation >= 180)
                    {
                        tempSurf2.orientation = tempSurf2.orientation - 180f;
                    }
                    else
                    {
                        tempSurf2.orientation = tempSurf2.orientation + 180f;
                    }
                    tempSurf2.inclination = 180f - tempSurf2.inclination;
                    tempSurf2.reversed = !tempSurf2.reversed;
                }
                else
                {
                    CopyZoneSurface(tempSurf, tempSurf2, true);
                }
                // The two sides are linked only when both exist and the wall is not adiabatic. An
                // adiabatic wall keeps two unlinked surfaces.
                if (mySurface.IntWallType != modEnums.IntWallType.Adiabatic && tempSurf != null)
                {
                    LinkTheSurfaces(tempSurf, tempSurf2);
                }
                if (mySurface.X.Count != 0)
                {
                    TBDGeomFromSurface(PM, mySurface, tempSurf2, (mySurface.LinkSpaceIndex), true, 0f);
                }
            }
        }
        /// <summary>
        /// Points each zone surface at the other, so the link is always set in both directions.
        /// </summary>
        public static void LinkTheSurfaces(TBD.zoneSurface s1, TBD.zoneSurface s2)
        {
            s1.linkSurface = s2;
            s2.linkSurface = s1;
        }
        /// <summary>
        /// Adds a four-corner hole to a room surface's perimeter, using either the window's outer
        /// or its inner coordinates. Corners 0 and 1 take the first Z value and corners 2 and 3 the
        /// second, so the opening is a rectangle between those two heights.
        /// </summary>
        public static void CutWindowHole(TBD.RoomSurface myRoomSurf, clsINPWindow myWindow, bool InnerCoords, bool Reverse, float ZOffset)
        {
            TBD.Polygon myHole = myRoomSurf.GetPerimeter().AddHole();
            if (InnerCoords)
            {
                // Reverse swaps each pair of corners, giving the order 1, 0, 3, 2. This reverses
                // the winding to match the linked side's reversed face.
                if (Reverse)
                {
                    myHole.AddCoordinate(myWindow.InnerX[1], myWindow.InnerY[1], myWindow.InnerZ[0] + ZOffset);
                    myHole.AddCoordinate(myWindow.InnerX[0], myWindow.InnerY[0], myWindow.InnerZ[0] + ZOffset);
                    myHole.AddCoordinate(myWindow.InnerX[3], myWindow.InnerY[3], myWindow.InnerZ[1] + ZOffset);
                    myHole.AddCoordinate(myWindow.InnerX[2], myWindow.InnerY[2], myWindow.InnerZ[1] + ZOffset);
                }
                else
                {
                    myHole.AddCoordinate(myWindow.InnerX[0], myWindow.InnerY[0], myWindow.InnerZ[0] + ZOffset);
                    myHole.AddCoordinate(myWindow.InnerX[1], myWindow.InnerY[1], myWindow.InnerZ[0] + ZOffset);
                    myHole.AddCoordinate(myWindow.InnerX[2], myWindow.InnerY[2], myWindow.InnerZ[1] + ZOffset);
                    myHole.AddCoordinate(myWindow.InnerX[3], myWindow.InnerY[3], myWindow.InnerZ[1] + ZOffset);
                }
            }
            else
            {
                if (Reverse)
                {
                    myHole.AddCoordinate(myWindow.X[1], myWindow.Y[1], myWindow.Z[0] + ZOffset);
                    myHole.AddCoordinate(myWindow.X[0], myWindow.Y[0], myWindow.Z[0] + ZOffset);
                    myHole.AddCoordinate(myWindow.X[3], myWindow.Y[3], myWindow.Z[1] + ZOffset);
                    myHole.AddCoordinate(myWindow.X[2], myWindow.Y[2], myWindow.Z[1] + ZOffset);
                }
                else
                {
                    myHole.AddCoordinate(myWindow.X[0], myWindow.Y[0], myWindow.Z[0] + ZOffset);
                    myHole.AddCoordinate(myWindow.X[1], myWindow.Y[1], myWindow.Z[0] + ZOffset);
                    myHole.AddCoordinate(myWindow.X[2], myWindow.Y[2], myWindow.Z[1] + ZOffset);
                    myHole.AddCoordinate(myWindow.X[3], myWindow.Y[3], myWindow.Z[1] + ZOffset);
                }
            }
        }
        /// <summary>
        /// Creates a fresh perimeter and face on the room surface and adds four window corners to
        /// it. The corner order and Z rules are the same as in CutWindowHole, so a face and a hole
        /// built from the same inputs coincide.
        /// </summary>
        public static void CreateWindowPerimeter(TBD.RoomSurface myRoomSurf, clsINPWindow myWindow, bool InnerCoords, bool Reverse, float ZOffset)
        {
            myRoomSurf.CreatePerimeter();
            TBD.Polygon myFace = myRoomSurf.GetPerimeter().CreateFace();
            if (InnerCoords)
            {
                if (Reverse)
                {
                    myFace.AddCoordinate(myWindow.InnerX[1], myWindow.InnerY[1], myWindow.InnerZ[0] + ZOffset);
                    myFace.AddCoordinate(myWindow.InnerX[0], myWindow.InnerY[0], myWindow.InnerZ[0] + ZOffset);
                    myFace.AddCoordinate(myWindow.InnerX[3], myWindow.InnerY[3], myWindow.InnerZ[1] + ZOffset);
                    myFace.AddCoordinate(myWindow.InnerX[2], myWindow.InnerY[2], myWindow.InnerZ[1] + ZOffset);
                }
                else
                {
                    myFace.AddCoordinate(myWindow.InnerX[0], myWindow.InnerY[0], myWindow.InnerZ[0] + ZOffset);
                    myFace.AddCoordinate(myWindow.InnerX[1], myWindow.InnerY[1], myWindow.InnerZ[0] + ZOffset);
                    myFace.AddCoordinate(myWindow.InnerX[2], myWindow.InnerY[2], myWindow.InnerZ[1] + ZOffset);
                    myFace.AddCoordinate(myWindow.InnerX[3], myWindow.InnerY[3], myWindow.InnerZ[1] + ZOffset);
                }
            }
            else
            {
                if (Reverse)
                {
                    myFace.AddCoordinate(myWindow.X[1], myWindow.Y[1], myWindow.Z[0] + ZOffset);
                    myFace.AddCoordinate(myWindow.X[0], myWindow.Y[0], myWindow.Z[0] + ZOffset);
                    myFace.AddCoordinate(myWindow.X[3], myWindow.Y[3], myWindow.Z[1] + ZOffset);
                    myFace.AddCoordinate(myWindow.X[2], myWindow.Y[2], myWindow.Z[1] + ZOffset);
                }
                else
                {
                    myFace.AddCoordinate(myWindow.X[0], myWindow.Y[0], myWindow.Z[0] + ZOffset);
                    myFace.AddCoordinate(myWindow.X[1], myWindow.Y[1], myWindow.Z[0] + ZOffset);
                    myFace.AddCoordinate(myWindow.X[2], myWindow.Y[2], myWindow.Z[1] + ZOffset);
                    myFace.AddCoordinate(myWindow.X[3], myWindow.Y[3], myWindow.Z[1] + ZOffset);
                }
            }
        }

        /// <summary>
        /// Picks the frame description format: a plain one when the additional heat transfer value
        /// is zero, otherwise an external or an internal variant. Conductivity and absorptance are
        /// inserted as strings.
        /// </summary>
        public static string GenerateTasFrameDescription(bool isExternal, float AHT, float FrameAbs, float FrameCond)
        {
            string stringFA = Convert.ToString(FrameAbs);
            string stringUF = Convert.ToString(FrameCond);
            if (0 == AHT)
            {
                return modMisc.FmtStr(Properties.Strings.FMT_FrameConductAbs, stringUF, stringFA);
            }
            else if (isExternal)
            {
                return modMisc.FmtStr(Properties.Strings.FMT_ExternalFrameConductAbs, stringUF, stringFA);
            }
            else
            {
                return modMisc.FmtStr(Properties.Strings.FMT_InternalFrameConductAbs, stringUF, stringFA);
            }
        }

        /// <summary>
        /// Same three-way choice as the description generator, but for the frame name.
        /// SupplyMissingFrames matches existing constructions against this name.
        /// </summary>
        public static string GenerateTasFrameName(bool isExternal, float AHT, float FrameAbs, float FrameCond)
        {
            string stringFA = Convert.ToString(FrameAbs);
            string stringUF = Convert.ToString(FrameCond);
            if (0 == AHT)
            {
                return modMisc.FmtStr(Properties.Strings.FMT_FrameCA, stringUF, stringFA);
            }
            else if (isExternal)
            {
                return modMisc.FmtStr(Properties.Strings.FMT_ExtFrameCA, stringUF, stringFA);
            }
            else
            {
                return modMisc.FmtStr(Properties.Strings.FMT_IntFrameCA, stringUF, stringFA);
            }
        }

        /// <summary>
        /// For each glazing helper whose frame element exists in the open TBD file, ensures the
        /// element has a frame construction. An existing construction found under the generated
        /// name is reused, and otherwise a new one is made.
        /// </summary>
        public static void SupplyMissingFrames(clsProjectManager PM)
        {
            // if this file was loaded from a TBD that didn't contain these specific frames,
            // make new constructions with the proper names
            foreach (GlazingHelper g in PM.INP.GlazingHelpers)
            {
                string FrameName = g.NameToExport + "-frame";
                TBD.buildingElement BE = null;
                try
                {
                    // A lookup that throws skips this helper. A lookup that returns null skips the
                    // assignment below.
                    BE = PM.TBD.Building.GetBuildingElementByName(FrameName);
                }
                catch
                {
                    continue;
                }
                if (BE != null)
                {
                    // there needs to be a matching construction
                    string constName = GenerateTasFrameName(g.isExposed, PM.INP.AdditionalHeatTransfer, g.FrameAbs, g.FrameCond);
                    TBD.Construction constr = null;
                    try
                    {
                        constr = PM.TBD.Building.GetConstructionByName(constName);
                    }
                    catch
                    {
                    }
                    if (null == constr)
                    {
                        // the construction doesn't exist, create it
                        string constDesc = GenerateTasFrameDescription(g.isExposed, PM.INP.AdditionalHeatTransfer, g.FrameAbs, g.FrameCond);
                        // The additional heat transfer value is passed whether or not the helper
                        // is exposed, and NewFrameConstruction applies it only when it is
                        // positive.
                        constr = NewFrameConstruction(PM, g.FrameCond, g.FrameAbs, PM.INP.AdditionalHeatTransfer, constName, constDesc);
                    }
                    BE.AssignConstruction(constr);
                }
            }
        }
        /// <summary>
        /// Adds a window's pane, and a frame when FrameWidth is positive, as zone surfaces and room
        /// surfaces in the given zone. Windows in interior walls also get mirrored, linked copies
        /// in the neighbouring zone.
        /// </summary>
        public static void InsertWindow(clsProjectManager PM, int myZoneIndex, clsINPWindow myWindow, TBD.RoomSurface parentRSurf, float ZOffset)
        {
            clsINPSurface parentSurface = PM.INP.Surfaces[myWindow.ParentSurfaceIndex];
            int LinkedZoneIndex;
            TBD.zoneSurface Pane = null;
            TBD.zoneSurface Frame = null;
            TBD.RoomSurface PaneRS = null;
            TBD.RoomSurface FrameRS = null;
            // The frame surfaces are added before the pane, so in the zone's surface list each
            // frame comes before its pane.
            if (0 < myWindow.FrameWidth)
            {
                Frame = PM.Bldg().GetZone(myZoneIndex).AddSurface();
                FrameRS = PM.Bldg().GetZone(myZoneIndex).GetRoom(0).AddSurface();
            }
            Pane = PM.Bldg().GetZone(myZoneIndex).AddSurface();
            PaneRS = PM.Bldg().GetZone(myZoneIndex).GetRoom(0).AddSurface();
            // Doors use their own building element index directly. Glazed panes find theirs by the
            // glass element name.
            if (!myWindow.IsDoor)
            {
                int PaneBEIndex;
                PaneBEIndex = TBDBEIndexForINPWindowPane(PM, myWindow);
                Pane.buildingElement = PM.Bldg().GetBuildingElement(PaneBEIndex);
            }
            else
            {
                Pane.buildingElement = PM.Bldg().GetBuildingElement(myWindow.DoorBEIndex);
            }
            bool shouldDoLinkedWindow = false;
            switch (parentSurface.SType)
            {
                // Only exterior-wall panes get a parent room surface. Interior-wall panes are
                // linked to a copy in the other zone instead.
                case modEnums.SurfaceType.ExteriorWall:
                    Pane.type = TBD.SurfaceType.stExternal;
                    PaneRS.parentSurface = parentRSurf;
                    break;
                case modEnums.SurfaceType.InteriorWall:
                    Pane.type = TBD.SurfaceType.stInternal;
                    shouldDoLinkedWindow = true;
                    break;
                default:
                    modMisc.ErrorAndExit(PM, Properties.Strings.STR_UnexpectedError, "1092");
                    break;
            }
            Pane.orientation = parentSurface.Azimuth;
            Pane.inclination = parentSurface.Tilt;
            // Altitude is the window's mid-height and the range its height. Z values of 1.0 and
            // 2.5 with zero offset give altitude 1.75 and range 1.5.
            Pane.altitude = (myWindow.Z[1] + myWindow.Z[0]) / 2 + ZOffset;
            Pane.altitudeRange = myWindow.Z[1] - myWindow.Z[0];
            Pane.reversed = false;
            Pane.area = myWindow.PaneArea;
            PaneRS.area = Pane.area;
            PaneRS.zoneSurface = Pane;
            // The pane's outline uses the inner coordinates, the opening inside the frame.
            CreateWindowPerimeter(PaneRS, myWindow, true, false, ZOffset);
            if (0 < myWindow.FrameWidth)
            {
                int FrameBEIndex;
                FrameBEIndex = TBDBEIndexForINPWindowFrame(PM, myWindow);
                Frame.buildingElement = PM.Bldg().GetBuildingElement(FrameBEIndex);
                Frame.type = Pane.type;
                Frame.orientation = Pane.orientation;
                Frame.inclination = Pane.inclination;
                Frame.altitude = Pane.altitude;
                Frame.altitudeRange = Pane.altitudeRange;
                Frame.reversed = false;
                // Frame area is the window's total area minus the pane area, for example 2.0 − 1.6
                // = 0.4.
                Frame.area = myWindow.TotalArea - myWindow.PaneArea;
                FrameRS.area = Frame.area;
                FrameRS.zoneSurface = Frame;
                // The frame is the outer outline with the inner outline cut out as a hole, leaving
                // a ring around the pane.
                CreateWindowPerimeter(FrameRS, myWindow, false, false, ZOffset);
                CutWindowHole(FrameRS, myWindow, true, false, ZOffset);
                if (parentSurface.SType == modEnums.SurfaceType.ExteriorWall)
                {
                    FrameRS.parentSurface = parentRSurf;
                }
            }
            if (shouldDoLinkedWindow)
            {
                LinkedZoneIndex = parentSurface.LinkSpaceIndex;
                TBD.zoneSurface linkedPane;
                TBD.zoneSurface linkedFrame = null;
                TBD.RoomSurface linkedFrameRS = null;
                if (0 < myWindow.FrameWidth)
                {
                    linkedFrame = PM.Bldg().GetZone(LinkedZoneIndex).AddSurface();
                    linkedFrameRS = PM.Bldg().GetZone(LinkedZoneIndex).GetRoom(0).AddSurface();
                }
                linkedPane = PM.Bldg().GetZone(LinkedZoneIndex).AddSurface();
                // Linked copies take mirrored orientation and tilt from CopyZoneSurface, and their
                // outlines are built with Reverse set to match the linked wall's reversed winding.
                CopyZoneSurface(Pane, linkedPane, true);
                linkedPane.linkSurface = Pane;
                Pane.linkSurface = linkedPane;
                TBD.RoomSurface linkedPaneSurface;
                linkedPaneSurface = PM.Bldg().GetZone(LinkedZoneIndex).GetRoom(0).AddSurface();
                linkedPaneSurface.area = linkedPane.area;
                linkedPaneSurface.zoneSurface = linkedPane;
                CreateWindowPerimeter(linkedPaneSurface, myWindow, true, true, ZOffset);
                if (0 < myWindow.FrameWidth)
                {
                    CopyZoneSurface(Frame, linkedFrame, true);
                    linkedFrame.linkSurface = Frame;
                    Frame.linkSurface = linkedFrame;
                    linkedFrameRS.area = linkedFrame.area;
                    linkedFrameRS.zoneSurface = linkedFrame;
                    CreateWindowPerimeter(linkedFrameRS, myWindow, false, true, ZOffset);
                    CutWindowHole(linkedFrameRS, myWindow, true, true, ZOffset);
                }
            }
        }
        /// <summary>
        /// Copies building element, type, altitude, altitude range, area and plan hydraulic
        /// diameter. For a link, orientation turns by 180 degrees, inclination becomes 180 minus
        /// itself, and the reversed flag flips. Otherwise these values are copied unchanged.
        /// </summary>
        public static void CopyZoneSurface(TBD.zoneSurface OldSurf, TBD.zoneSurface newSurf, bool isLink)
        {
            newSurf.buildingElement = OldSurf.buildingElement;
            newSurf.type = OldSurf.type;
            if (isLink)
            {
                // The ±180 choice keeps an orientation in [0, 360) inside that range: 200 becomes
                // 20 and 20 becomes 200.
                if (OldSurf.orientation >= 180)
                {
                    newSurf.orientation = OldSurf.orientation - 180;
                }
                else
                {
                    newSurf.orientation = OldSurf.orientation + 180;
                }
                newSurf.inclination = 180 - OldSurf.inclination;
                if (OldSurf.reversed)
                {
                    newSurf.reversed = false;
                }
                else
                {
                    newSurf.reversed = true;
                }
            }
            else
            {
                newSurf.orientation = OldSurf.orientation;
                newSurf.inclination = OldSurf.inclination;
                newSurf.reversed = OldSurf.reversed;
            }
            newSurf.altitude = OldSurf.altitude;
            newSurf.altitudeRange = OldSurf.altitudeRange;
            newSurf.area = OldSurf.area;
            newSurf.planHydraulicDiameter = OldSurf.planHydraulicDiameter;
        }
        /// <summary>
        /// Adds one TBD feature shade per INP feature shade, in order, so an INP shade index is
        /// also the TBD shade index. Each shade is numbered from 1 in its name.
        /// </summary>
        private static void TBDFSSetup(clsProjectManager PM)
        {
            int i, j;
            TBD.FeatureShade tFS = null;
            for (i = 0, j = PM.INP.FeatureShades.Count; i < j; i++)
            {
                clsINPFeatureShade inpFS = PM.INP.FeatureShades[i];
                tFS = PM.Bldg().AddFeatureShade(null);
                tFS.name = modMisc.FmtStr(Properties.Strings.FMT_ShadeName, System.Convert.ToString(i + 1));
                tFS.leftFinDepth = inpFS.LeftFinDepth;
                tFS.leftFinOffset = inpFS.LeftFinOffest;
                tFS.overhangDepth = inpFS.OverhangDepth;
                tFS.overhangOffset = inpFS.OverhangOffset;
                tFS.rightFinDepth = inpFS.RightFinDepth;
                tFS.rightFinOffset = inpFS.RightFinOffset;
                tFS.surfaceHeight = inpFS.SurfaceHeight;
                tFS.surfaceWidth = inpFS.SurfaceWidth;
                // Enables the shade on every calendar day type, which is why the calendar must
                // already be set up.
                for (int k = 1; PM.Bldg().GetCalendar().get_dayTypes(k) != null; k++)
                {
                    TBD.dayType tDType = PM.Bldg().GetCalendar().get_dayTypes(k);
                    tFS.SetDayType(tDType, true);
                }
            }
        }
        /// <summary>
        /// Adds INP building elements from index 1, after the null element, and then every glass
        /// element. Each name is appended to TBDBENames in the same order, so a name's position in
        /// that list equals the element's TBD index.
        /// </summary>
        private static void TBDBESetup(clsProjectManager PM)
        {
            int i, j;
            int currentColour = 1;
            TBD.buildingElement tBE;
            for (i = 1, j = PM.INP.BuildingElements.Count; i < j; i++)
            {
                tBE = PM.Bldg().AddBuildingElement();
                tBE.name = PM.INP.BuildingElements[i].Name;
                tBE.BEType = (int)PM.INP.BuildingElements[i].BEType;
                PM.INP.TBDBENames.Add(tBE.name);
                tBE.colour = modMisc.ColourCycle(currentColour++);
                // Integer progress from 0 to 2 over the first loop. The glass loop then continues
                // from 2 to 5.
                modMisc.ProgSetProgress(((i + 1) * 2) / j, true);

            }
            for (i = 0, j = PM.INP.GlassBEs.Count; i < j; i++)
            {
                clsINPGlassBE gBE = PM.INP.GlassBEs[i];
                tBE = PM.Bldg().AddBuildingElement();
                tBE.name = gBE.Name;
                tBE.BEType = (int)gBE.BEType;
                PM.INP.TBDBENames.Add(tBE.name);
                // An FSIndex of −1 means the glass element has no feature shade.
                if (gBE.FSIndex != -1)
                {
                    tBE.AssignFeatureShade(PM.Bldg().GetFeatureShade(gBE.FSIndex));
                }
                tBE.colour = modMisc.ColourCycle(currentColour++);
                modMisc.ProgSetProgress(2 + ((i + 1) * 3) / j, true);
            }
        }
        /// <summary>
        /// Builds the opaque construction of INP building element myBEIndex and, outside Tas3D
        /// mode, assigns it to the TBD element with the same index. Constructions with no INP
        /// construction index are skipped.
        /// </summary>
        private static void TBDConstructionSetup(clsProjectManager PM, int myBEIndex)
        {
            clsINPBuildingElement BE = PM.INP.BuildingElements[myBEIndex];
            if (BE.ConstructionIndex == -789)
                return;
            clsINPConstruction ELCON = PM.INP.Constructions[BE.ConstructionIndex];
            TBD.Construction tCons = PM.Bldg().AddConstruction(null);
            TBD.material tMat;
            if (ELCON.ConsType == modEnums.ConstructionType.UValue)
            {
                tMat = tCons.AddMaterial();
                tMat.conductivity = 0.1f;
                tMat.density = 0.001f;
                tMat.description = Properties.Strings.LBL_ZeroThermalMassLayer;
                tMat.externalEmissivity = BE.OutsideEmiss;
                tMat.externalSolarReflectance = 1 - ELCON.Absorptance;
                tMat.internalEmissivity = 0.9f;
                tMat.internalSolarReflectance = 1 - BE.InsideSolAbs;
                tMat.name = Properties.Strings.LBL_ZeroThermalMassLayer;
                tMat.specificHeat = 100;
                tMat.type = 1;
                tMat.vapourDiffusionFactor = 9999f;
                tMat.width = 0.002f;
                tCons.description = modMisc.FmtStr(Properties.Strings.FMT_ConsNameIntSolAbsExtEmiss, BE.ConstructionName, Convert.ToString(BE.InsideSolAbs), Convert.ToString(BE.OutsideEmiss));
                tCons.set_materialWidth(1, tMat.width);
                tCons.name = BE.Name;
                tCons.type = TBD.ConstructionTypes.ctOpaque;
                SetWidthNeededForUValue(PM, tCons, ELCON.UValue);
                if (PM.DoTas3D == false)
                {
                    PM.Bldg().GetBuildingElement(myBEIndex).AssignConstruction(tCons);
                    // The element width is the layer width times 10000. For example, a 0.002 m
                    // layer gives 20.
                    PM.Bldg().GetBuildingElement(myBEIndex).width = tCons.get_materialWidth(1) * 10000;
                }
            }
            else if (ELCON.ConsType == modEnums.ConstructionType.Layers)
            {
                clsINPMaterial Mat;
                clsINPLayer myLayer;
                float dWidth;
                int numMat;
                int aMat;
                int m;
                dWidth = 0f;
                myLayer = PM.INP.Layers[ELCON.LayersIndex];
                numMat = myLayer.MaterialName.Count;
                aMat = 1;
                // Layers are added from the last INP layer to the first, so TBD material 1 is the
                // INP's last layer. The INP's first layer takes the element's outside emissivity
                // and absorptance, and its last layer the inside solar absorptance. Middle faces
                // use 0.9 and 0.3.
                for (m = (numMat - 1); m >= 0; m--)
                {
                    Mat = PM.INP.Materials[myLayer.MaterialIndex[m]];
                    if (Mat.MType == modEnums.MaterialType.Resistance)
                    {
                        tMat = tCons.AddMaterial();
                        // A resistance-only layer becomes a 10 mm layer whose width divided by
                        // conductivity equals the resistance. For R = 0.5, conductivity is 0.02,
                        // and 0.01 / 0.02 = 0.5.
                        tMat.conductivity = 0.01f / Mat.Resistance;
                        tMat.density = 0.001f;
                        if (Mat.Description == Properties.Strings.LBL_PlaceholderMaterial)
                        {
                            tMat.description = Mat.Description;
                        }
                        else
                        {
                            tMat.description = Properties.Strings.LBL_ZeroThermalMassLayer;
                        }
                        if (m == 0)
                        {
                            tMat.externalEmissivity = BE.OutsideEmiss;
                            tMat.externalSolarReflectance = 1 - ELCON.Absorptance;
                        }
                        else
                        {
                            tMat.externalEmissivity = 0.9f;
                            tMat.externalSolarReflectance = 0.3f;
                        }
                        tMat.internalEmissivity = 0.9f;
                        if (m == numMat - 1)
                        {
                            tMat.internalSolarReflectance = 1 - BE.InsideSolAbs;
                        }
                        else
                        {
                            tMat.internalSolarReflectance = 0.3f;
                        }
                        tMat.name = Mat.Name;
                        tMat.specificHeat = 100;
                        tMat.type = 1;
                        tMat.vapourDiffusionFactor = 9999f;
                        tMat.width = 0.01f;
                        dWidth = dWidth + tMat.width;
                        tCons.set_materialWidth(aMat, tMat.width);
                        aMat++;
                    }
                    else if (Mat.MType == modEnums.MaterialType.Properties)
                    {
                        tMat = tCons.AddMaterial();
                        tMat.conductivity = Mat.Conductivity;
                        tMat.density = Mat.Density;
                        tMat.description = Mat.Description;
                        if (m == 0)
                        {
                            tMat.externalEmissivity = BE.OutsideEmiss;
                            tMat.externalSolarReflectance = 1 - ELCON.Absorptance;
                        }
                        else
                        {
                            tMat.externalEmissivity = 0.9f;
                            tMat.externalSolarReflectance = 0.3f;
                        }
                        tMat.internalEmissivity = 0.9f;
                        if (m == numMat - 1)
                        {
                            tMat.internalSolarReflectance = 1 - BE.InsideSolAbs;
                        }
                        else
                        {
                            tMat.internalSolarReflectance = 0.3f;
                        }
                        tMat.name = Mat.Name;
                        tMat.specificHeat = Mat.SpecificHeat;
                        tMat.type = 1;
                        tMat.vapourDiffusionFactor = 9999f;
                        // A thickness of −1 in the layer set means the material's own thickness is
                        // used.
                        if (myLayer.Thicknesses[m] == -1)
                        {
                            tMat.width = Mat.Thickness;
                        }
                        else
                        {
                            tMat.width = myLayer.Thicknesses[m];
                        }
                        dWidth = dWidth + tMat.width;
                        tCons.set_materialWidth(aMat, tMat.width);
                        aMat++;
                    }
                    else
                    {
                        modMisc.ErrorAndExit(PM, Properties.Strings.FMT_IllegalMaterialType, modEnums.EnumToStringMaterialType(PM, Mat.MType), "1094");
                    }

                }
                tCons.description = modMisc.FmtStr(Properties.Strings.FMT_ConsNameIntSolAbsExtEmiss, BE.ConstructionName, Convert.ToString(BE.InsideSolAbs), Convert.ToString(BE.OutsideEmiss));
                tCons.name = BE.Name;
                tCons.type = TBD.ConstructionTypes.ctOpaque;
                if (PM.DoTas3D == false)
                {
                    PM.Bldg().GetBuildingElement(myBEIndex).AssignConstruction(tCons);
                    // The element width is the sum of layer widths times 10000. For example, 0.1 m
                    // + 0.01 m gives 1100.
                    PM.Bldg().GetBuildingElement(myBEIndex).width = dWidth * 10000;
                }
            }
            else
            {
                modMisc.ErrorAndExit(PM, Properties.Strings.FMT_InvalidConstructionType, modEnums.EnumToStringConstructionType(PM, ELCON.ConsType), "1095");
            }
            // Only exposed or ground constructions get the project's additional heat transfer
            // value.
            if (ELCON.IsExposedOrGround == true)
            {
                tCons.additionalHeatTransfer = PM.INP.AdditionalHeatTransfer;
            }
        }
        /// <summary>
        /// Adjusts the width of material 1 until the construction's U-value lies within 0.001 of
        /// the target. A coarse walk is followed by a walk with a tenth of the step, and then by
        /// steps that shrink by 10 percent each pass.
        /// </summary>
        public static void SetWidthNeededForUValue(clsProjectManager PM, TBD.Construction myConstr, float targUValue)
        {
            const float tol = 0.001f;
            float WidthRes = 0;
            bool done;
            bool finished0, finished1;

            // The starting step grows as the target falls: below 0.01 it is 10, below 0.1 it is 1,
            // and otherwise 0.1.
            if (targUValue < 0.01)
            {
                WidthRes = 10;
            }
            else if (targUValue < 0.1)
            {
                WidthRes = 1;
            }
            else
            {
                WidthRes = 0.1f;
            }
            finished0 = false;
            finished1 = false;
            // A U-value below the target means the layer is too wide, so it is narrowed until the
            // U-value reaches the target. If the width goes below −0.1 the target is logged as
            // unreachable, the width is set to 0.001, and the method returns.
            if (GetUValue(myConstr) < targUValue)
            {
                while (!finished0)
                {
                    if (GetUValue(myConstr) < targUValue)
                    {
                        myConstr.set_materialWidth(1, myConstr.get_materialWidth(1) - WidthRes);
                    }
                    else
                    {
                        finished0 = true;
                    }
                    if (myConstr.get_materialWidth(1) < -0.1)
                    {
                        modMisc.AddCommentToLogFile(PM, Properties.Strings.FMT_TargetUValueCouldNotBeAchieved, Convert.ToString(targUValue), myConstr.name);
                        myConstr.set_materialWidth(1, 0.001f);
                        return;
                    }
                }
            }
            else if (GetUValue(myConstr) > targUValue)
            {
                while (!finished0)
                {
                    if (GetUValue(myConstr) > targUValue)
                    {
                        myConstr.set_materialWidth(1, myConstr.get_materialWidth(1) + WidthRes);
                    }
                    else
                    {
                        finished0 = true;
                    }
                }
            }
            else
            {
                // GetUValue(myConstr) == targUValue
                finished0 = true;
            }
            // The second walk steps in the opposite direction with a tenth of the step, until the
            // U-value crosses the target again. A coarse step of 0.1 becomes 0.01 here.
            WidthRes = WidthRes / 10;
            done = false;
            if (GetUValue(myConstr) < targUValue)
            {
                while (!finished1)
                {
                    if (GetUValue(myConstr) < targUValue)
                    {
                        myConstr.set_materialWidth(1, myConstr.get_materialWidth(1) - WidthRes);
                    }
                    else
                    {
                        finished1 = true;
                    }
                }
            }
            else if (GetUValue(myConstr) > targUValue)
            {
                while (!finished1)
                {
                    if (GetUValue(myConstr) > targUValue)
                    {
                        myConstr.set_materialWidth(1, myConstr.get_materialWidth(1) + WidthRes);
                    }
                    else
                    {
                        finished1 = true;
                    }
                }
            }
            else
            {
                // GetUValue(myConstr) == targUValue
                finished1 = true;
            }
            // Each pass multiplies the step by 0.9, so 0.01 becomes 0.009 and then 0.0081. The
            // width moves toward the target until the U-value is within ±0.001.
            do
            {
                WidthRes = WidthRes * 0.9f;
                done = false;
                if (GetUValue(myConstr) < targUValue - tol)
                {
                    myConstr.set_materialWidth(1, (myConstr.get_materialWidth(1) - WidthRes));
                }
                else if (GetUValue(myConstr) > targUValue + tol)
                {
                    myConstr.set_materialWidth(1, (myConstr.get_materialWidth(1) + WidthRes));
                }
                else
                {
                    done = true;
                }
            } while (!done);
            // A final width below 2 mm is logged as the target not being reached, and the width is
            // set to 1 mm.
            if (myConstr.get_materialWidth(1) < 0.002)
            {
                modMisc.AddCommentToLogFile(PM, Properties.Strings.FMT_TargetUValueCouldNotBeAchieved, Convert.ToString(targUValue), myConstr.name);
                myConstr.set_materialWidth(1, 0.001f);
            }

        }

        /// <summary>
        /// Returns element 1 of the array that the construction's GetUValue returns, parsed through
        /// its string form.
        /// </summary>
        public static float GetUValue(TBD.Construction myCons)
        {
            object myUValues;
            myUValues = myCons.GetUValue();
            return float.Parse(((Array)myUValues).GetValue(1).ToString());
        }
        /// <summary>
        /// Returns element 9 of the array from GetGlazingValues, parsed through its string form.
        /// The DG and SG fitting loops call this after every property change.
        /// </summary>
        public static float GetShadingCoef(TBD.Construction myCons)
        {
            object myGlazingValues;
            myGlazingValues = myCons.GetGlazingValues();
            return float.Parse(((Array)myGlazingValues).GetValue(9).ToString());
        }
        /// <summary>
        /// Returns element 1 of the GetGlazingValues array, parsed through its string form.
        /// </summary>
        public static float GetLightTrans(TBD.Construction myCons)
        {
            object myGlazingValues;
            myGlazingValues = myCons.GetGlazingValues();
            return float.Parse(((Array)myGlazingValues).GetValue(1).ToString());
        }
        /// <summary>
        /// Builds a fixed double-glazed construction (pane, 12.7 mm air gap, pane) for a glass type
        /// that has no usable definition. It marks the glass type as a placeholder, assigns the
        /// construction to every glass element using that type, and logs the substitution.
        /// </summary>
        public static void CreatePlaceholderGlassConstr(clsProjectManager PM, clsINPGlassType myGT)
        {
            TBD.Construction myCons = PM.Bldg().AddConstruction(null);
            TBD.material tMat;
            myGT.IsPlaceholder = true;
            myCons.name = modMisc.FmtStr(Properties.Strings.FMT_PlaceholderCons, myGT.Name);
            myCons.description = modMisc.FmtStr(Properties.Strings.FMT_PlaceholderFor, myGT.Name);
            myCons.type = TBD.ConstructionTypes.ctGlazing;
            if (!PM.DoTas3D)
            {
                int tBeIndex;
                bool didAssign = false;
                // Every glass element whose glass type name matches gets the construction.
                // ErrorAndExit is reached only when none matched.
                for (int i = 0; i < PM.INP.GlassBEs.Count; i++)
                {
                    clsINPGlassBE tGBE = PM.INP.GlassBEs[i];
                    if (tGBE.GTName == myGT.Name)
                    {
                        tBeIndex = TBDBEIndexFromName(PM, tGBE.Name);
                        PM.Bldg().GetBuildingElement(tBeIndex).AssignConstruction(myCons);
                        didAssign = true;
                    }
                }
                if (!didAssign)
                {
                    modMisc.ErrorAndExit(PM, Properties.Strings.STR_FailedToAssignGlassConstr, "1096");
                }
            }
            tMat = myCons.AddMaterial();
            tMat.conductivity = 0.52f;
            tMat.description = Properties.Strings.LBL_BasedOnPaneNo3;
            tMat.externalEmissivity = 0.84f;
            tMat.externalLightReflectance = 0.08f;
            tMat.externalSolarReflectance = 0.071f;
            tMat.internalEmissivity = 0.84f;
            tMat.internalLightReflectance = 0.08f;
            tMat.internalSolarReflectance = 0.071f;
            tMat.lightTransmittance = 0.881f;
            tMat.name = modMisc.FmtStr(Properties.Strings.FMT_InnerPane, myCons.name);
            tMat.solarTransmittance = 0.775f;
            tMat.type = 3;
            tMat.vapourDiffusionFactor = 99999f;
            tMat.width = 0.006f;
            tMat = myCons.AddMaterial();
            tMat.name = Properties.Strings.LBL_Air12p7mm;
            tMat.type = 4;
            tMat.width = 0.0127f;
            tMat.vapourDiffusionFactor = 1f;
            tMat.convectionCoefficient = modConstructions.GetConvCoeff(PM, "Air", 12.7f);

            tMat = myCons.AddMaterial();
            tMat.conductivity = 0.52f;
            tMat.description = Properties.Strings.LBL_BasedOnPaneNo3;
            tMat.externalEmissivity = 0.84f;
            tMat.externalLightReflectance = 0.08f;
            tMat.externalSolarReflectance = 0.071f;
            tMat.internalEmissivity = 0.84f;
            tMat.internalLightReflectance = 0.08f;
            tMat.internalSolarReflectance = 0.071f;
            tMat.lightTransmittance = 0.881f;
            tMat.name = modMisc.FmtStr(Properties.Strings.FMT_OuterPane, myCons.name);
            tMat.solarTransmittance = 0.775f;
            tMat.type = 3;
            tMat.vapourDiffusionFactor = 99999f;
            tMat.width = 0.006f;
            if (myGT.IsExposed)
            {
                myCons.additionalHeatTransfer = PM.INP.AdditionalHeatTransfer;
            }
            modMisc.AddCommentToLogFile(PM, Properties.Strings.FMT_GlassTypeDoesNotExistPlaceholder, myGT.GlassTypeCode, myGT.Name);
        }

        /// <summary>
        /// Finds the TBD index of the glass element named for this window's pane by searching
        /// TBDBENames from the end down to index 1. When names repeat, the highest index wins.
        /// </summary>
        public static int TBDBEIndexForINPWindowPane(clsProjectManager PM, clsINPWindow myWindow)
        {
            string candidateBEName = myWindow.GlassBEName;
            for (int tbdBEIndex = PM.INP.TBDBENames.Count - 1; tbdBEIndex > 0; tbdBEIndex -= 1)
            {
                // assumes first index is the dummy for adiabatic surfaces
                if (PM.INP.TBDBENames[tbdBEIndex] == candidateBEName)
                {
                    return tbdBEIndex;
                }
            }
            // The return of 0 after ErrorAndExit points at the null element.
            modMisc.ErrorAndExit(PM, Properties.Strings.STR_UnexpectedError, "1097");
            return 0;
        }
        /// <summary>
        /// Finds the frame element by its generated name. If none exists, a frame construction and
        /// element are created, and the name is appended so that the returned last position equals
        /// the new element's TBD index.
        /// </summary>
        public static int TBDBEIndexForINPWindowFrame(clsProjectManager PM, clsINPWindow myWindow)
        {
            string candidateBEName = myWindow.GenerateTasFrameName(PM, myWindow.Exposed(PM));
            for (int tbdBEIndex = PM.INP.TBDBENames.Count - 1; tbdBEIndex > 0; tbdBEIndex -= 1)
            {
                // assumes first index is the dummy for adiabatic surfaces
                if (PM.INP.TBDBENames[tbdBEIndex] == candidateBEName)
                {
                    return tbdBEIndex;
                }
            }
            // if we got this far we didn't find a frame, we should create a new one and return its index
            TBD.Construction newFrame;
            newFrame = NewFrameConstruction(PM, myWindow);
            TBD.buildingElement newBE;
            newBE = PM.Bldg().AddBuildingElement();
            newBE.name = candidateBEName;
            newBE.AssignConstruction(newFrame);
            // The element width is the frame layer's 0.01 m width times 10000, which is 100.
            newBE.width = newFrame.get_materialWidth(1) * 10000;
            PM.INP.TBDBENames.Add(newBE.name);
            return (PM.INP.TBDBENames.Count - 1);
        }
        /// <summary>
        /// Builds the window's frame construction, passing the additional heat transfer value only
        /// for an exposed window and 0 otherwise.
        /// </summary>
        public static TBD.Construction NewFrameConstruction(clsProjectManager PM, clsINPWindow myWindow)
        {
            bool amExposed = myWindow.Exposed(PM);
            return NewFrameConstruction(PM, myWindow.FrameConductivity, myWindow.FrameAbs, (amExposed) ? PM.INP.AdditionalHeatTransfer : 0, myWindow.GenerateTasFrameName(PM, amExposed), myWindow.GenerateTasFrameDescription(PM, amExposed));
        }
        /// <summary>
        /// Builds a one-layer opaque frame construction. The 10 mm layer gets conductivity 0.01 ×
        /// Cond, so its resistance is 1 / Cond: for Cond 5, conductivity is 0.05 and 0.01 / 0.05 =
        /// 0.2.
        /// </summary>
        public static TBD.Construction NewFrameConstruction(clsProjectManager PM, float Cond, float Abs, float AHT, string name, string description)
        {
            TBD.Construction myCons = PM.Bldg().AddConstruction(null);
            TBD.material tBlank;
            tBlank = myCons.AddMaterial();
            tBlank.conductivity = 0.01f * Cond;
            tBlank.density = 0.001f;
            tBlank.description = Properties.Strings.LBL_ZeroThermalMassFrame;
            tBlank.externalEmissivity = 0.9f;
            tBlank.externalSolarReflectance = 1 - Abs;
            tBlank.internalEmissivity = 0.9f;
            tBlank.internalSolarReflectance = 0.3f;
            tBlank.name = Properties.Strings.LBL_ZeroThermalMassFrame;
            tBlank.specificHeat = 100;
            tBlank.type = 1;
            tBlank.vapourDiffusionFactor = 9999f;
            tBlank.width = 0.01f;
            myCons.set_materialWidth(1, 0.01f);
            myCons.name = name;
            myCons.description = description;
            myCons.type = TBD.ConstructionTypes.ctOpaque;

            // The additional heat transfer value is set only when it is positive. Zero or negative
            // values leave the construction's own value unchanged.
            if (AHT > 0)
            {
                myCons.additionalHeatTransfer = AHT;
            }
            return myCons;
        }
        /// <summary>
        /// Returns the highest index above 0 whose recorded element name equals myName. Index 0,
        /// the null element, is never matched, and a miss goes to ErrorAndExit and then returns 0.
        /// </summary>
        public static int TBDBEIndexFromName(clsProjectManager PM, string myName)
        {
            for (int tbd_index = PM.INP.TBDBENames.Count - 1; tbd_index > 0; tbd_index -= 1)
            {
                // assumes first index is the dummy for adiabatic surfaces
                if (PM.INP.TBDBENames[tbd_index] == myName)
                {
                    return tbd_index;
                }
            }
            modMisc.ErrorAndExit(PM, Properties.Strings.STR_UnexpectedError, "1098");
            return 0;
        }
        /// <summary>
        /// Builds a glazing construction from the INP pane records of a glass type and assigns it,
        /// outside Tas3D mode, to every glass element that uses this type.
        /// </summary>
        public static void TBDGlazingSetup(clsProjectManager PM, clsINPGlassType myGT)
        {
            int myBEIndex;
            TBD.Construction myCons = PM.Bldg().AddConstruction(null);
            TBD.material tMat;
            myCons.name = myGT.Name;
            myCons.description = modMisc.FmtStr(Properties.Strings.FMT_NameLibraryCodeGTCode, myGT.GTLibName, myGT.GlassTypeCode);
            myCons.type = TBD.ConstructionTypes.ctGlazing;

            if (!PM.DoTas3D)
            {
                bool didAssign = false;
                for (int i = 0; i < PM.INP.GlassBEs.Count; i++)
                {
                    clsINPGlassBE gbe = PM.INP.GlassBEs[i];
                    if (gbe.GTName == myGT.Name)
                    {
                        myBEIndex = TBDBEIndexFromName(PM, gbe.Name);
                        PM.Bldg().GetBuildingElement(myBEIndex).AssignConstruction(myCons);
                        didAssign = true;
                    }
                }
                if (!didAssign)
                {
                    modMisc.ErrorAndExit(PM, Properties.Strings.STR_UnexpectedError, "1099");
                }
            }
            // Panes are added from last to first, with gap i−1 after pane i. Two panes yield pane
            // 1, gap 0, pane 0, and three panes yield pane 2, gap 1, pane 1, gap 0, pane 0.
            for (int i = myGT.NumPanes - 1; i >= 0; i--)
            {
                clsINPPane tempPane;
                tempPane = PM.INP.Panes[myGT.PaneIndices[i]];
                tMat = myCons.AddMaterial();
                tMat.conductivity = tempPane.Conductivity;
                tMat.description = modMisc.FmtStr(Properties.Strings.FMT_NameLibraryCodeGTCode, tempPane.Description, myGT.PaneCodes[i]);
                tMat.externalEmissivity = tempPane.Emiss;
                tMat.externalLightReflectance = tempPane.ReflVis;
                tMat.externalSolarReflectance = tempPane.ReflSol;
                tMat.internalEmissivity = tempPane.BackEmiss;
                tMat.internalLightReflectance = tempPane.BackReflVis;
                tMat.internalSolarReflectance = tempPane.BackReflSol;
                tMat.lightTransmittance = tempPane.TransVis;
                tMat.name = tempPane.Name;
                tMat.solarTransmittance = tempPane.TransSol;
                tMat.type = 3;
                tMat.vapourDiffusionFactor = 99999f;
                // Pane and gap widths are given in millimetres and stored in metres, so 6 becomes
                // 0.006.
                tMat.width = myGT.PaneWidths[i] / 1000f;
                if (i != 0)
                {
                    tMat = myCons.AddMaterial();
                    tMat.name = modMisc.FmtStr(Properties.Strings.FMT_GasTypeThickness, myGT.GapGases[i - 1], Convert.ToString(myGT.GapWidths[i - 1]));
                    tMat.type = 4;
                    tMat.width = myGT.GapWidths[i - 1] / 1000f;
                    tMat.vapourDiffusionFactor = 1.0f;
                    tMat.convectionCoefficient = modConstructions.GetConvCoeff(PM, myGT.GapGases[i - 1], myGT.GapWidths[i - 1]);
                }
            }
            if (myGT.IsExposed)
            {
                myCons.additionalHeatTransfer = PM.INP.AdditionalHeatTransfer;
            }
        }
        /// <summary>
        /// Glass with conductance above 6.1 is modelled as a single pane. Anything else becomes a
        /// double-glazed unit.
        /// </summary>
        public static void ShadingCoeffGlass(clsProjectManager PM, clsINPGlassType myGT)
        {
            // find the layout of the glass with this conductance
            if (myGT.GlassConductance > 6.1f)
            {
                CreateNewSG(PM, myGT);
                return;
            }
            CreateNewDG(PM, myGT);
            return;
        }
        /// <summary>
        /// Builds a double-glazed construction as pane, gap, pane, with materials 1 and 3 as the
        /// panes, and fits it to the glass type. Emissivity is tuned for conductance first, then
        /// transmittance and reflectance for shading coefficient, then light transmittance when one
        /// is given.
        /// </summary>
        public static void CreateNewDG(clsProjectManager PM, clsINPGlassType myGT)
        {
            TBD.Construction myCons = PM.Bldg().AddConstruction(null);
            TBD.material tMat;
            myCons.name = myGT.Name;
            myCons.type = TBD.ConstructionTypes.ctGlazing;
            if (myGT.VisTrans == -1)
            {
                myCons.description = modMisc.FmtStr(Properties.Strings.FMT_ShadingCoeffCond, System.Convert.ToString(myGT.ShadingCoef), System.Convert.ToString(myGT.GlassConductance));
            }
            else
            {
                myCons.description = modMisc.FmtStr(Properties.Strings.FMT_ShadingCoeffCondVisTrans, System.Convert.ToString(myGT.ShadingCoef), System.Convert.ToString(myGT.GlassConductance), System.Convert.ToString(myGT.VisTrans));
            }
            if (!PM.DoTas3D)
            {
                int tBeIndex;
                bool didAssign = false;
                for (int i = 0; i < PM.INP.GlassBEs.Count; i++)
                {
                    clsINPGlassBE tGBE = PM.INP.GlassBEs[i];
                    if (tGBE.GTName == myGT.Name)
                    {
                        tBeIndex = TBDBEIndexFromName(PM, tGBE.Name);
                        PM.Bldg().GetBuildingElement(tBeIndex).AssignConstruction(myCons);
                        didAssign = true;
                    }
                }
                if (!didAssign)
                {
                    modMisc.ErrorAndExit(PM, Properties.Strings.STR_FailedToAssignGlassConstr, "1100");
                }
            }
            // first-pass guess at emissivity, solar transmittance and reflectance
            float tempEmiss;
            float tempSolTrans;
            float tempSolRefl;
            float tempVistrans;
            float tempRefl_Vis;
            // Starting guesses come from quadratic fits, clamped to set ranges. For conductance 3,
            // emissivity is −0.3384 + 1.5669 − 0.8404 ≈ 0.388, which lies inside [0.05, 0.84].
            tempEmiss = -0.0376f * myGT.GlassConductance * myGT.GlassConductance + 0.5223f * myGT.GlassConductance - 0.8404f;
            tempEmiss = Math.Min(tempEmiss, 0.84f);
            tempEmiss = Math.Max(tempEmiss, 0.05f);
            // For a shading coefficient of 0.7, transmittance is about −0.198 + 0.782 + 0.133 ≈
            // 0.718, which lies within [0.4, 0.9]. Reflectance is then about 0.157, and the 0.999
            // − 0.718 cap keeps transmittance plus reflectance below 1.
            tempSolTrans = -0.4033f * myGT.ShadingCoef * myGT.ShadingCoef + 1.1176f * myGT.ShadingCoef + 0.1333f;
            tempSolTrans = Math.Min(tempSolTrans, 0.9f);
            tempSolTrans = Math.Max(tempSolTrans, 0.4f);
            tempSolRefl = 0.6555f * myGT.ShadingCoef * myGT.ShadingCoef - 1.7368f * myGT.ShadingCoef + 1.0513f;
            tempSolRefl = Math.Min(tempSolRefl, 0.999f - tempSolTrans);
            tempSolRefl = Math.Max(tempSolRefl, 0.05f);
            if (myGT.VisTrans != -1)
            {
                // Each of the two panes gets the square root of the target light transmittance, so
                // their product starts near the target. A target of 0.64 gives 0.8 per pane.
                tempVistrans = Convert.ToSingle(Math.Pow(myGT.VisTrans, 0.5));
                tempRefl_Vis = Math.Min(0.08f, 0.999f - tempVistrans);
            }
            else
            {
                tempVistrans = 0.881f;
                tempRefl_Vis = 0.08f;
            }
            tMat = myCons.AddMaterial();
            tMat.conductivity = 0.52f;
            tMat.description = Properties.Strings.LBL_BasedOnPaneNo3;
            tMat.internalEmissivity = 0.84f;
            tMat.name = modMisc.FmtStr(Properties.Strings.FMT_InnerPane, myCons.name);
            tMat.type = 3;
            tMat.vapourDiffusionFactor = 99999f;
            tMat.width = 0.006f;
            tMat.externalEmissivity = tempEmiss;
            tMat.solarTransmittance = tempSolTrans;
            tMat.externalSolarReflectance = tempSolRefl;
            tMat.internalSolarReflectance = tempSolRefl;
            tMat.lightTransmittance = tempVistrans;
            tMat.internalLightReflectance = tempRefl_Vis;
            tMat.externalLightReflectance = tempRefl_Vis;
            // gap
            tMat = myCons.AddMaterial();
            tMat.type = 4;
            tMat.width = 0.0127f;
            tMat.vapourDiffusionFactor = 1f;
            // The gap gas follows conductance: krypton below 1.2, argon below 2.2, and air
            // otherwise.
            if (myGT.GlassConductance < 1.2)
            {
                tMat.name = Properties.Strings.LBL_Krypton10mm;
                tMat.convectionCoefficient = modConstructions.GetConvCoeff(PM, "Kry", 10f);
            }
            else if (myGT.GlassConductance < 2.2)
            {
                tMat.name = Properties.Strings.LBL_Argon12p7mm;
                tMat.convectionCoefficient = modConstructions.GetConvCoeff(PM, "Arg", 12.7f);
            }
            else
            {
                tMat.name = Properties.Strings.LBL_Air12p7mm;
                tMat.convectionCoefficient = modConstructions.GetConvCoeff(PM, "Air", 12.7f);
            }
            TBD.material anotherMat;
            anotherMat = myCons.AddMaterial();
            anotherMat.conductivity = 0.52f;
            anotherMat.description = Properties.Strings.LBL_BasedOnPaneNo3;
            anotherMat.externalEmissivity = myGT.OutsideEmiss;
            anotherMat.name = modMisc.FmtStr(Properties.Strings.FMT_OuterPane, myCons.name);
            anotherMat.type = 3;
            anotherMat.vapourDiffusionFactor = 99999f;
            anotherMat.width = 0.006f;
            anotherMat.internalEmissivity = tempEmiss;
            anotherMat.solarTransmittance = tempSolTrans;
            anotherMat.externalSolarReflectance = tempSolRefl;
            anotherMat.internalSolarReflectance = tempSolRefl;
            anotherMat.lightTransmittance = tempVistrans;
            anotherMat.internalLightReflectance = tempRefl_Vis;
            anotherMat.externalLightReflectance = tempRefl_Vis;
            // Each stage reruns the search with a tenfold smaller tolerance and starting step, so
            // later passes start close to the target and refine it.
            DGConductance(PM, myCons, myGT.GlassConductance, 0.1f, 0.1f, 0.95f);
            DGConductance(PM, myCons, myGT.GlassConductance, 0.01f, 0.01f, 0.95f);
            DGConductance(PM, myCons, myGT.GlassConductance, 0.001f, 0.001f, 0.95f);
            // spear into the target solar transmittance now
            DGShadingCoeff(PM, myCons, myGT.ShadingCoef, 0.01f, 0.01f, 0.95f);
            DGShadingCoeff(PM, myCons, myGT.ShadingCoef, 0.002f, 0.002f, 0.95f);
            DGShadingCoeff(PM, myCons, myGT.ShadingCoef, 0.0005f, 0.0005f, 0.95f);
            if (myGT.VisTrans != -1)
            {
                DGLightTrans(PM, myCons, myGT.VisTrans, 0.01f, 0.01f, 0.95f);
                DGLightTrans(PM, myCons, myGT.VisTrans, 0.001f, 0.001f, 0.95f);
            }
            if (myGT.IsExposed)
            {
                myCons.additionalHeatTransfer = PM.INP.AdditionalHeatTransfer;
            }

        }
        /// <summary>
        /// Fits the construction's conductance to Targ ± Tol by moving the outer emissivity of
        /// material 1 and the inner emissivity of material 3 together, within [0.01, 0.99]. The
        /// step shrinks by ItFactor after each move.
        /// </summary>
        public static void DGConductance(clsProjectManager PM, TBD.Construction myCons, float Targ, float Tol, float Change, float ItFactor)
        {
            int j;
            TBD.material TopSheet;
            TBD.material BottomSheet;
            j = 0;
            TopSheet = myCons.get_materials(1);
            BottomSheet = myCons.get_materials(3);
            // GetGlazingValues is called before conductance is read, and again after every
            // emissivity change.
            myCons.GetGlazingValues();
            // change by a fraction for a quicker search
            do
            {
                if (myCons.conductance > Targ + Tol)
                {
                    TopSheet.externalEmissivity = TopSheet.externalEmissivity - Change;
                    if (TopSheet.externalEmissivity < 0.01f)
                    {
                        TopSheet.externalEmissivity = 0.01f;
                    }
                    BottomSheet.internalEmissivity = BottomSheet.internalEmissivity - Change;
                    if (BottomSheet.internalEmissivity < 0.01f)
                    {
                        BottomSheet.internalEmissivity = 0.01f;
                    }
                    myCons.GetGlazingValues();
                }
                else if (myCons.conductance + Tol < Targ)
                {
                    TopSheet.externalEmissivity = TopSheet.externalEmissivity + Change;
                    if (TopSheet.externalEmissivity > 0.99f)
                    {
                        TopSheet.externalEmissivity = 0.99f;
                    }
                    BottomSheet.internalEmissivity = BottomSheet.internalEmissivity + Change;
                    if (BottomSheet.internalEmissivity > 0.99f)
                    {
                        BottomSheet.internalEmissivity = 0.99f;
                    }
                    myCons.GetGlazingValues();
                }
                else
                {
                    return;
                }
                // With Change 0.1 and ItFactor 0.95, the steps go 0.1, 0.095, 0.09025 and so on.
                // After more than 100 moves the search goes to ErrorAndExit.
                Change = Change * ItFactor;
                j += 1;
                if (j > 100)
                {
                    modMisc.ErrorAndExit(PM, Properties.Strings.FMT_FailedToSetUpPropertiesGlazed, myCons.name, "1101");
                }
            } while (true);
        }
        /// <summary>
        /// Fits the shading coefficient to Targ ± Tol by changing solar transmittance and
        /// reflectance equally on both panes, materials 1 and 3. Both panes keep identical values
        /// throughout.
        /// </summary>
        public static void DGShadingCoeff(clsProjectManager PM, TBD.Construction myCons, float Targ, float Tol, float Change, float ItFactor)
        {
            int j;
            TBD.material TopSheet;
            TBD.material BottomSheet;
            j = 0;
            TopSheet = myCons.get_materials(1);
            BottomSheet = myCons.get_materials(3);
            float currentTrans;
            float currentRefl;
            float myShadCoef;
            currentTrans = TopSheet.solarTransmittance;
            currentRefl = TopSheet.externalSolarReflectance;
            do
            {
                myShadCoef = GetShadingCoef(myCons);
                if (myShadCoef > Targ + Tol)
                {
                    currentTrans -= Change;
                    TopSheet.solarTransmittance = currentTrans;
                    BottomSheet.solarTransmittance = currentTrans;
                    // While the coefficient is too high, transmittance drops by one step and
                    // reflectance rises by 1.5 steps. If that would bring their sum to 0.999 or
                    // more, reflectance rises by one step only.
                    if (currentTrans + currentRefl + 1.5 * Change < 0.999)
                    {
                        currentRefl += 1.5f * Change;
                    }
                    else
                    {
                        currentRefl += Change;
                    }

                    TopSheet.externalSolarReflectance = currentRefl;
                    TopSheet.internalSolarReflectance = currentRefl;
                    BottomSheet.externalSolarReflectance = currentRefl;
                    BottomSheet.internalSolarReflectance = currentRefl;
                }
                else if (myShadCoef + Tol < Targ)
                {
                    currentTrans += Change;
                    TopSheet.solarTransmittance = currentTrans;
                    BottomSheet.solarTransmittance = currentTrans;
                    // While the coefficient is too low, transmittance rises. Reflectance falls
                    // only if the current value is larger than the step, which keeps it from going
                    // below zero.
                    if (TopSheet.internalSolarReflectance > Change)
                    {
                        currentRefl -= Change;
                        TopSheet.externalSolarReflectance = currentRefl;
                        TopSheet.internalSolarReflectance = currentRefl;
                        BottomSheet.externalSolarReflectance = currentRefl;
                        BottomSheet.internalSolarReflectance = currentRefl;
                    }

                }
                else
                {
                    return;
                }
                Change = Change * ItFactor;
                j += 1;
                if (j > 100)
                {
                    modMisc.ErrorAndExit(PM, Properties.Strings.FMT_FailedToSetUpPropertiesGlazed, myCons.name, "1102");
                }
            } while (true);
        }
        /// <summary>
        /// Fits light transmittance to Targ ± Tol on both panes. Transmittance is lowered while it
        /// exceeds the step, and otherwise reflectance is raised. When transmittance is raised,
        /// reflectance is lowered once their sum passes 1.
        /// </summary>
        public static void DGLightTrans(clsProjectManager PM, TBD.Construction myCons, float Targ, float Tol, float Change, float ItFactor)
        {
            int j;
            TBD.material TopSheet;
            TBD.material BottomSheet;
            j = 0;
            TopSheet = myCons.get_materials(1);
            BottomSheet = myCons.get_materials(3);
            float currentTrans;
            float currentRefl;
            float myTrans;
            currentTrans = TopSheet.lightTransmittance;
            currentRefl = TopSheet.externalLightReflectance;
            do
            {
                myTrans = GetLightTrans(myCons);
                if (myTrans > Targ + Tol)
                {
                    if (TopSheet.lightTransmittance > Change)
                    {
                        currentTrans -= Change;
                        TopSheet.lightTransmittance = currentTrans;
                        BottomSheet.lightTransmittance = currentTrans;
                    }
                    else
                    {
                        currentRefl += Change;
                        TopSheet.externalLightReflectance = currentRefl;
                        TopSheet.internalLightReflectance = currentRefl;
                        BottomSheet.externalLightReflectance = currentRefl;
                        BottomSheet.internalLightReflectance = currentRefl;
                    }
                }
                else if (myTrans + Tol < Targ)
                {
                    currentTrans += Change;
                    TopSheet.lightTransmittance = currentTrans;
                    BottomSheet.lightTransmittance = currentTrans;
                    if (currentRefl + currentTrans > 1)
                    {
                        currentRefl = currentRefl - Change;
                        TopSheet.internalLightReflectance = currentRefl;
                        TopSheet.externalLightReflectance = currentRefl;
                        BottomSheet.internalLightReflectance = currentRefl;
                        BottomSheet.externalLightReflectance = currentRefl;
                    }
                }
                else
                {
                    return;
                }
                Change = Change * ItFactor;
                j += 1;
                if (j > 100)
                {
                    modMisc.ErrorAndExit(PM, Properties.Strings.FMT_FailedToSetUpPropertiesGlazed, myCons.name, "1103");
                }
            } while (true);
        }
        /// <summary>
        /// Builds a one-pane glazing for high-conductance glass. The pane conductivity is
        /// conductance / 100 with a 10 mm width, so its resistance is 1 / conductance: 6.5 gives
        /// 0.065. The pane is then fitted to the shading coefficient.
        /// </summary>
        public static void CreateNewSG(clsProjectManager PM, clsINPGlassType myGT)
        {
            TBD.Construction myCons = PM.Bldg().AddConstruction(null);
            TBD.material tMat;
            myCons.name = myGT.Name;
            myCons.type = TBD.ConstructionTypes.ctGlazing;
            if (myGT.VisTrans == -1)
            {
                myCons.description = modMisc.FmtStr(Properties.Strings.FMT_ShadingCoeffCond, System.Convert.ToString(myGT.ShadingCoef), System.Convert.ToString(myGT.GlassConductance));
            }
            else
            {
                myCons.description = modMisc.FmtStr(Properties.Strings.FMT_ShadingCoeffCondVisTrans, System.Convert.ToString(myGT.ShadingCoef), System.Convert.ToString(myGT.GlassConductance), System.Convert.ToString(myGT.VisTrans));
            }
            if (!PM.DoTas3D)
            {
                int tBeIndex;
                bool didAssign = false;
                for (int i = 0; i < PM.INP.GlassBEs.Count; i++)
                {
                    clsINPGlassBE tGBE = PM.INP.GlassBEs[i];
                    if (tGBE.GTName == myGT.Name)
                    {
                        tBeIndex = TBDBEIndexFromName(PM, tGBE.Name);
                        PM.Bldg().GetBuildingElement(tBeIndex).AssignConstruction(myCons);
                        didAssign = true;
                    }
                }
                if (!didAssign)
                {
                    modMisc.ErrorAndExit(PM, Properties.Strings.STR_UnexpectedError, "1104");
                }
            }
            tMat = myCons.AddMaterial();
            tMat.conductivity = myGT.GlassConductance / 100;
            tMat.description = Properties.Strings.LBL_BasedOnPaneNo3;
            tMat.externalEmissivity = myGT.OutsideEmiss;
            tMat.internalEmissivity = 0.84f;
            tMat.externalSolarReflectance = 0.071f;
            tMat.internalSolarReflectance = 0.071f;
            if (myGT.VisTrans != -1)
            {
                // A given visible transmittance is used directly, with visible reflectance capped
                // at 0.08 and at 0.999 minus the transmittance.
                tMat.internalLightReflectance = Convert.ToSingle(Math.Min(0.08, 0.999 - myGT.VisTrans));
                tMat.externalLightReflectance = Convert.ToSingle(Math.Min(0.08, 0.999 - myGT.VisTrans));
                tMat.lightTransmittance = myGT.VisTrans;
            }
            else
            {
                tMat.internalLightReflectance = 0.08f;
                tMat.externalLightReflectance = 0.08f;
                tMat.lightTransmittance = 0.881f;
            }
            tMat.name = modMisc.FmtStr(Properties.Strings.FMT_InnerPane, myCons.name);
            tMat.solarTransmittance = 0.775f;
            tMat.type = 3;
            tMat.vapourDiffusionFactor = 99999f;
            tMat.width = 0.01f;
            // change the transmittance and reflectance by a fraction to get closer. Overshoot either way!
            SGShadingCoeff(PM, myCons, myGT.ShadingCoef, 0.01f, 0.02f, 0.99f);
            SGShadingCoeff(PM, myCons, myGT.ShadingCoef, 0.0005f, 0.001f, 0.95f);
            if (myGT.IsExposed)
            {
                myCons.additionalHeatTransfer = PM.INP.AdditionalHeatTransfer;
            }
        }
        /// <summary>
        /// Single-pane version of the shading coefficient search, working on material 1 only. The
        /// step rules are the same as for double glazing, except that the reflectance cap is
        /// checked against 1 instead of 0.999.
        /// </summary>
        public static void SGShadingCoeff(clsProjectManager PM, TBD.Construction myCons, float Targ, float Tol, float Change, float ItFactor)
        {
            int j;
            TBD.material TopSheet;
            j = 0;
            TopSheet = myCons.get_materials(1);
            float currentTrans;
            float currentRefl;
            float myShadCoef;

            currentTrans = TopSheet.solarTransmittance;
            currentRefl = TopSheet.externalSolarReflectance;
            do
            {
                myShadCoef = GetShadingCoef(myCons);
                if (myShadCoef > Targ + Tol)
                {
                    currentTrans = currentTrans - Change;
                    TopSheet.solarTransmittance = currentTrans;
                    if (currentTrans + currentRefl + 1.5 * Change < 1f)
                    {
                        currentRefl = currentRefl + 1.5f * Change;
                    }
                    else
                    {
                        currentRefl = currentRefl + Change;
                    }
                    TopSheet.externalSolarReflectance = currentRefl;
                    TopSheet.internalSolarReflectance = currentRefl;
                }
                else if (myShadCoef + Tol < Targ)
                {
                    currentTrans = currentTrans + Change;
                    TopSheet.solarTransmittance = currentTrans;
                    if (currentRefl > Change)
                    {
                        currentRefl = currentRefl - Change;
                        TopSheet.internalSolarReflectance = currentRefl;
                        TopSheet.externalSolarReflectance = currentRefl;
                    }
                }
                else
                {
                    return;
                }
                Change = Change * ItFactor;
                ++j;
                if (j > 100)
                {
                    modMisc.ErrorAndExit(PM, Properties.Strings.FMT_FailedToSetUpPropertiesGlazed, myCons.name, "1105");
                }
            } while (true);
        }
        /// <summary>
        /// Writes a gain rate into a TBD profile. A single nonzero rate is carried as factor with
        /// value 1, for example value 1 and factor 12, while zero is carried as value 0 with factor
        /// 1. A yearly profile takes the INP hourly values and uses the rate as factor.
        /// </summary>
        public static void SetGain(TBD.profile myProf, clsINPYearlyProfile myYP, float value)
        {
            if (myYP.SingleValue)
            {
                if (value == 0)
                {
                    myProf.value = 0;
                    myProf.factor = 1;
                }
                else
                {
                    myProf.value = 1;
                    myProf.factor = value;
                }
            }
            else
            {
                myProf.type = TBD.ProfileTypes.ptYearly;
                myProf.SetYearlyValues(myYP.YearlyValues);
                myProf.factor = value;
            }
        }
        /// <summary>
        /// Adds one TBD internal condition from an INP condition. It fills infiltration, lighting,
        /// occupancy and equipment gains, cooling and heating setpoints, and the person gain, then
        /// enables the condition on every calendar day type.
        /// </summary>
        public static void TBDICSetup(clsProjectManager PM, clsINPInternalCondition myICINP)
        {
            TBD.InternalCondition myIC;
            myIC = PM.Bldg().AddIC(null);
            TBD.InternalGain tInternalGain;
            TBD.Thermostat tempThermo;
            TBD.profile tempProf;
            float tempCons;
            clsINPYearlyProfile tempYP;
            tInternalGain = myIC.GetInternalGain();
            tempThermo = myIC.GetThermostat();
            tempProf = tInternalGain.GetProfile(Convert.ToInt32(TBD.Profiles.ptInfiltration));
            tempYP = myICINP.IGain().InfProfile();
            tempCons = myICINP.IGain().InfACH;
            SetGain(tempProf, tempYP, tempCons);
            tempProf = tInternalGain.GetProfile(Convert.ToInt32(TBD.Profiles.ptLighting));
            tempYP = myICINP.IGain().LightsProfile();
            tempCons = myICINP.IGain().LightsWPA;
            SetGain(tempProf, tempYP, tempCons);
            tempProf = tInternalGain.GetProfile(Convert.ToInt32(TBD.Profiles.ptOccSensible));
            tempYP = myICINP.IGain().OccProfile();
            tempCons = myICINP.IGain().OccSensWPA;
            SetGain(tempProf, tempYP, tempCons);
            // The occupancy profile drives both sensible and latent occupancy gains. Only their
            // rates differ.
            tempProf = tInternalGain.GetProfile(Convert.ToInt32(TBD.Profiles.ptOccLatent));
            tempYP = myICINP.IGain().OccProfile();
            tempCons = myICINP.IGain().OccLatWPA;
            SetGain(tempProf, tempYP, tempCons);
            tempProf = tInternalGain.GetProfile(Convert.ToInt32(TBD.Profiles.ptEquipmentSensible));
            tempYP = myICINP.IGain().EquipSensibleProfile();
            tempCons = myICINP.IGain().EqSensWPA;
            SetGain(tempProf, tempYP, tempCons);
            tempProf = tInternalGain.GetProfile(Convert.ToInt32(TBD.Profiles.ptEquipmentLatent));
            tempYP = myICINP.IGain().EquipLatentProfile();
            tempCons = myICINP.IGain().EqLatWPA;
            SetGain(tempProf, tempYP, tempCons);
            // Setpoints are constant or yearly like gains, but the setpoint itself goes into value
            // or the yearly values, with factor fixed at 1.
            tempProf = tempThermo.GetProfile(Convert.ToInt32(TBD.Profiles.ptCoolingSetpoint));
            tempYP = myICINP.CProf();
            if (tempYP.SingleValue)
            {
                tempProf.type = TBD.ProfileTypes.ptConstant;
                tempProf.value = tempYP.Value;
            }
            else
            {
                tempProf.type = TBD.ProfileTypes.ptYearly;
                tempProf.SetYearlyValues(tempYP.YearlyValues);
            }
            tempProf.factor = 1;
            tempProf = tempThermo.GetProfile(Convert.ToInt32(TBD.Profiles.ptHeatingSetpoint));
            tempYP = myICINP.HProf();
            if (tempYP.SingleValue)
            {
                tempProf.type = TBD.ProfileTypes.ptConstant;
                tempProf.value = tempYP.Value;
            }
            else
            {
                tempProf.type = TBD.ProfileTypes.ptYearly;
                tempProf.SetYearlyValues(tempYP.YearlyValues);
            }
            tempProf.factor = 1;
            myIC.name = myICINP.Name;
            // Fresh air, hot water and target illuminance are set to zero. The INP conditions
            // supply none of them.
            tInternalGain.freshAirRate = 0;
            tInternalGain.domesticHotWater = 0;
            tInternalGain.targetIlluminance = 0;
            tInternalGain.personGain = myICINP.IGain().MetabolicRate;
            {
                TBD.dayType tDayType;
                int a = 1;
                for (; PM.Bldg().GetCalendar().get_dayTypes(a) != null; a++)
                {
                    tDayType = PM.Bldg().GetCalendar().get_dayTypes(a);
                    myIC.SetDayType(tDayType, true);
                }
            }
        }
        /// <summary>
        /// Opens an existing TBD file, fills in missing frame constructions, and then attaches
        /// constructions to elements that lack one and internal conditions to zones, matching by
        /// name. It saves, closes and releases the COM file object at the end.
        /// </summary>
        public static void AssignTBDICsConstructions(clsProjectManager PM, string pathTBD)
        {
            PM.TBD.open(pathTBD);
            SupplyMissingFrames(PM);
            foreach (clsINPBuildingElement tempINP in PM.INP.BuildingElements)
            {
                if (!(string.IsNullOrEmpty(tempINP.Name)))
                {
                    // this gets called to save three-dimension files sometimes, then we
                    // get a crash trying to get the construction because the building doesn't exist
                    if (PM.TBD.Building == null) modMisc.DBGMSG("LOST CONTACT WITH THE TBD FILE!");
                    TBD.buildingElement tempTBD = null;
                    try
                    {
                        tempTBD = PM.TBD.Building.GetBuildingElementByName(tempINP.Name);
                    }
                    catch
                    {
                        continue;
                    }
                    // Only elements found without a construction are filled. Elements that already
                    // have one keep it.
                    if (null != tempTBD && null == tempTBD.GetConstruction())
                    {
                        TBD.Construction tempConstr = null;
                        int myGTIndex = modConstructions.GlassTypeIndexFromName(PM, tempINP.ConstructionName, false); // false means return -1 if not found
                        if (-1 != myGTIndex)
                        {
                            // For a glass type, the construction name is replaced by the type's
                            // corrected name, so placeholder glass is found under its placeholder
                            // construction name.
                            tempINP.ConstructionName = PM.INP.GlassTypes[myGTIndex].CorrectedNameForPlaceholder();
                        }
                        if (!(string.IsNullOrEmpty(tempINP.ConstructionName)))
                        {
                            try
                            {
                                tempConstr = PM.TBD.Building.GetConstructionByName(tempINP.ConstructionName);
                            }
                            catch
                            {
                                continue;
                            }
                            if (null != tempConstr)
                            {
                                tempTBD.AssignConstruction(tempConstr);
                                // The feature shade is fetched by index from PM.Bldg(), while the
                                // element comes from PM.TBD.Building.
                                if (tempINP.HasFeatureShade())
                                {
                                    tempTBD.AssignFeatureShade(PM.Bldg().GetFeatureShade(tempINP.FeatureShadeIndex));
                                }
                            }
                        }
                    }
                }
            }
            foreach (clsINPSpace tempINP in PM.INP.Spaces)
            {
                // Spaces with a negative ICIndex are skipped. For the others, failed zone or
                // condition lookups skip that space.
                if (tempINP.ICIndex >= 0)
                {
                    // this gets called to save three-dimension files sometimes, then we
                    // get a crash trying to get the construction because the building doesn't exist
                    if (PM.TBD.Building == null) modMisc.DBGMSG("LOST CONTACT WITH THE TBD FILE!");
                    TBD.zone tempZone = null;
                    try
                    {
                        tempZone = PM.TBD.Building.GetZoneByName(tempINP.Name);
                    }
                    catch
                    {
                        continue;
                    }
                    if (null != tempZone)
                    {
                        TBD.InternalCondition tempIC = null;
                        try
                        {
                            tempIC = PM.TBD.Building.GetIC(tempINP.ICIndex);
                        }
                        catch
                        {
                            continue;
                        }
                        if (null != tempIC)
                        {
                            tempZone.AssignIC(tempIC, true);
                        }
                    }
                }
            }
            PM.TBD.save();
            PM.TBD.close();
            // Releases the TBD COM object after close, so PM.TBD must not be used again once this
            // returns.
            EDSL.Controls.FileAccess.ClearCOMObject(PM.TBD);
        }

    }
}
