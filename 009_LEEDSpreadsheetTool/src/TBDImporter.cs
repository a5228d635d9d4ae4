/*
 * Opens a TBD building simulation document read-only through the TBD COM library and reads
 * building data out of it for the spreadsheet tool. The data read covers element constructions and
 * U-values, external surface and glazing areas grouped by compass direction, glazing properties,
 * zone names and floor areas, internal-condition schedules and thermostat setpoint ranges. The
 * expected call order is constructor, then TBDImport, then any of the readers, then close. Every
 * reader works from the buildingModel field that TBDImport sets. Model collections (zones,
 * surfaces, building elements, internal conditions, day types, materials) are walked by index
 * until the first null.
 */
using System;
using System.Collections.Generic;
using TBD;
using System.Windows.Forms;

namespace LEEDSpreadsheetTool
{
    class TBDImporter
    {
        /// <summary>
        /// Path handed to openReadOnly; set once by the constructor.
        /// </summary>
        private string filePath;
        /// <summary>
        /// COM document object; assigned in TBDImport and released by close.
        /// </summary>
        private TBDDocument tbdDoc;
        /// <summary>
        /// Root of every query; it stays unset until TBDImport succeeds, so readers must not be
        /// called before that.
        /// </summary>
        private Building buildingModel;
        /// <summary>
        /// Scratch fields used only by getBuildingElementConstructionsUValues; each call overwrites
        /// them element by element.
        /// </summary>
        private Construction constructions;
        private buildingElement buildingElement;
        private double uValues;

        /// <summary>
        /// Class constructor.
        /// </summary>
        /// <param name="fPath"> The file path of the target TTBD file. </param>
        public TBDImporter(string fPath){
            // Only stores the path; nothing is opened until TBDImport.
            filePath = fPath;
        }
        
        /// <summary>
        /// Builds  a model from the TBD file.
        /// </summary>
        /// <returns> True if import successful; false if an error has occured.</returns>
        public bool TBDImport(){
            // tbdDoc is assigned before the open attempt, so close() still has the document object
            // to release when opening fails.
            TBDDocument tempTBD = new TBDDocument();
            
            tbdDoc = tempTBD;

            // Any exception from opening or from reading the Building ends in false, leaving
            // buildingModel unset or from an earlier import.
            try{
                tbdDoc.openReadOnly(filePath);
                buildingModel = tbdDoc.Building;
                return true;
            }
            catch{
                return false;
            }
        }

        /// <summary>
        /// Returns the name of the weather file used for the simulation period
        /// </summary>
        public string getSimulationWeatherFileName()
        {
            // Gives the name of the building's weather year object.
            return buildingModel.GetWeatherYear().name;
        }

        /// <summary>
        /// Obtains all the building element's type, name, construction name, all values in the uvalues array, ffactor and conductance
        /// </summary>
        /// <returns> A list of building element construction</returns>
        public BuildingElementTypeConstruction[] getBuildingElementConstructionsUValues()
        {
            // Counting stops at the first null index at or above 1. For example, with elements at
            // 0 to 4 and index 5 null, beCount ends at 5, the array holds 5 slots and the loop
            // below reads indices 0 to 4.
            int beCount = 1; // value equals to the number of building elements there are.
            while (buildingModel.GetBuildingElement(beCount) != null)
            {
                beCount++;
            }
            
            BuildingElementTypeConstruction[] boundaryElementList = new BuildingElementTypeConstruction[beCount];
            for (int i = 0; i < beCount; i++)
            {
                buildingElement = buildingModel.GetBuildingElement(i);
                // Elements without a construction still get a slot, so the result has one entry
                // per counted element, in model order.
                if (buildingElement.GetConstruction() != null)
                {   
                    constructions = buildingElement.GetConstruction();   //obtaining the constructions of a building element.
                    // GetUValue returns an untyped object; it is viewed as an Array so individual
                    // entries can be read by index.
                    var uvalueArray = constructions.GetUValue() as Array;

                    //checks if the value is 0 - TBD has not been run.
                    uValues = (float)(uvalueArray.GetValue(1)); 
                    // Entry 1 is used first; only when it is exactly zero does the code fall back
                    // to entry 7.
                    if (uValues == 0)
                    {   
                        uValues = (float)(uvalueArray.GetValue(7));
                    }
                    
                    // The material summary from DetailsFromConstruction is passed as the last
                    // argument.
                    boundaryElementList[i] = new BuildingElementTypeConstruction(buildingElement.BEType, 
                                                                 buildingElement.name, 
                                                                 constructions.name, 
                                                                 uValues,
                                                                 constructions.FFactor,
                                                                 constructions.conductance,
                                                                 DetailsFromConstruction(constructions));
                }
                else
                {
                    // Elements with no construction are recorded with type 17, "Null" names and -1
                    // for the U-value, FFactor and conductance.
                    boundaryElementList[i] = new BuildingElementTypeConstruction(17,
                                                                buildingElement.name,
                                                                "Null",
                                                                -1,
                                                                -1,
                                                                -1,
                                                                "Null");
                }
            }

            return boundaryElementList;
        }

        /// <summary>
        /// Builds a comma-separated layer list. Material 1 is read unconditionally, then materials
        /// 2, 3 and so on are appended until the first null. Two layers 0.0125 and 0.1 wide named
        /// Plaster and Brick give "13mm Plaster, 100mm Brick".
        /// </summary>
        private string DetailsFromConstruction(Construction con)
        {
            string details = DetailsFromMaterial(con.get_materials(1));
            for(int i = 2; con.get_materials(i) != null; i++)
            {
                details = details + ", " + DetailsFromMaterial(con.get_materials(i));
            }
            return details;
        }

        private string DetailsFromMaterial(material mat)
        {
            // Width is multiplied by 1000 and rounded up, so 0.0125 becomes 13. Commas in the
            // material name become hyphens so they cannot be confused with the ", " separator
            // between layers.
            return Math.Ceiling((double)(mat.width*1000f)) + "mm " + mat.name.Replace(",","-");
        }

        /// <summary>
        /// Gets the external above grade areas
        /// </summary>
        /// <returns>A double array of each external area: North, East, South, West, horizontal</returns>
        public double[] getAboveGradeExternalSurfaceAreas()
        {
            //order of surfaces:
            //0 : north
            //1 : east
            //2 : south
            //3 : west
            //4 : horizontal
            double[] surfaceAreas = new double[5];

            // Zones are scanned by index; the index advances before the external test so skipped
            // zones do not stall the loop.
            int zoneIndex = 0;
            zone zone;
            // Zone and surface indices start at 0. The loop stops at the first null zone.
            while ((zone = buildingModel.GetZone(zoneIndex)) != null)
            {
                zoneIndex++;

                // Only zones with external == 0 are walked; surfaces of external zones never add
                // area directly.
                if (zone.external == 0)
                {
                    int surfaceIndex = 0;
                    zoneSurface surface;
                    while ((surface = zone.GetSurface(surfaceIndex)) != null)
                    {
                        surfaceIndex++;

                        // A surface counts when it is exposed or linked to a surface in an
                        // external zone.
                        bool surfaceExternal = surfaceExternalCheck(surface);
                        if (surfaceExternal)
                        {
                            double area = surface.area;
                            int orientationIndex = surfaceOrientation(surface);
                            // Areas are summed per direction bin, so several walls facing east add
                            // together in slot 1.
                            surfaceAreas[orientationIndex] += area;
                        }
                    }
                }
            }

            return surfaceAreas;
        }

        /// <summary>
        /// Gets the above grade exernal glazing areas
        /// </summary>
        /// <returns> A double array of the external glazing areas: North, East, South, West, horizontal</returns>
        public double[] getAboveGradeExternalGlazingAreas()
        {
            // Same bins and zone walk as getAboveGradeExternalSurfaceAreas, but a surface also has
            // to belong to a glazing element.
            double[] glazingAreas = new double[5];

            int zoneIndex = 0;
            zone zone;
            while ((zone = buildingModel.GetZone(zoneIndex)) != null)
            {
                zoneIndex++;

                if (zone.external == 0)
                {
                    int surfaceIndex = 0;
                    zoneSurface surface;
                    while ((surface = zone.GetSurface(surfaceIndex)) != null)
                    {
                        surfaceIndex++;

                        // Glazing is tested first for every surface; the external check only runs
                        // when this is true.
                        bool surfaceGlazing = BEisGlazing(surface.buildingElement, buildingModel);

                        if (surfaceGlazing && surfaceExternalCheck(surface))
                        {
                            double area = surface.area;
                            int orientationIndex = surfaceOrientation(surface);
                            glazingAreas[orientationIndex] += area;
                        }

                    }
                }
            }

            return glazingAreas;
        }

        /// <summary>
        /// An element counts as glazing when it is GLAZING or ROOFLIGHT. A FRAMEELEMENT whose name
        /// ends in "-frame" (any case) also counts when its matching "-pane" element is GLAZING or
        /// ROOFLIGHT.
        /// </summary>
        private bool BEisGlazing(buildingElement be, Building buil)
        {
            if (be.BEType == (int)TBD.BuildingElementType.GLAZING)    //bFENESTRATION
                return true;
            if (be.BEType == (int)TBD.BuildingElementType.ROOFLIGHT)    //bSKYLIGHT
                return true;
            if (be.BEType == (int)TBD.BuildingElementType.FRAMEELEMENT && be.name.ToLowerInvariant().EndsWith("-frame"))   //bFILING
            {
                //getBE looking for pane
                string frame_be_name = be.name;
                // The last 6 characters, the length of "-frame", are dropped and "-pane" appended.
                // "W1-Frame" becomes "W1-pane", which getBEbyName matches ignoring case.
                string win_be_name = frame_be_name.Substring(0,frame_be_name.Length - 6) + "-pane";
                buildingElement win_be = getBEbyName(buil, win_be_name);

                // A frame with no matching pane element is not glazing.
                if (win_be == null)
                {
                    return false;
                }
                else
                {
                    if (win_be.BEType == (int)TBD.BuildingElementType.GLAZING)    //bFENESTRATION
                        return true;
                    if (win_be.BEType == (int)TBD.BuildingElementType.ROOFLIGHT)    //bSKYLIGHT
                        return true;
                }
            }

            return false;
        }

        private buildingElement getBEbyName(Building buil, string nom)
        {

            // Each loop step calls GetBuildingElement again rather than caching the element.
            int beCount = 0;
            // This scan starts at index 0, as the value readers do. The first match by
            // name, ignoring case, is returned. Null means there is no match.
            while (buil.GetBuildingElement(beCount) != null)
            {
                if (buil.GetBuildingElement(beCount).name.ToLowerInvariant() == nom.ToLowerInvariant())
                {
                    return buil.GetBuildingElement(beCount);
                }
                beCount++;
            }

            return null;
        }

        /// <summary>
        /// Method to determine if a surface is external.
        /// </summary>
        /// <param name="surface"> A zoneSurface object. </param>
        /// <returns> Returns true or false depending on the surface bing external or not. </returns>
        private bool surfaceExternalCheck(zoneSurface surface)
        {
            // A surface with no linked surface is external only if it is exposed.
            zoneSurface linkedSurface = surface.linkSurface;

            // Exposed surfaces are external whatever they link to.
            if (surface.type == SurfaceType.tbdExposed)
            {
                return true;
            }
            else if (linkedSurface == null)
            {
                return false;
            }
            else
            {
                // Otherwise the surface is external only when the zone on the other side has
                // external equal to 1.
                if (linkedSurface.zone.external == 1)
                    return true;
                else
                    return false;
            }
        }

        /// <summary>
        /// Converts the orientation of a surface to an index.
        /// </summary>
        /// <param name="zoneSurface"> A zone surface object </param>
        /// <returns> Returns an int from 0 to 4 - 0 is for north, 1 is east, etc. </returns>
        private int surfaceOrientation(zoneSurface zoneSurface)
        {
            // Only surfaces with inclination strictly between 60 and 120 are treated as walls and
            // binned by orientation; anything else goes to 4. With inclination 90, orientation 100
            // gives 1 (east) and 300 gives 3 (west). Orientation 320 and orientation 45 both give
            // 0 (north). An inclination of exactly 60 or 120 gives 4.
            if (zoneSurface.inclination > 60 && zoneSurface.inclination < 120)
            {
                if (zoneSurface.orientation <= 45 || zoneSurface.orientation > 315)
                {
                    return 0;//north
                }
                else if (zoneSurface.orientation > 45 && zoneSurface.orientation <= 135)
                {
                    return 1;//East
                }
                else if (zoneSurface.orientation > 135 && zoneSurface.orientation <= 225)
                {
                    return 2; //South
                }
                else if (zoneSurface.orientation > 225 && zoneSurface.orientation <= 315)
                {
                    return 3; //West
                }
            }
            // Also reached by a wall whose orientation fits none of the ranges above.
            return 4; //Horizontal
        }


        /// <summary>
        /// Obtains the U-Value (W/m2K), FF Ratio and Visible Transmittance for the vertical glazing elements in the building.
        /// </summary>
        /// <returns> Returns a list of glazing stats. </returns>
        public GlazingStats[] getVerticalGlazingValues()
        {
            // Holds one entry per GLAZING element, in model order, including elements without a
            // construction.
            var glazingList = new List<GlazingStats>();

            int beCount = 0;
            buildingElement beItem;
            while ((beItem = buildingModel.GetBuildingElement(beCount)) != null)
            {
                if (beItem.BEType == (int)TBD.BuildingElementType.GLAZING) //12 = vertical glazing distinguisher.
                {
                    if (beItem.GetConstruction() != null)
                    {
                        Construction constru = beItem.GetConstruction();
                        // The display name puts the construction name on a second line after the
                        // element name.
                        string name = beItem.name + "\nConstruction:" + constru.name;
                        float uvalue = 0;
                        try
                        {
                            // The argument here is 90; the rooflight reader passes 0. If the call
                            // throws, the U-value is reported as 0.
                            uvalue = constru.GetUValueISO(90);
                        }
                        catch
                        {
                            //All set at 0 by default.
                        }
                        var glazingValues = constru.GetGlazingValues() as Array;
                        // Entry 6 of the glazing values array is reported as the FF ratio.
                        float FFRatio = (float)(glazingValues.GetValue(6));


                        float visTrans = constru.lightTransmittance;

                        var tempGlazing = new GlazingStats(beItem.BEType,
                                                     name,
                                                     uvalue,
                                                     FFRatio,
                                                     visTrans);
                        glazingList.Add(tempGlazing);

                    }
                    else
                    {
                        // Elements without a construction are kept as an "Invalid" entry with zero
                        // values, so the list still has one entry per glazing element.
                        var tempGlazing = new GlazingStats(beItem.BEType, "Invalid", 0, 0, 0);
                        glazingList.Add(tempGlazing);
                    }

                }
                // The index advances for every element, not only matching ones, so the scan
                // reaches the first null index.
                beCount++;
            }


            return glazingList.ToArray();
        }

        /// <summary>
        /// Obtains the U-Value (W/m2K), FF Ratio and Visible Transmittance for the horizontal glazing elements in the building.
        /// </summary>
        /// <returns> Returns a a list of glazing stats </returns>
        public GlazingStats[] getHorizontalGlazingValues()
        {
            // Same pattern as getVerticalGlazingValues but for ROOFLIGHT elements.
            var glazingList = new List<GlazingStats>();

            int beCount = 0;
            buildingElement beItem;
            while ((beItem = buildingModel.GetBuildingElement(beCount)) != null)
            {
                if (beItem.BEType == (int)TBD.BuildingElementType.ROOFLIGHT) //13 = horizontal glazing distinguisher.
                {
                    if (beItem.GetConstruction() != null)
                    {
                        Construction constru = beItem.GetConstruction();
                        string name = beItem.name + "\nConstruction:" + constru.name;
                        float uvalue = 0;
                        try
                        {
                            // Passes 0 instead of 90; a throwing call leaves the U-value at 0.
                            uvalue = constru.GetUValueISO(0);
                        }
                        catch
                        {
                            //All set 0 by default.
                        }
                        var glazingValues = constru.GetGlazingValues() as Array;
                        float FFRatio = (float)(glazingValues.GetValue(6));

                        float visTrans = constru.lightTransmittance;

                        var tempGlazing = new GlazingStats(beItem.BEType, name, uvalue, FFRatio, visTrans);
                        glazingList.Add(tempGlazing);

                    }
                    else
                    {
                        // A rooflight without a construction becomes an "Invalid" entry with zero
                        // values.
                        var tempGlazing = new GlazingStats(beItem.BEType, "Invalid", 0, 0, 0);
                        glazingList.Add(tempGlazing);
                    }
                }
                beCount++;
            }


            return glazingList.ToArray();
        }

        /// <summary>
        /// Returns all zone names and their GUIDs
        /// </summary>
        /// <returns> A string, string dictionary </returns>
        public Dictionary<string, string> getZoneNames()
        {
            // Maps zone GUID to zone name for every zone, external ones included.
            int zoneIndex = 0;
            Dictionary<string, string> zoneList = new Dictionary<string, string>();
            zone tempZone;

            while ((tempZone = buildingModel.GetZone(zoneIndex)) != null)
            {
                // Dictionary.Add throws ArgumentException if two zones share a GUID.
                zoneList.Add(tempZone.GUID, tempZone.name);
                zoneIndex++;
            }

            return zoneList;
        }

        /// <summary>
        /// Returns all zones with their floor areas
        /// </summary>
        /// <returns> GUID, FA </returns>
        public Dictionary<string, double> getZoneAreas()
        {
            // Maps zone GUID to floorArea for every zone, with no internal/external filter.
            int zoneIndex = 0;
            Dictionary<string, double> zoneDict = new Dictionary<string, double>();
            zone tempZone;

            while ((tempZone = buildingModel.GetZone(zoneIndex)) != null)
            {
                zoneDict.Add(tempZone.GUID, tempZone.floorArea);
                zoneIndex++;
            }

            return zoneDict;
        }

        /// <summary>
        /// Gives the ability to return a list of all the internal zones in a given list of zones. 
        /// </summary>
        /// <param name="zoneList"> A list of strings of zone GUIDs</param>
        /// <returns> Returns a list of internal zone GUIDs, none external. </returns>
        public List<string> getInternalZoneList(List<string> zoneList)
        {
            // Output follows model zone order, not the order of zoneList. Each internal zone
            // appears at most once even if its GUID is repeated in the input. GUIDs in zoneList
            // that match no zone are dropped.
            var returnZoneList = new List<string>();

            int zoneIndex = 0;
            zone tempZone;

            while ((tempZone = buildingModel.GetZone(zoneIndex)) != null)
            {
                if (tempZone.external == 0 && zoneList.Contains(tempZone.GUID))
                {
                    returnZoneList.Add(tempZone.GUID);
                }
                zoneIndex++;
            }

            return returnZoneList;
        }


        /// <summary>
        /// Groups internal zones by schedule. It finds the day types used in the calendar, then
        /// keeps each zone's internal conditions that apply to at least one of them. It builds an
        /// EflhSchedule from those, and adds the zone to existing schedules that compare equal, or
        /// appends a new one. Returns null after showing a message if a zone's conditions all miss
        /// the calendar's day types.
        /// </summary>
        public List<EflhSchedule> getSchedules()
        {
            var returnSchedules = new List<EflhSchedule>();

            List<TBD.dayType> dayTypeList = new List<dayType>();
            TBD.Calendar buildingCalendar = buildingModel.GetCalendar();

            // Days 1 to 365 are read from the calendar; each day type is kept once, in the order
            // first seen.
            for (int i = 1; i < 366; i++)
            {
                TBD.dayType tempDayType = buildingCalendar.get_days(i).dayType;
                if (!dayTypeList.Contains(tempDayType))
                    dayTypeList.Add(tempDayType);
            }
            
            int zoneIndex = 0;
            zone tempZone;
            while ((tempZone = buildingModel.GetZone(zoneIndex)) != null)
            {
                if (tempZone.external == 0)
                {
                    List<InternalCondition> tempCondList = new List<InternalCondition>();

                    int CondCount = 0;
                    InternalCondition tempCond;
                    while ((tempCond = tempZone.GetIC(CondCount)) != null)
                    {
                        // A condition already kept for this zone is not checked again.
                        if (!tempCondList.Contains(tempCond))
                        {
                            // The condition is kept as soon as any of its day types is in the
                            // calendar list; the rest are not checked.
                            for (int dayTypeIndex = 0; tempCond.GetDayType(dayTypeIndex) != null; dayTypeIndex++)
                            {
                                //If there is a match, add and break
                                if (dayTypeList.Contains(tempCond.GetDayType(dayTypeIndex)))
                                {
                                    tempCondList.Add(tempCond);
                                    break;
                                }
                            }
                        }
                        CondCount++;
                    }

                    // CondCount is the number of conditions scanned, so zones with no conditions
                    // at all are skipped silently.
                    if (CondCount > 0) //if there are any conditions
                    {
                        if (tempCondList.Count == 0)
                        {
                            MessageBox.Show("Zone " + tempZone.name + " has internal conditions which are not applied to any day type.");
                            // One bad zone abandons the whole result: the caller gets null, not a
                            // partial list.
                            return null;
                        }


                        EflhSchedule newSchedule = new EflhSchedule(tempCondList, tempZone);

                        // The count is taken before the loop so the comparison only runs over
                        // schedules that existed before this zone.
                        int outIndex = returnSchedules.Count;
                        bool add = false;
                        for (int i = 0; i < outIndex; i++)
                        {
                            if (newSchedule.compareTo(returnSchedules[i]))
                            {
                                add = true;
                                // A zone joins every earlier schedule that compares equal, so it
                                // can end up in more than one.
                                returnSchedules[i].Add(tempZone);
                            }
                        }
                        // Only when no earlier schedule matched does the zone start a new
                        // schedule.
                        if (!add)
                            returnSchedules.Add(newSchedule);
                    }
                }
                zoneIndex++;
            }

            return returnSchedules;
        }

        /// <summary>
        /// Returns the distinct day types of calendar days 1 to 365, in first-seen order; it
        /// repeats the collection step in getSchedules.
        /// </summary>
        private List<dayType> SimPeriodDayTypes()
        {
            List<TBD.dayType> dayTypeList = new List<dayType>();
            TBD.Calendar buildingCalendar = buildingModel.GetCalendar();

            for (int i = 1; i < 366; i++)
            {
                TBD.dayType tempDayType = buildingCalendar.get_days(i).dayType;
                if (!dayTypeList.Contains(tempDayType))
                    dayTypeList.Add(tempDayType);
            }

            return dayTypeList;
        }

        /// <summary>
        /// For each internal zone, combines the thermostat profiles of the conditions that apply to
        /// a calendar day type into one Thermostats value keyed by zone GUID.
        /// </summary>
        public Dictionary<string,Thermostats> getThermostatSetpoints()
        {
            //GUID , Thermostats
            Dictionary<string, Thermostats> returnVals = new Dictionary<string, Thermostats>();

            int zoneIndex = 0;
            zone tempZone;

            List<dayType> dayTypeList = SimPeriodDayTypes();

            while ((tempZone = buildingModel.GetZone(zoneIndex)) != null)
            {
                if (tempZone.external == 0)
                {
                    int condIndex = 0;
                    InternalCondition tempCondition = null;
                    // Start values are set so the first real reading replaces them: heatSchedMin
                    // tracks the lowest heating value and heatSchedMax the highest cooling value.
                    double heatSchedMin = 150;
                    double heatSchedMax = -50;
                    double heatSBMax = 150;
                    double heatSBMin = -50;

                    // With conditions present, the setback trackers start at -50 and 150 so the
                    // first reading replaces them. A zone with no conditions keeps 150 and -50. A
                    // zone whose conditions all fall outside the calendar's day types returns 150,
                    // -50, -50, 150.
                    if (tempZone.GetIC(0) != null)
                    {
                        //there are schedules
                        heatSBMax = -50;
                        heatSBMin = 150;
                    }


                    while ((tempCondition = tempZone.GetIC(condIndex)) != null)
                    {
                        int dayTypeIndex = 0;
                        dayType tempDayType;
                        bool found = false;
                        while ((tempDayType = tempCondition.GetDayType(dayTypeIndex)) != null)
                        {
                            if (dayTypeList.Contains(tempDayType))
                            {
                                found = true;
                                break;
                            }
                            dayTypeIndex++;
                        }

                        // The index must advance before continue; otherwise the same condition
                        // would be fetched again and the loop would not end.
                        if (!found)
                        {
                            //skip not in the simulation period
                            condIndex++;
                            continue;
                        }

                        var thermostat = tempCondition.GetThermostat();
                        // Profile 1 supplies the heating values and profile 2 the cooling values.
                        var heatProfile = thermostat.GetProfile(1);
                        var coolProfile = thermostat.GetProfile(2);
                        double heatingThermostatVal = heatProfile.GetExtremeValue(false);
                        double coolingThermostatVal = coolProfile.GetExtremeValue(true);

                        double heatingSetbackVal = heatProfile.setbackValue;
                        double coolingSetbackVal = coolProfile.setbackValue;

                        // A profile with no schedule takes its setback from GetExtremeValue with
                        // the opposite flag to the one used for its setpoint, instead of
                        // setbackValue.
                        if (heatProfile.schedule == null)
                        {
                            heatingSetbackVal = heatProfile.GetExtremeValue(true);
                        }

                        if (coolProfile.schedule == null)
                        {
                            coolingSetbackVal = coolProfile.GetExtremeValue(false);
                        }

                        // Two conditions with heating setpoints 20 and 21 leave heatSchedMin at
                        // 20; cooling setpoints 24 and 26 leave heatSchedMax at 26.
                        if (heatingThermostatVal < heatSchedMin)
                        {
                            heatSchedMin = heatingThermostatVal;
                        }

                        if (coolingThermostatVal > heatSchedMax)
                        {
                            heatSchedMax = coolingThermostatVal;
                        }

                        // heatSBMax keeps the highest heating setback and heatSBMin the lowest
                        // cooling setback across the zone's conditions.
                        if (heatingSetbackVal > heatSBMax)
                        {
                            heatSBMax = heatingSetbackVal;
                        }

                        if (coolingSetbackVal < heatSBMin)
                        {
                            heatSBMin = coolingSetbackVal;
                        }

                        condIndex++;
                    }

                    // Arguments go in the order heating minimum, cooling maximum, heating setback
                    // maximum, cooling setback minimum. A repeated GUID makes Add throw.
                    returnVals.Add(tempZone.GUID, new Thermostats(heatSchedMin, heatSchedMax, heatSBMax, heatSBMin));
                }
                zoneIndex++;
            }

            return returnVals;
        }

        /// <summary>
        /// Closes the TBD document. Useful if the document needs to be edited after import.
        /// </summary>
        public void close()
        {
            // Releases the COM document through the EDSL helper; buildingModel is not cleared
            // here.
            EDSL.Controls.FileAccess.ClearCOMObject(tbdDoc);
        }
    }
}
