/*
 * Imports one project into a copy of a version-specific Excel template. fullImport copies the
 * template, opens it through Excel interop, reads the NPO, TBD, TSD and TPD files in a fixed
 * order, and turns their values into SpreadsheetEntry objects collected in public per-sheet lists.
 * Later steps read fields that earlier steps set: zone lists load before general information,
 * schedules, lighting and equipment, and schedules load before lighting is grouped. Row positions
 * come from marker letters found in column A of named sheets plus per-category counters kept in
 * fields. Misc holds the shared static path, Excel application and workbook.
 */
using NPOData;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;

namespace LEEDSpreadsheetTool
{
    public class TasImportController
    {
        //NPO PATH
        private string npoPath;
        /// <summary>
        /// Maps file keys such as "Proposed.tbd" or "Baseline90.tpd" to full paths, as returned by
        /// the NPO importer. verifyFilePaths and fullImport index it directly, so any key absent at
        /// that point throws KeyNotFoundException.
        /// </summary>
        public Dictionary<string, string> npoFilePaths;

        //imports
        private ErrHandler errorHandler;
        /// <summary>
        /// Zero selects SI units (see SIunits) and any other value is treated as non-SI by this
        /// class. The same value is also passed to each TPDImporter.
        /// </summary>
        public int unitType;
        /// <summary>
        /// Only the value 1 selects the v4 template, v4 space types and v4 lighting strings (see
        /// isV4). Every other value takes the 2009 path.
        /// </summary>
        private int leedVersion;

        /// <summary>
        /// GUIDs of internal zones, built by the TBD importer from the TSD zone GUID list.
        /// Schedules, lighting and equipment iterate this list, and every dictionary they index
        /// must hold each of its GUIDs.
        /// </summary>
        public List<string> internalZoneList;
        /// <summary>
        /// Zone floor areas keyed by zone GUID, read from the proposed TBD file. They are summed
        /// per space type in getGeneralInformation and per lighting group in
        /// addProposedLightingAndEquipment.
        /// </summary>
        public Dictionary<string, double> zoneAreas;
        /// <summary>
        /// Zone display names keyed by GUID. Its key set drives the space-type totals and decides,
        /// in getSchedules, whether an unmatched schedule zone is reported as missing TSD data or
        /// as an unexpected error.
        /// </summary>
        public Dictionary<string, string> zoneNames;

        /// <summary>
        /// Schedules from the proposed TBD file. Each schedule lists its zone GUIDs and receives
        /// per-zone data in getSchedules. Lighting grouping matches zones by the schedule object
        /// they share, so this list must be filled before calcLighting.
        /// </summary>
        public List<EflhSchedule> schedules;

        /// <summary>
        /// Lighting space type per zone GUID from the NPO file, set in getLighting. Both
        /// calcLighting and getEquipment read it, so getLighting has to run before getEquipment.
        /// </summary>
        private Dictionary<string, SpaceTypeWrapper> spaceLightingType;
        /// <summary>
        /// Building lighting type from the NPO file. Its ToString text is written as the building
        /// type on both the Lighting and Process Loads sheets.
        /// </summary>
        public LightingBuildingType buildingLightingType;
        public LightingMethod lightingCalculationmethod;
        /// <summary>
        /// Peak lighting gain per zone GUID from the TSD file. It is later summed per lighting
        /// group and divided by the group's area to give a power density.
        /// </summary>
        private Dictionary<string, double> peakZoneLighting;

        //for full import
        public int BLSystemTypesCount;
        /// <summary>
        /// Set from the proposed TBD file in getGeneralInformation.
        /// </summary>
        public string weatherFileName;
        /// <summary>
        /// Area totals by space type, reset to zero on every getGeneralInformation call. Ventilated
        /// area is counted in GetConditionedArea, not in an area of its own.
        /// </summary>
        private double conditionedArea;
        private double semiheatedArea;
        private double unconditionedArea;
        private double ventilatedArea;

        /// <summary>
        /// Zone counts by space type, reset together with the areas. Ventilated zones count toward
        /// the semi-heated thermal blocks. The semi-heated and unconditioned counts decide the note
        /// written by addBaselineConstructions.
        /// </summary>
        private int conditionedZones;
        private int semiheatedZones;
        private int unconditionedZones;
        private int ventilatedZones;

        /// <summary>
        /// Copied from the NPO importer once the file paths have passed both checks.
        /// </summary>
        public ClimateZone ClimateZone;
        
        /// <summary>
        /// Zone count per schedule, in schedule order, filled by addSchedules. Here only its length
        /// is used, to bound the row loop.
        /// </summary>
        public int[] scheduleCount;

        /// <summary>
        /// Per-category counters for proposed opaque constructions. Each add method increments its
        /// counter before use, so the first construction lands one row below the category's marker
        /// row. The counters are never reset in this class, so they keep growing across calls on
        /// one instance.
        /// </summary>
        public int proposedRoofConstructionCount;
        public int proposedExternalWallConstructionCount;
        public int proposedBelowGradeConstructionCount;
        public int proposedExposedFloorConstructionCount;
        public int proposedSlabOnGradeConstructionCount;
        public int proposedOpaqueDoorsConstructionCount;

        /// <summary>
        /// Baseline counterparts of the proposed counters. They use the same marker rows, but their
        /// entries go to columns 6 and 7 instead of 8 and 9.
        /// </summary>
        public int baselineRoofConstructionCount;
        public int baselineExternalWallConstructionCount; 
        public int baselineBelowGradeConstructionCount;
        public int baselineExposedFloorConstructionCount;
        public int baselineSlabOnGradeConstructionCount;
        public int baselineOpaqueDoorsConstructionCount;

        /// <summary>
        /// Counters for glazing rows. Vertical rows start at fixed row 46, which is 45 plus the
        /// first count of 1. Horizontal rows start one below the "B" marker of the Shading and
        /// Fenestration sheet.
        /// </summary>
        public int proposedVerticalGlazingStatisticsCount;
        public int baselineVerticalGlazingStatisticsCount;
        public int proposedHorizontalGlazingStatisticsCount;
        public int baselineHorizontalGlazingStatisticsCount;

        /// <summary>
        /// Proposed lighting and equipment counters rise together, one per merged zone group, in
        /// addProposedLightingAndEquipment. proposedHotWaterSystems counts system pairs in
        /// addServiceWaterHeating.
        /// </summary>
        public int proposedLightingCount;
        public int proposedEquipmentCount;
        public int proposedHotWaterSystems;

        /// <summary>
        /// Per-zone lighting and equipment records built in internalZoneList order.
        /// addProposedLightingAndEquipment pairs them by index, so both lists must stay the same
        /// length and order. calcLighting replaces the lighting list, while getEquipment appends to
        /// the equipment list.
        /// </summary>
        private List<SpaceBySpaceLighting> spaceBySpaceZoneLighting = new List<SpaceBySpaceLighting>();
        private List<ProcessLoads> spaceBySpaceZoneEquipment = new List<ProcessLoads>();

        /// <summary>
        /// Result sets for the proposed model and the four baseline orientations. They are assigned
        /// near the end of fullImport and stay available on the instance afterwards.
        /// </summary>
        public TPD.WrResultSet wrsProposed;
        public TPD.WrResultSet wrsBaseline0;
        public TPD.WrResultSet wrsBaseline90;
        public TPD.WrResultSet wrsBaseline180;
        public TPD.WrResultSet wrsBaseline270;

        /// <summary>
        /// Pending spreadsheet entries grouped by target sheet. This class only appends to them and
        /// never writes workbook cells itself.
        /// </summary>
        public List<SpreadsheetEntry> entGEIN = new List<SpreadsheetEntry>();
        public List<SpreadsheetEntry> entSC = new List<SpreadsheetEntry>();
        public List<SpreadsheetEntry> entPROPAS = new List<SpreadsheetEntry>();
        public List<SpreadsheetEntry> entBLOPAS = new List<SpreadsheetEntry>();
        public List<SpreadsheetEntry> entPRFE = new List<SpreadsheetEntry>();
        public List<SpreadsheetEntry> entBLFE = new List<SpreadsheetEntry>();
        public List<SpreadsheetEntry> entPRLO = new List<SpreadsheetEntry>();
        public List<SpreadsheetEntry> entLI = new List<SpreadsheetEntry>();
        public List<SpreadsheetEntry> entPRSEWAHE = new List<SpreadsheetEntry>();
        public List<SpreadsheetEntry> entBLGEHVAC = new List<SpreadsheetEntry>();
        public List<SpreadsheetEntry> entBLASHVAC = new List<SpreadsheetEntry>();
        public List<SpreadsheetEntry> entBLWSHVAC = new List<SpreadsheetEntry>();
        public List<SpreadsheetEntry> entPEOU = new List<SpreadsheetEntry>();

        public bool includeAssumptions = true;

        /// <summary>
        /// Importers opened during fullImport, in opening order. closeFiles calls close() on each
        /// through dynamic binding, so every object added must expose a close method.
        /// </summary>
        private List<object> filestoclose = new List<object>();

        /// <summary>
        /// Stores the project path, the unit and version flags and a new error handler.
        /// Misc.destinationPath is a static value shared by every instance, so setting it here
        /// affects them all. No file is touched until fullImport runs.
        /// </summary>
        public TasImportController(string npoPath, int unitType, int leedVersion, string destPath)
        {
            this.npoPath = npoPath;
            Misc.destinationPath = destPath;
            this.errorHandler = new ErrHandler();
            this.unitType = unitType;
            this.leedVersion = leedVersion;
        }

        /// <summary>
        /// Reads the static workbook. It is set only when fullImport opens the copied template, so
        /// every add method that calls locateLetter needs that step first.
        /// </summary>
        private Microsoft.Office.Interop.Excel.Workbook workbook()
        {
            return Misc.TheBook;
        }

        /// <summary>
        /// Unit type 0 means SI. The result is passed to the slab-on-grade F-factor strings.
        /// </summary>
        public bool SIunits()
        {
            return unitType == 0;
        }

        /// <summary>
        /// Template workbook path from application settings: the v4 path when leedVersion is 1,
        /// otherwise the 2009 path.
        /// </summary>
        private string originalPath()
        {
            if (isV4()) return Properties.Settings.Default.v4path;
            return Properties.Settings.Default.v2009path;
        }

        /// <summary>
        /// Runs the whole import and reports progress at 5, 15, 50, 75 and 100 percent. It returns
        /// false as soon as any importer, path check, baseline HVAC read or schedule load fails. An
        /// early false return skips CloseAll and leaves the opened importers in filestoclose for a
        /// caller to close. The order is required: zone lists before general information and
        /// schedules, getLighting before getEquipment, and schedules before calcLighting.
        /// </summary>
        public bool fullImport(ImportUserControl iuc)
        {
            // File.Copy without an overwrite flag throws when the destination exists, so any
            // earlier output is deleted first.
            if (File.Exists(Misc.destinationPath)) File.Delete(Misc.destinationPath);
            File.Copy(originalPath(), Misc.destinationPath);

            // Starts a new Excel instance and opens the copy with link updating turned off. Both
            // are stored in Misc so that workbook() and locateLetter can reach them.
            Misc.ExcelApp = new Microsoft.Office.Interop.Excel.Application();
            Misc.TheBook = Misc.ExcelApp.Workbooks.Open(Misc.destinationPath, false);

            iuc.UpdateProgress(5, "Progress: Importing NPO Data");
            //open file
            NPOImporter npoIm = new NPOImporter(npoPath);
            // Each importer is registered right after it is created and before its own import
            // runs, so CloseAll reaches it whether or not that import succeeded.
            filestoclose.Add(npoIm);

            if (!npoIm.NPOImport())
            {
                return false;
            }

            // Paths are first taken from the NPO data and checked by the error handler, then each
            // required file is checked on disk. Both checks must pass before any TBD file is
            // opened.
            if (!getFilePaths(npoIm)) return false;
            if (!verifyFilePaths()) return false;

            this.ClimateZone = npoIm.ClimateZone;

            iuc.UpdateProgress(15, "Progress: Importing TBD Data");
            //open tbd
            TBDImporter proposedTBD = new TBDImporter(npoFilePaths["Proposed.tbd"]);
            filestoclose.Add(proposedTBD);

            if (!proposedTBD.TBDImport()) return false;

            TBDImporter baseline0TBD = new TBDImporter(npoFilePaths["Baseline0.tbd"]);
            filestoclose.Add(baseline0TBD);

            if (!baseline0TBD.TBDImport()) return false;

            // Needs both TBD files open but none of the zone lists, so it can run before the TSD
            // file is read.
            getShadingAndFenestration(proposedTBD, baseline0TBD);

            iuc.UpdateProgress(50, "Progress: Importing TSD Data");
            //open tsd
            TSDImporter proposedTSD = new TSDImporter(npoFilePaths["Proposed.tsd"]);
            filestoclose.Add(proposedTSD);

            if (!proposedTSD.TSDImport()) return false;

            // Must run before the four calls below. General information iterates zoneNames, and
            // lighting and equipment iterate internalZoneList.
            getZoneLists(proposedTBD, proposedTSD);
            getGeneralInformation(proposedTBD, npoIm);
            getOpaqueAssemblies(proposedTBD, baseline0TBD);
            // Sets spaceLightingType, which getEquipment reads on the next line.
            getLighting(npoIm, proposedTSD);
            getEquipment(proposedTSD);

            iuc.UpdateProgress(75, "Progress: Importing TPD Data");
            //open tpd
            TPDImporter proposedTPD = new TPDImporter(npoFilePaths["Proposed.tpd"],unitType,this);
            filestoclose.Add(proposedTPD);

            if (!proposedTPD.TPDImport()) return false;
            // getDHWcircuit is called on both TPD importers, each time after a successful
            // TPDImport.
            proposedTPD.getDHWcircuit();

            TPDImporter baseline0TPD = new TPDImporter(npoFilePaths["Baseline0.tpd"],unitType,this);
            filestoclose.Add(baseline0TPD);

            if (!baseline0TPD.TPDImport()) return false;
            baseline0TPD.getDHWcircuit();

            // A false return from the baseline HVAC read ends the import. AddBaselineGeneralHVAC
            // then reads this importer's baseline type fields.
            if (!baseline0TPD.getBaselineHVAC()) return false;

            AddBaselineGeneralHVAC(baseline0TPD);
            
            // Needs internalZoneList and zoneNames from getZoneLists and the proposed TPD importer
            // for hot-water schedules. A null schedule list from the TBD file makes this return
            // false.
            if (!getSchedules(proposedTBD, proposedTSD, proposedTPD)) return false;

            // calcLighting needs the schedules just loaded. Each zone's record keeps its schedule
            // object, and that object later decides which zones merge into one lighting row.
            calcLighting();
            addProposedLightingAndEquipment(spaceBySpaceZoneLighting, spaceBySpaceZoneEquipment, buildingLightingType);

            // The 90, 180 and 270 degree baselines are opened directly as read-only TPD documents,
            // because only their results are read here. Each failed open shows its own message
            // before the combined null check returns false.
            TPD.TPDDoc doc90 = GetOpenedTPDDoc(npoFilePaths["Baseline90.tpd"]);
            TPD.TPDDoc doc180 = GetOpenedTPDDoc(npoFilePaths["Baseline180.tpd"]);
            TPD.TPDDoc doc270 = GetOpenedTPDDoc(npoFilePaths["Baseline270.tpd"]);
            if (doc90 == null || doc180 == null || doc270 == null) return false;

            // Each result set fills the same row block in its own column. The proposed set uses
            // start row 171 and column 8; the baselines use start row 97 and columns 7 to 10 for
            // 0, 90, 180 and 270 degrees. Example: Baseline 180 heating lands on row 101, column
            // 9.
            wrsProposed = proposedTPD.GetResultsSet();
            GetPerformanceOutput(wrsProposed, 171, 8, "Proposed");
            wrsBaseline0 = baseline0TPD.GetResultsSet();
            GetPerformanceOutput(wrsBaseline0, 97, 7, "Baseline 0");
            wrsBaseline90 = doc90.EnergyCentre.GetResultSet(TPD.tpdResultsPeriod.tpdResultsPeriodAnnual);
            GetPerformanceOutput(wrsBaseline90, 97, 8, "Baseline 90");
            wrsBaseline180 = doc180.EnergyCentre.GetResultSet(TPD.tpdResultsPeriod.tpdResultsPeriodAnnual);
            GetPerformanceOutput(wrsBaseline180, 97, 9, "Baseline 180");
            wrsBaseline270 = doc270.EnergyCentre.GetResultSet(TPD.tpdResultsPeriod.tpdResultsPeriodAnnual);
            GetPerformanceOutput(wrsBaseline270, 97, 10, "Baseline 270");

            // The three documents are released once their result sets have been read into the
            // fields above.
            EDSL.Controls.FileAccess.ClearCOMObject(doc90);
            EDSL.Controls.FileAccess.ClearCOMObject(doc180);
            EDSL.Controls.FileAccess.ClearCOMObject(doc270);

            iuc.UpdateProgress(100, "Progress: Complete");

            // Closes every registered importer through closeFiles. This line is reached only on
            // the success path.
            CloseAll();
            return true;
        }

        /// <summary>
        /// Closes every importer registered so far. filestoclose is not cleared, so a second call
        /// calls close() on the same objects again.
        /// </summary>
        public void CloseAll()
        { 
            closeFiles(filestoclose);
        }

        /// <summary>
        /// Returns null when opening fails for any reason. The exception message is shown to the user.
        /// </summary>
        private TPD.TPDDoc GetOpenedTPDDoc(string path)
        {
            TPD.TPDDoc ret = new TPD.TPDDoc();
            try
            {
                ret.OpenReadOnly(path);
                return ret;
            } catch (Exception ex)
            {
                System.Windows.Forms.MessageBox.Show(Path.GetFileName(path) + " could not be opened: " + ex.Message);
                return null;
            }
        }

        /// <summary>
        /// Reads every consumption item from one result set and adds a Performance Output entry at
        /// a fixed offset from startRow, chosen by the item's category. Offsets: lighting +0,
        /// heating +4, cooling +6, pumps +8, cooling auxiliary +10, fans +12, hot water +16,
        /// equipment +18. Items of any other category are skipped. Two items of the same category
        /// both produce entries for the same cell.
        /// </summary>
        private void GetPerformanceOutput(TPD.WrResultSet wrs, int startRow, int column, string prefix)
        {
            TPD.WrResultItem item=null;
            TPD.tpdResultVectorType v = TPD.tpdResultVectorType.tpdConsumption;
            int iMin = 1;
            // Indexes run from 1 to the vector size inclusive, so the result vector is treated as
            // 1-based. A size of zero adds nothing.
            int iMax = wrs.GetVectorSize(v);

            for (int i = iMin; i <= iMax; i++)
            {
                item = wrs.GetResultItem(v, i); //WrResultItem
                // Only element 0 of each item's value array is written. The cast throws if the
                // returned array is not a double[].
                double at = ((double[])item.GetValues())[0];
                // Only heating is converted, from kWh to therms, before its entry is made. Every
                // other category passes the raw value with NoConversion. Each label joins the
                // prefix with the item's category text.
                TPD.tpdResultCategory categoryType = (TPD.tpdResultCategory)item.CategoryType;
                string category = item.Category;

                if (categoryType == TPD.tpdResultCategory.tpdResultCategoryCooling)
                {
                    //apportioned cooling
                    entPEOU.Add(new SpreadsheetEntry(column, startRow + 6, at, Conversion.ConversionType.NoConversion, prefix + " " + category));
                } else if (categoryType == TPD.tpdResultCategory.tpdResultCategoryDHW)
                {
                    //domestic water heating
                    entPEOU.Add(new SpreadsheetEntry(column, startRow + 16, at, Conversion.ConversionType.NoConversion, prefix + " " + category));
                } else if (categoryType == TPD.tpdResultCategory.tpdResultCategoryEquipment)
                {
                    //equipment
                    entPEOU.Add(new SpreadsheetEntry(column, startRow + 18, at, Conversion.ConversionType.NoConversion, prefix + " " + category));
                } else if (categoryType == TPD.tpdResultCategory.tpdResultCategoryFans)
                {
                    //fans
                    entPEOU.Add(new SpreadsheetEntry(column, startRow + 12, at, Conversion.ConversionType.NoConversion, prefix + " " + category));
                } else if (categoryType == TPD.tpdResultCategory.tpdResultCategoryHeating)
                {
                    //heating
                    entPEOU.Add(new SpreadsheetEntry(column, startRow + 4, Conversion.Convert(at, Conversion.ConversionType.kWh_therm), Conversion.ConversionType.NoConversion, prefix + " " + category));
                } else if (categoryType == TPD.tpdResultCategory.tpdResultCategoryLighting)
                {
                    //lighting
                    entPEOU.Add(new SpreadsheetEntry(column, startRow, at, Conversion.ConversionType.NoConversion, prefix + " " + category));
                } else if (categoryType == TPD.tpdResultCategory.tpdResultCategoryPumps)
                {
                    //pumps
                    entPEOU.Add(new SpreadsheetEntry(column, startRow + 8, at, Conversion.ConversionType.NoConversion, prefix + " " + category));
                } else if (categoryType == TPD.tpdResultCategory.tpdResultCategoryCoolingAuxiliary)
                {
                    //cooling auxiliary
                    entPEOU.Add(new SpreadsheetEntry(column, startRow + 10, at, Conversion.ConversionType.NoConversion, prefix + " " + category));
                }
            }
        }

        /// <summary>
        /// Calls close() on each object through run-time dynamic binding. An object without a close
        /// method throws a RuntimeBinderException, which stops the loop and leaves later objects
        /// open.
        /// </summary>
        private void closeFiles(List<object> files)
        {
            foreach (dynamic o in files)
            {
                o.close();
            }
        }

        #region Importing Functions

        /// <summary>
        /// Shows the errors collected by the handler in a modal dialog, which blocks until it is
        /// closed.
        /// </summary>
        public void showErrorlist()
        {
            ErrForm ef = new ErrForm(errorHandler.errorList);
            ef.ShowDialog();

        }

        /// <summary>
        /// Stores the NPO file map in npoFilePaths before validation, so the map is set even when
        /// the handler rejects it.
        /// </summary>
        private bool getFilePaths(NPOImporter npoIn)
        {
            npoFilePaths = npoIn.getNpoFilePaths();
            return errorHandler.checkFilePaths(npoFilePaths);
        }

        /// <summary>
        /// Checks the eight files that fullImport opens. It stops at the first missing one, so the
        /// user sees one message per run.
        /// </summary>
        private bool verifyFilePaths()
        {
            if (!verifyPath(npoFilePaths["Proposed.tbd"])) return false;
            if (!verifyPath(npoFilePaths["Baseline0.tbd"])) return false;
            if (!verifyPath(npoFilePaths["Proposed.tsd"])) return false;
            if (!verifyPath(npoFilePaths["Proposed.tpd"])) return false;
            if (!verifyPath(npoFilePaths["Baseline0.tpd"])) return false;
            if (!verifyPath(npoFilePaths["Baseline90.tpd"])) return false;
            if (!verifyPath(npoFilePaths["Baseline180.tpd"])) return false;
            if (!verifyPath(npoFilePaths["Baseline270.tpd"])) return false;
            return true;
        }

        private bool verifyPath(String path)
        {
            if (!File.Exists(path))
            {
                System.Windows.Forms.MessageBox.Show(Path.GetFileName(path)+" not found.");
                return false;
            }

            return true;
        }

        /// <summary>
        /// The TBD importer builds the internal list from the TSD zone GUIDs. Areas and names come
        /// from the TBD file alone and can hold GUIDs that are not internal zones, which
        /// getSchedules tells apart.
        /// </summary>
        private void getZoneLists(TBDImporter proposedTBD, TSDImporter proposedTSD)
        {
            this.internalZoneList = proposedTBD.getInternalZoneList(proposedTSD.getZoneGUIDList());
            this.zoneAreas = proposedTBD.getZoneAreas();
            this.zoneNames = proposedTBD.getZoneNames();
        }

        /// <summary>
        /// Sums zone areas and counts by the NPO space type of each zone. It then writes the
        /// thermal-block range texts and two fixed "Yes" answers to the baseline fenestration list.
        /// </summary>
        private void getGeneralInformation(TBDImporter proposedTBD, NPOImporter NPOim)
        {
            this.weatherFileName = proposedTBD.getSimulationWeatherFileName();

            WzdGeometry geom = NPOim.proj().WzdGeometry;

            conditionedArea = 0;
            semiheatedArea = 0;
            unconditionedArea = 0;
            ventilatedArea = 0;

            conditionedZones = 0;
            semiheatedZones = 0;
            unconditionedZones = 0;
            ventilatedZones = 0;

            // Iterates every named zone, not just internal ones. Zones missing from the NPO
            // geometry, or with any other space type, are skipped. zoneAreas must hold every GUID
            // that matches one of the four types.
            foreach (string guid in this.zoneNames.Keys)
            {
                Zone z = geom.Building.get_ZoneByGUID(guid);
                if (z != null)
                {
                    if (z.SpaceType == SpaceType.Conditioned)
                    {
                        conditionedArea += this.zoneAreas[guid];
                        conditionedZones++;
                    }
                    else if (z.SpaceType == SpaceType.Semiheated)
                    {
                        semiheatedArea += this.zoneAreas[guid];
                        semiheatedZones++;
                    }
                    else if (z.SpaceType == SpaceType.Unconditioned)
                    {
                        unconditionedArea += this.zoneAreas[guid];
                        unconditionedZones++;
                    }
                    else if (z.SpaceType == SpaceType.Ventilated)
                    {
                        this.ventilatedArea += this.zoneAreas[guid];
                        ventilatedZones++;
                    }
                }
            }
            // These two answers and the three range texts are written on every import, whatever
            // the model data.
            entBLFE.Add(new SpreadsheetEntry(true, 12, 12, 9, 9, "Yes", Conversion.ConversionType.NoConversion, "Baseline has same shape and orientation"));
            entBLFE.Add(new SpreadsheetEntry(true, 12, 12, 11, 11, "Yes", Conversion.ConversionType.NoConversion, "Thermal blocks consistent with section G"));
            // Example: 12 conditioned zones give "11 to 15". The semi-heated text counts
            // semi-heated plus ventilated zones. A count of 0 gives an empty string.
            entBLFE.Add(new SpreadsheetEntry(6, 6, 30, 30, ThermalBlocksRange(GetConditionedThermalBlocks()), Conversion.ConversionType.NoConversion, "range conditioned thermal blocks"));
            entBLFE.Add(new SpreadsheetEntry(7, 7, 30, 30, ThermalBlocksRange(GetSemiheatedThermalBlocks()), Conversion.ConversionType.NoConversion, "range semi-heated thermal blocks"));
            entBLFE.Add(new SpreadsheetEntry(8, 8, 30, 30, ThermalBlocksRange(GetUnconditionedThermalBlocks()), Conversion.ConversionType.NoConversion, "range unconditioned thermal blocks"));
        }

        /// <summary>
        /// Reads the construction values of building elements from both TBD files. Proposed
        /// constructions are matched by element type only; baseline constructions can also match by
        /// name.
        /// </summary>
        private void getOpaqueAssemblies(TBDImporter proposedTBD, TBDImporter baseline0TBD)
        {
            BuildingElementTypeConstruction[] opaqueAssemblies = proposedTBD.getBuildingElementConstructionsUValues();
            BuildingElementTypeConstruction[] baselineOpaqueAssemblies = baseline0TBD.getBuildingElementConstructionsUValues();
            addProposedConstructions(opaqueAssemblies);
            addBaselineConstructions(baselineOpaqueAssemblies);
        }

        /// <summary>
        /// Area arrays are read by position: indexes 0 to 3 are north, east, south and west, and
        /// index 4 is the roof or horizontal glazing. Each array needs at least five items.
        /// </summary>
        private void getShadingAndFenestration(TBDImporter proposedTBD, TBDImporter baseline0TBD)
        {
            double[] proposedAreas = proposedTBD.getAboveGradeExternalSurfaceAreas();
            double[] proposedGlazingAreas = proposedTBD.getAboveGradeExternalGlazingAreas();
            double[] baselineGlazingAreas = baseline0TBD.getAboveGradeExternalGlazingAreas();

            addAboveGradeAreas(proposedAreas);
            addProposedGlazingAreas(proposedGlazingAreas);
            addBaselineGlazingAreas(baselineGlazingAreas);

            GlazingStats[] proposedVerticalGlazingStats = proposedTBD.getVerticalGlazingValues();
            addProposedVerticalGlazingStatistics(proposedVerticalGlazingStats);
            GlazingStats[] proposedHorizontalGlazingStats = proposedTBD.getHorizontalGlazingValues();
            addProposedHorizontalGlazingStatistics(proposedHorizontalGlazingStats);
            GlazingStats[] baselineVerticalGlazingStats = baseline0TBD.getVerticalGlazingValues();
            addBaselineVerticalGlazingStatistics(baselineVerticalGlazingStats);
            GlazingStats[] baselineHorizontalGlazingStats = baseline0TBD.getHorizontalGlazingValues();
            addBaselineHorizontalGlazingStatistics(baselineHorizontalGlazingStats);
        }

        /// <summary>
        /// Builds one EflhZoneSchedule per internal zone from five sources and attaches it to every
        /// schedule that lists the zone. Each schedule then picks its results, and the schedule
        /// rows are written. Returns false only when the TBD schedule list is null. A GUID missing
        /// from any source dictionary throws KeyNotFoundException.
        /// </summary>
        private bool getSchedules(TBDImporter proposedTBD, TSDImporter tsdIn, TPDImporter tpdIn)
        {
            Dictionary<string, EflhZoneSchedule> eflhZoneSchedules = new Dictionary<string, EflhZoneSchedule>();
            schedules = new List<EflhSchedule>();
            schedules = proposedTBD.getSchedules();
            if (schedules == null) return false;
            Dictionary<string, double> eflhEquipment = tsdIn.getEFLHEquipment();
            Dictionary<string, double> eflhLighting = tsdIn.getEFLHLighting();
            Dictionary<string, double> waterHotSchedule = tpdIn.getHotWaterSchedule(internalZoneList);
            Dictionary<string, int> fanActivity = tsdIn.getFanActivity();
            Dictionary<string, Thermostats> thermostatSetpoints = proposedTBD.getThermostatSetpoints();

            foreach (string gui in internalZoneList)
            {
                // Each of the five sources must have an entry for every internal zone. Thermostat
                // values are passed as minimum upper bound, maximum lower bound, then the upper
                // and lower set-back values.
                EflhZoneSchedule ezs = new EflhZoneSchedule(zoneNames[gui], eflhEquipment[gui], eflhLighting[gui], waterHotSchedule[gui], fanActivity[gui],
                    thermostatSetpoints[gui].minimumUpperBound, thermostatSetpoints[gui].maximumLowerBound,
                    thermostatSetpoints[gui].setBackValueUpperBound, thermostatSetpoints[gui].setBackValueLowerBound);
                eflhZoneSchedules.Add(gui, ezs);
            }

            //adding the zone info to the eflh schedules
            bool notAdded = false;
            // A zone that a schedule lists but that has no per-zone record is not attached. If the
            // zone has a known name, it lacks TSD data, and the notAdded flag limits that message
            // to one per call. A GUID with no name shows a separate message each time.
            foreach (EflhSchedule es in schedules)
            {
                foreach (string gui in es.zoneGUIDs)
                {
                    if (eflhZoneSchedules.ContainsKey(gui))
                    {
                        es.AddZoneSchedule(eflhZoneSchedules[gui]);
                    }
                    else
                    {
                        if (zoneNames.ContainsKey(gui))
                        {
                            if (!notAdded) System.Windows.Forms.MessageBox.Show("Zone(s) including " + zoneNames[gui] + " are missing from TSD data.");
                            notAdded = true;
                        }
                        else
                        {
                            System.Windows.Forms.MessageBox.Show("Unexpected error. Contact Sampleco support.");
                        }
                    }
                }
            }
            // Runs as a separate pass, so each schedule already holds every available zone
            // schedule when it selects its results.
            foreach (EflhSchedule es in schedules)
            {
                es.selectScheduleResults();
            }
            // Writes rows for all schedules, including those whose zones were not all found.
            addSchedules(schedules);
            return true;
        }

        /// <summary>
        /// Collects the NPO lighting settings and the TSD peak lighting gains. Nothing is written
        /// to the sheet here.
        /// </summary>
        private void getLighting(NPOImporter npoIn, TSDImporter tsdIn)
        {
            lightingCalculationmethod = npoIn.getLightingCalculationMethod();
            spaceLightingType = npoIn.getSpaceLightingType();
            buildingLightingType = npoIn.getBuildingLightingType();
            peakZoneLighting = tsdIn.getLightingGains();
        }

        /// <summary>
        /// Makes one lighting record per internal zone with its name, space type, area, peak gain,
        /// schedule and GUID. A zone that no schedule lists gets a null schedule.
        /// </summary>
        private void calcLighting()
        {
            spaceBySpaceZoneLighting = new List<SpaceBySpaceLighting>();
            foreach (string gui in internalZoneList)
            {
                spaceBySpaceZoneLighting.Add(new SpaceBySpaceLighting(zoneNames[gui], spaceLightingType[gui], zoneAreas[gui], peakZoneLighting[gui], FindScheduleFromZoneGUID(gui), gui));
            }
        }

        /// <summary>
        /// Linear search that returns the first schedule whose GUID list contains the zone, or null
        /// when none does. If two schedules list one zone, the earlier one wins.
        /// </summary>
        private EflhSchedule FindScheduleFromZoneGUID(string g)
        {
            foreach (EflhSchedule sched in schedules)
            {
                if (sched.zoneGUIDs.Contains(g))
                {
                    return sched;
                }
            }
            return null;
        }

        /// <summary>
        /// Adds one process-load record per internal zone in list order. That is the order
        /// calcLighting uses, so the two lists pair by index.
        /// </summary>
        private void getEquipment(TSDImporter tsdIn)
        {
            Dictionary<string, double> equipmentGainsArray = tsdIn.getEquipmentGains();
            foreach (string gui in internalZoneList)
            {
                spaceBySpaceZoneEquipment.Add(new ProcessLoads(zoneNames[gui], spaceLightingType[gui], zoneAreas[gui], equipmentGainsArray[gui]));
            }
        }

        /// <summary>
        /// Builds a two-item hot-water array, proposed at index 0 and baseline at index 1, and
        /// passes it to addServiceWaterHeating.
        /// </summary>
        private void getServiceWaterHeating(TPDImporter proposedTPD, TPDImporter baseline0TPD)
        {
            HotWater[] dhws = new HotWater[2];
            List<TPDImporter> tpdList = new List<TPDImporter>();
            tpdList.Add(proposedTPD);
            tpdList.Add(baseline0TPD);
            int count = 0;
            foreach (TPDImporter tpd in tpdList)
            {
                float inputRating = tpd.getInputRating();
                float efficiency = tpd.getDHWBoilerEfficiency();
                double storageVolume = tpd.getStorageVolume();
                double storageTemperature = tpd.getStorageTemperature();
                float peakHotWaterDemand = tpd.getPeakHotWaterDemand();
                // Heat recovery is not read from the TPD file; it is always zero.
                float heatRecovery = 0.0f;
                float pumpPower = tpd.getPumpPower();
                int pumpCount = tpd.getPumpCount();
                dhws[count] = new HotWater(inputRating, efficiency, storageVolume, storageTemperature, peakHotWaterDemand, heatRecovery, pumpCount, pumpPower);
                count++;
            }
            addServiceWaterHeating(dhws);
        }
        #endregion

        #region Get & Set Functions

        /// <summary>
        /// The project name is the NPO file name without its folder or extension.
        /// </summary>
        public string GetProjectName()
        {
            return Path.GetFileNameWithoutExtension(npoPath);
        }

        /// <summary>
        /// Adds semi-heated and ventilated area to conditioned area. Example: 500 conditioned, 80
        /// semi-heated and 20 ventilated give 600.
        /// </summary>
        public double GetConditionedArea()
        {
            return conditionedArea + semiheatedArea + ventilatedArea;
        }

        public double GetUnconditionedArea()
        {
            return unconditionedArea;
        }

        public int GetConditionedThermalBlocks()
        {
            return conditionedZones;
        }

        /// <summary>
        /// Ventilated zones count as semi-heated blocks here, although their area goes into
        /// GetConditionedArea.
        /// </summary>
        public int GetSemiheatedThermalBlocks()
        {
            return semiheatedZones + ventilatedZones;
        }

        public int GetUnconditionedThermalBlocks()
        {
            return unconditionedZones;
        }

        /// <summary>
        /// Maps a block count to the template's range text by testing thresholds from the top down,
        /// so the first match wins. Example: 16 passes val &gt; 15 and returns "16 to 25", and 26
        /// returns "25 to 50". Zero or a negative count returns an empty string.
        /// </summary>
        public string ThermalBlocksRange(int val)
        {
            if (val > 100) { return ">100"; }
            if (val > 50) { return "50 to 100"; }
            if (val > 25) { return "25 to 50"; }
            if (val > 15) { return "16 to 25"; }
            if (val > 10) { return "11 to 15"; }
            if (val > 5) { return "6 to 10"; }
            if (val > 0) { return "1 to 5"; }
            return "";
        }

        public bool isV4()
        {
            return leedVersion == 1;
        }
        #endregion

        #region Schedules

        /// <summary>
        /// Records each schedule's zone count, then writes schedule i (counting from 1) on the row
        /// i below the "A" marker in column A of the Schedules sheet. Example: a marker at row 20
        /// puts schedule 1 on row 21 and schedule 3 on row 23.
        /// </summary>
        public void addSchedules(List<EflhSchedule> scheds)
        {
            //determining how many rows each schedule needs that is equal to the amount of zones per schedules
            scheduleCount = new int[scheds.Count];
            for (int i = 0; i < scheds.Count; i++)
            {
                scheduleCount[i] = scheds[i].zoneGUIDs.Count;
            }

            //locating the area in the spreadsheet to use:
            int row = locateLetter("A", workbook().Worksheets["Schedules"]);
            for (int i = 0; i < scheduleCount.Length; i++)
            {
                addSchedule(row + i + 1, i + 1, scheds[i]);
            }
        }

        /// <summary>
        /// Writes the name, the lighting and equipment full-load hours, the HVAC hours and four set
        /// points to columns 3, 4, 6 and 14 to 18 of one row. Only the set points use temperature
        /// conversion.
        /// </summary>
        private void addSchedule(int rowNumber, int scheduleNumber, EflhSchedule schedule)
        {
            entSC.Add(new SpreadsheetEntry(3, rowNumber, schedule.name, Conversion.ConversionType.NoConversion, "Schedule " + scheduleNumber + " Name"));
            entSC.Add(new SpreadsheetEntry(4, rowNumber, schedule.eflhScheduleLighting, Conversion.ConversionType.NoConversion, "Schedule " + scheduleNumber + " Interior Lighting"));
            entSC.Add(new SpreadsheetEntry(6, rowNumber, schedule.eflhScheduleEquipment, Conversion.ConversionType.NoConversion, "Schedule " + scheduleNumber + " Receptacle Equipment"));
            entSC.Add(new SpreadsheetEntry(14, rowNumber, schedule.hvacScheduleHours, Conversion.ConversionType.NoConversion, "Schedule " + scheduleNumber + " HVAC Hours"));
            entSC.Add(new SpreadsheetEntry(15, rowNumber, schedule.scheduleOccupiedSetPointCooling, Conversion.ConversionType.temperatureValue, "Schedule " + scheduleNumber + " Cooling Set Point"));
            entSC.Add(new SpreadsheetEntry(16, rowNumber, schedule.scheduleOccupiedSetPointHeating, Conversion.ConversionType.temperatureValue, "Schedule " + scheduleNumber + " Heating Set Point"));
            entSC.Add(new SpreadsheetEntry(17, rowNumber, schedule.scheduleSetBackSetPointCooling, Conversion.ConversionType.temperatureValue, "Schedule " + scheduleNumber + " Cooling Set Back"));
            entSC.Add(new SpreadsheetEntry(18, rowNumber, schedule.scheduleSetBackSetPointHeating, Conversion.ConversionType.temperatureValue, "Schedule " + scheduleNumber + " Heating Set Back"));

        }
        #endregion

        #region Opaque Elements
        /// <summary>
        /// Sends each proposed construction to the writer for its element type. Doors and vehicle
        /// doors share the door rows, and other types are skipped. Each writer searches the Opaque
        /// Assemblies sheet again, and the marker letters A to F define the category blocks.
        /// </summary>
        public void addProposedConstructions(BuildingElementTypeConstruction[] constructions)
        {
            foreach (BuildingElementTypeConstruction construction in constructions)
            {
                if (construction.buildingElementTypeEnum == (int)TBD.BuildingElementType.ROOFELEMENT)
                {
                    addProposedRoofElement(construction);
                }
                else if (construction.buildingElementTypeEnum == (int)TBD.BuildingElementType.EXTERNALWALL)
                {
                    addProposedExternalWall(construction);
                }
                else if (construction.buildingElementTypeEnum == (int)TBD.BuildingElementType.UNDERGROUNDWALL)
                {
                    addProposedUndergroundWall(construction);
                }
                else if (construction.buildingElementTypeEnum == (int)TBD.BuildingElementType.EXPOSEDFLOOR)
                {
                    addProposedExposedFloor(construction);
                }
                else if (construction.buildingElementTypeEnum ==(int)TBD.BuildingElementType.SLABONGRADE)
                {
                    addProposedSlabOnGrade(construction);
                }
                else if (construction.buildingElementTypeEnum == (int)TBD.BuildingElementType.DOORELEMENT || construction.buildingElementTypeEnum == (int)TBD.BuildingElementType.VEHICLEDOOR)
                {
                    addProposedDoorElement(construction);
                }
            }
        }

        /// <summary>
        /// Writes the description in column 8 and the U-value in column 9 on the next row of the
        /// roof block. Example: marker "A" at row 10 puts the first roof on row 11 and the second
        /// on row 12.
        /// </summary>
        private void addProposedRoofElement(BuildingElementTypeConstruction construction)
        {
            int row = locateLetter("A", workbook().Worksheets["Opaque Assemblies"]);
            proposedRoofConstructionCount++;
            entPROPAS.Add(new SpreadsheetEntry(8, row + proposedRoofConstructionCount, construction.DetailedName(), Conversion.ConversionType.NoConversion, "Proposed Roof Element Description " + proposedRoofConstructionCount));
            entPROPAS.Add(new SpreadsheetEntry(9, row + proposedRoofConstructionCount, construction.uValue, Conversion.ConversionType.UValue, "Proposed Roof Element U-Value " + proposedRoofConstructionCount));
        }

        private void addProposedExternalWall(BuildingElementTypeConstruction construction)
        {
            int row = locateLetter("B", workbook().Worksheets["Opaque Assemblies"]);
            proposedExternalWallConstructionCount++;
            entPROPAS.Add(new SpreadsheetEntry(8, row + proposedExternalWallConstructionCount, construction.DetailedName(), Conversion.ConversionType.NoConversion, "Proposed External Wall Element Description " + proposedExternalWallConstructionCount));
            entPROPAS.Add(new SpreadsheetEntry(9, row + proposedExternalWallConstructionCount, construction.uValue, Conversion.ConversionType.UValue, "Proposed External Wall Element U-Value " + proposedExternalWallConstructionCount));
        }

        /// <summary>
        /// Below-grade walls write conductance rather than U-value, using the same UValue
        /// conversion.
        /// </summary>
        private void addProposedUndergroundWall(BuildingElementTypeConstruction construction)
        {
            int row = locateLetter("C", workbook().Worksheets["Opaque Assemblies"]);
            proposedBelowGradeConstructionCount++;
            entPROPAS.Add(new SpreadsheetEntry(8, row + proposedBelowGradeConstructionCount, construction.DetailedName(), Conversion.ConversionType.NoConversion, "Proposed Underground Wall Element Description " + proposedBelowGradeConstructionCount));
            entPROPAS.Add(new SpreadsheetEntry(9, row + proposedBelowGradeConstructionCount, construction.conductance, Conversion.ConversionType.UValue, "Proposed Underground Wall Element Conductance " + proposedBelowGradeConstructionCount));
        }

        private void addProposedExposedFloor(BuildingElementTypeConstruction construction)
        {
            int row = locateLetter("D", workbook().Worksheets["Opaque Assemblies"]);
            proposedExposedFloorConstructionCount++;
            entPROPAS.Add(new SpreadsheetEntry(8, row + proposedExposedFloorConstructionCount, construction.DetailedName(), Conversion.ConversionType.NoConversion, "Proposed Exposed Floor Element Description " + proposedExposedFloorConstructionCount));
            entPROPAS.Add(new SpreadsheetEntry(9, row + proposedExposedFloorConstructionCount, construction.uValue, Conversion.ConversionType.UValue, "Proposed Exposed Floor Element U-Value " + proposedExposedFloorConstructionCount));
        }


        /// <summary>
        /// Slab on grade writes the string returned for the current unit system, so no conversion
        /// is applied to it.
        /// </summary>
        private void addProposedSlabOnGrade(BuildingElementTypeConstruction construction)
        {
            int row = locateLetter("E", workbook().Worksheets["Opaque Assemblies"]);
            proposedSlabOnGradeConstructionCount++;
            entPROPAS.Add(new SpreadsheetEntry(8, row + proposedSlabOnGradeConstructionCount, construction.DetailedName(), Conversion.ConversionType.NoConversion, "Proposed Slab On Grade Element Description " + proposedSlabOnGradeConstructionCount));
            entPROPAS.Add(new SpreadsheetEntry(9, row + proposedSlabOnGradeConstructionCount, construction.FFactorOrNothingString(SIunits()), Conversion.ConversionType.NoConversion, "Proposed Slab On Grade Element U-Value " + proposedSlabOnGradeConstructionCount));
        }

        private void addProposedDoorElement(BuildingElementTypeConstruction construction)
        {
            int row = locateLetter("F", workbook().Worksheets["Opaque Assemblies"]);
            proposedOpaqueDoorsConstructionCount++;
            entPROPAS.Add(new SpreadsheetEntry(8, row + proposedOpaqueDoorsConstructionCount, construction.DetailedName(), Conversion.ConversionType.NoConversion, "Proposed Door Element Description " + proposedOpaqueDoorsConstructionCount));
            entPROPAS.Add(new SpreadsheetEntry(9, row + proposedOpaqueDoorsConstructionCount, construction.uValue, Conversion.ConversionType.UValue, "Proposed Door Element U-Value " + proposedOpaqueDoorsConstructionCount));
        }

        /// <summary>
        /// Matches by element type first. A construction of another type still counts as a baseline
        /// wall, roof or ground floor when its element name contains that phrase. Only these three
        /// types have a name rule.
        /// </summary>
        bool isBaselineBEtype(BuildingElementTypeConstruction construction, TBD.BuildingElementType bet)
        {
            if (construction.buildingElementTypeEnum == (int)bet) return true;

            if (bet == TBD.BuildingElementType.EXTERNALWALL)
            {
                return construction.BENameContains("baseline wall");
            } else if (bet == TBD.BuildingElementType.ROOFELEMENT)
            {
                return construction.BENameContains("baseline roof");
            } else if (bet == TBD.BuildingElementType.SLABONGRADE)
            {
                return construction.BENameContains("baseline ground floor");
            }

            return false;
        }

        /// <summary>
        /// Tests categories in a fixed order, so each construction goes to the first match.
        /// Example: an external-wall construction whose name contains "baseline roof" passes the
        /// roof test first and is written as a roof.
        /// </summary>
        public void addBaselineConstructions(BuildingElementTypeConstruction[] constructions)
        {
            foreach (BuildingElementTypeConstruction construction in constructions)
            {
                if (isBaselineBEtype(construction, TBD.BuildingElementType.ROOFELEMENT))
                {
                    addBaselineRoofElement(construction);
                } else if (isBaselineBEtype(construction, TBD.BuildingElementType.EXTERNALWALL))
                {
                    addBaselineExternalWall(construction);
                } else if (isBaselineBEtype(construction, TBD.BuildingElementType.UNDERGROUNDWALL))
                {
                    addBaselineUndergroundWall(construction);
                } else if (isBaselineBEtype(construction, TBD.BuildingElementType.EXPOSEDFLOOR))
                {
                    addBaselineExposedFloor(construction);
                } else if (isBaselineBEtype(construction, TBD.BuildingElementType.SLABONGRADE))
                {
                    addBaselineSlabOnGrade(construction);
                } else if (isBaselineBEtype(construction, TBD.BuildingElementType.DOORELEMENT))
                {
                    addBaselineDoorElement(construction);
                } else if (isBaselineBEtype(construction, TBD.BuildingElementType.VEHICLEDOOR))
                {
                    addBaselineDoorElement(construction);
                }
            }
            // Uses the zone counts from getGeneralInformation. fullImport runs that step before
            // this one, so the counts are current.
            if (this.semiheatedZones > 0 || this.unconditionedZones > 0)
            {
                entBLOPAS.Add(new SpreadsheetEntry(true, 7, 15, "Yes", Conversion.ConversionType.NoConversion, "Assemblies between conditioned and unconditioned or semiheated"));
            } else
            {
                entBLOPAS.Add(new SpreadsheetEntry(true, 7, 15, "N/A (no opaque assemblies separating conditioned and semiheated/unconditioned space", Conversion.ConversionType.NoConversion, "Assemblies between conditioned and unconditioned or semiheated"));
            }
            entBLOPAS.Add(new SpreadsheetEntry(true, 11, 23, "Yes", Conversion.ConversionType.NoConversion, "Infiltration rates and schedules"));
        }

        private void addBaselineRoofElement(BuildingElementTypeConstruction construction)
        {
            int row = locateLetter("A", workbook().Worksheets["Opaque Assemblies"]);
            baselineRoofConstructionCount++;
            entBLOPAS.Add(new SpreadsheetEntry(6, row + baselineRoofConstructionCount, construction.DetailedName(), Conversion.ConversionType.NoConversion, "Baseline Roof Element Description " + baselineRoofConstructionCount));
            entBLOPAS.Add(new SpreadsheetEntry(7, row + baselineRoofConstructionCount, construction.uValue, Conversion.ConversionType.UValue, "Baseline Roof Element U-Value " + baselineRoofConstructionCount));
        }

        private void addBaselineExternalWall(BuildingElementTypeConstruction construction)
        {
            int row = locateLetter("B", workbook().Worksheets["Opaque Assemblies"]);
            baselineExternalWallConstructionCount++;
            entBLOPAS.Add(new SpreadsheetEntry(6, row + baselineExternalWallConstructionCount, construction.DetailedName(), Conversion.ConversionType.NoConversion, "Baseline External Wall Element Description " + baselineExternalWallConstructionCount));
            entBLOPAS.Add(new SpreadsheetEntry(7, row + baselineExternalWallConstructionCount, construction.uValue, Conversion.ConversionType.UValue, "Baseline External Wall Element U-Value " + baselineExternalWallConstructionCount));
        }

        /// <summary>
        /// Below-grade baseline rows receive only the description, in column 6.
        /// </summary>
        private void addBaselineUndergroundWall(BuildingElementTypeConstruction construction)
        {
            int row = locateLetter("C", workbook().Worksheets["Opaque Assemblies"]);
            baselineBelowGradeConstructionCount++;
            entBLOPAS.Add(new SpreadsheetEntry(6, row + baselineBelowGradeConstructionCount, construction.DetailedName(), Conversion.ConversionType.NoConversion, "Baseline Underground Wall Element Description " + baselineBelowGradeConstructionCount));
        }

        private void addBaselineExposedFloor(BuildingElementTypeConstruction construction)
        {
            int row = locateLetter("D", workbook().Worksheets["Opaque Assemblies"]);
            baselineExposedFloorConstructionCount++;
            entBLOPAS.Add(new SpreadsheetEntry(6, row + baselineExposedFloorConstructionCount, construction.DetailedName(), Conversion.ConversionType.NoConversion, "Baseline Exposed Floor Element Description " + baselineExposedFloorConstructionCount));
            entBLOPAS.Add(new SpreadsheetEntry(7, row + baselineExposedFloorConstructionCount, construction.uValue, Conversion.ConversionType.UValue, "Baseline Exposed Floor Element U-Value " + baselineExposedFloorConstructionCount));
        }

        private void addBaselineSlabOnGrade(BuildingElementTypeConstruction construction)
        {
            int row = locateLetter("E", workbook().Worksheets["Opaque Assemblies"]);
            baselineSlabOnGradeConstructionCount++; 
            entBLOPAS.Add(new SpreadsheetEntry(6, row + baselineSlabOnGradeConstructionCount, construction.DetailedName(), Conversion.ConversionType.NoConversion, "Baseline Slab On Grade Element Description " + baselineSlabOnGradeConstructionCount));
            entBLOPAS.Add(new SpreadsheetEntry(7, row + baselineSlabOnGradeConstructionCount, construction.FFactorOrNothingString(SIunits()), Conversion.ConversionType.NoConversion, "Baseline Slab On Grade Element U-Value " + baselineSlabOnGradeConstructionCount));
        }

        private void addBaselineDoorElement(BuildingElementTypeConstruction construction)
        {
            int row = locateLetter("F", workbook().Worksheets["Opaque Assemblies"]);
            baselineOpaqueDoorsConstructionCount++;
            entBLOPAS.Add(new SpreadsheetEntry(6, row + baselineOpaqueDoorsConstructionCount, construction.DetailedName(), Conversion.ConversionType.NoConversion, "Baseline Door Element Description " + baselineOpaqueDoorsConstructionCount));
            entBLOPAS.Add(new SpreadsheetEntry(7, row + baselineOpaqueDoorsConstructionCount, construction.uValue, Conversion.ConversionType.UValue, "Baseline Door Element U-Value " + baselineOpaqueDoorsConstructionCount));
        }
        #endregion

        #region Fenestration
        /// <summary>
        /// Writes the proposed wall areas by orientation and the roof area to rows 21 to 24 and 28,
        /// converted from m² to ft². The proposed and baseline glazing area writers use the same
        /// rows in other columns.
        /// </summary>
        public void addAboveGradeAreas(double[] areas)
        {
            entPRFE.Add(new SpreadsheetEntry(6, 6, 21, 21, areas[0], Conversion.ConversionType.m2_ft2, "Above Grade Wall Area North"));
            entPRFE.Add(new SpreadsheetEntry(6, 6, 22, 22, areas[1], Conversion.ConversionType.m2_ft2, "Above Grade Wall Area East"));
            entPRFE.Add(new SpreadsheetEntry(6, 6, 23, 23, areas[2], Conversion.ConversionType.m2_ft2, "Above Grade Wall Area South"));
            entPRFE.Add(new SpreadsheetEntry(6, 6, 24, 24, areas[3], Conversion.ConversionType.m2_ft2, "Above Grade Wall Area West"));
            entPRFE.Add(new SpreadsheetEntry(6, 6, 28, 28, areas[4], Conversion.ConversionType.m2_ft2, "Roof Area"));
        }

        public void addBaselineGlazingAreas(double[] areas)
        {
            entBLFE.Add(new SpreadsheetEntry(7, 7, 21, 21, areas[0], Conversion.ConversionType.m2_ft2, "Baseline Vertical Glazing Area North"));
            entBLFE.Add(new SpreadsheetEntry(7, 7, 22, 22, areas[1], Conversion.ConversionType.m2_ft2, "Baseline Vertical Glazing Area East"));
            entBLFE.Add(new SpreadsheetEntry(7, 7, 23, 23, areas[2], Conversion.ConversionType.m2_ft2, "Baseline Vertical Glazing Area South"));
            entBLFE.Add(new SpreadsheetEntry(7, 7, 24, 24, areas[3], Conversion.ConversionType.m2_ft2, "Baseline Vertical Glazing Area West"));
            entBLFE.Add(new SpreadsheetEntry(7, 7, 28, 28, areas[4], Conversion.ConversionType.m2_ft2, "Baseline Horizontal Glazing Area"));
        }

        public void addProposedGlazingAreas(double[] areas)
        {
            entPRFE.Add(new SpreadsheetEntry(10, 10, 21, 21, areas[0], Conversion.ConversionType.m2_ft2, "Proposed Vertical Glazing Area North"));
            entPRFE.Add(new SpreadsheetEntry(10, 10, 22, 22, areas[1], Conversion.ConversionType.m2_ft2, "Proposed Vertical Glazing Area East"));
            entPRFE.Add(new SpreadsheetEntry(10, 10, 23, 23, areas[2], Conversion.ConversionType.m2_ft2, "Proposed Vertical Glazing Area South"));
            entPRFE.Add(new SpreadsheetEntry(10, 10, 24, 24, areas[3], Conversion.ConversionType.m2_ft2, "Proposed Vertical Glazing Area West"));
            entPRFE.Add(new SpreadsheetEntry(10, 10, 28, 28, areas[4], Conversion.ConversionType.m2_ft2, "Proposed Horizontal Glazing Area"));
        }

        /// <summary>
        /// Each glazing item takes the next row from 46 down, with name, U-value, g-value and light
        /// transmission in columns 9 to 12. Rows follow the running counter, so a second call
        /// continues below the first.
        /// </summary>
        public void addProposedVerticalGlazingStatistics(GlazingStats[] glazingStats)
        {
            for (int i = 0; i < glazingStats.Length; i++)
            {

                proposedVerticalGlazingStatisticsCount++;
                entPRFE.Add(new SpreadsheetEntry(9, 9, 45 + proposedVerticalGlazingStatisticsCount, 45 + proposedVerticalGlazingStatisticsCount, glazingStats[i].buildingElementName, Conversion.ConversionType.NoConversion, "Proposed Vertical Glazing Description " + proposedVerticalGlazingStatisticsCount));
                entPRFE.Add(new SpreadsheetEntry(10, 10, 45 + proposedVerticalGlazingStatisticsCount, 45 + proposedVerticalGlazingStatisticsCount, glazingStats[i].uValue, Conversion.ConversionType.UValue, "Proposed Vertical Glazing U-Value " + proposedVerticalGlazingStatisticsCount));
                entPRFE.Add(new SpreadsheetEntry(11, 11, 45 + proposedVerticalGlazingStatisticsCount, 45 + proposedVerticalGlazingStatisticsCount, glazingStats[i].gValue, Conversion.ConversionType.NoConversion, "Proposed Vertical Glazing SHGC " + proposedVerticalGlazingStatisticsCount));
                entPRFE.Add(new SpreadsheetEntry(12, 12, 45 + proposedVerticalGlazingStatisticsCount, 45 + proposedVerticalGlazingStatisticsCount, glazingStats[i].lightTransmission, Conversion.ConversionType.NoConversion, "Proposed Vertical Glazing VLT " + proposedVerticalGlazingStatisticsCount));
            }
        }

        /// <summary>
        /// Baseline vertical glazing uses columns 6 to 8 on the same rows as the proposed items and
        /// writes no light transmission.
        /// </summary>
        public void addBaselineVerticalGlazingStatistics(GlazingStats[] glazingStats)
        {
            for (int i = 0; i < glazingStats.Length; i++)
            {
                baselineVerticalGlazingStatisticsCount++;
                entBLFE.Add(new SpreadsheetEntry(6, 6, 45 + baselineVerticalGlazingStatisticsCount, 45 + baselineVerticalGlazingStatisticsCount, glazingStats[i].buildingElementName, Conversion.ConversionType.NoConversion, "Baseline Vertical Glazing Description " + baselineVerticalGlazingStatisticsCount));
                entBLFE.Add(new SpreadsheetEntry(7, 7, 45 + baselineVerticalGlazingStatisticsCount, 45 + baselineVerticalGlazingStatisticsCount, glazingStats[i].uValue, Conversion.ConversionType.UValue, "Baseline Vertical Glazing U-Value " + baselineVerticalGlazingStatisticsCount));
                entBLFE.Add(new SpreadsheetEntry(8, 8, 45 + baselineVerticalGlazingStatisticsCount, 45 + baselineVerticalGlazingStatisticsCount, glazingStats[i].gValue, Conversion.ConversionType.NoConversion, "Baseline Vertical Glazing SHGC " + baselineVerticalGlazingStatisticsCount));
            }
        }

        /// <summary>
        /// Rows start below the "B" marker in column A of Shading and Fenestration rather than at a
        /// fixed row, one row per glazing item.
        /// </summary>
        public void addProposedHorizontalGlazingStatistics(GlazingStats[] glazingStats)
        {
            int row = locateLetter("B", workbook().Worksheets["Shading and Fenestration"]);

            for (int i = 0; i < glazingStats.Length; i++)
            {
                proposedHorizontalGlazingStatisticsCount++;
                entPRFE.Add(new SpreadsheetEntry(9, 9, row + proposedHorizontalGlazingStatisticsCount, row + proposedHorizontalGlazingStatisticsCount, glazingStats[i].buildingElementName, Conversion.ConversionType.NoConversion, "Proposed Horizontal Glazing Description " + proposedHorizontalGlazingStatisticsCount));
                entPRFE.Add(new SpreadsheetEntry(10, 10, row + proposedHorizontalGlazingStatisticsCount, row + proposedHorizontalGlazingStatisticsCount, glazingStats[i].uValue, Conversion.ConversionType.UValue, "Proposed Horizontal Glazing U-Value " + proposedHorizontalGlazingStatisticsCount));
                entPRFE.Add(new SpreadsheetEntry(11, 11, row + proposedHorizontalGlazingStatisticsCount, row + proposedHorizontalGlazingStatisticsCount, glazingStats[i].gValue, Conversion.ConversionType.NoConversion, "Proposed Horizontal Glazing SHGC " + proposedHorizontalGlazingStatisticsCount));
                entPRFE.Add(new SpreadsheetEntry(12, 12, row + proposedHorizontalGlazingStatisticsCount, row + proposedHorizontalGlazingStatisticsCount, glazingStats[i].lightTransmission, Conversion.ConversionType.NoConversion, "Proposed Horizontal Glazing VLT " + proposedHorizontalGlazingStatisticsCount));
            }
        }

        public void addBaselineHorizontalGlazingStatistics(GlazingStats[] glazingStats)
        {
            int row = locateLetter("B", workbook().Worksheets["Shading and Fenestration"]);

            for (int i = 0; i < glazingStats.Length; i++)
            {
                baselineHorizontalGlazingStatisticsCount++;
                entBLFE.Add(new SpreadsheetEntry(6, 6, row + baselineHorizontalGlazingStatisticsCount, row + baselineHorizontalGlazingStatisticsCount, glazingStats[i].buildingElementName, Conversion.ConversionType.NoConversion, "Baseline Horizontal Glazing Description " + baselineHorizontalGlazingStatisticsCount));
                entBLFE.Add(new SpreadsheetEntry(7, 7, row + baselineHorizontalGlazingStatisticsCount, row + baselineHorizontalGlazingStatisticsCount, glazingStats[i].uValue, Conversion.ConversionType.UValue, "Baseline Horizontal Glazing U-Value " + baselineHorizontalGlazingStatisticsCount));
                entBLFE.Add(new SpreadsheetEntry(8, 8, row + baselineHorizontalGlazingStatisticsCount, row + baselineHorizontalGlazingStatisticsCount, glazingStats[i].gValue, Conversion.ConversionType.NoConversion, "Baseline Horizontal Glazing SHGC " + baselineHorizontalGlazingStatisticsCount));
            }
        }
        #endregion

        #region Process Loads & Lighting

        /// <summary>
        /// Merges zones that share the same schedule object and the same lighting space type for
        /// the active version into one lighting row and one process-load row, then writes building
        /// totals. Groups appear in the order of their first zone. Example: zones of 100 and 50 m²
        /// with peak lighting 1000 and 800 merge into one 150 m² row with density 1800 / 150 = 12
        /// per m².
        /// </summary>
        public void addProposedLightingAndEquipment(List<SpaceBySpaceLighting> zoneL, List<ProcessLoads> zoneE, LightingBuildingType buildingType)
        {
            // Lighting and equipment records are paired by index, so unequal counts stop the
            // method with an exception.
            if (zoneL.Count != zoneE.Count) throw new Exception();
            int row = locateLetter("B", workbook().Worksheets["Lighting"]);
            int row2 = locateLetter("B", workbook().Worksheets["Process Loads"]);
            double lightingArea = 0;
            double lightingPower = 0;
            double equipmentPower = 0;

            List<SpaceBySpaceLighting> found = new List<SpaceBySpaceLighting>();

            for (int i = 0; i < zoneL.Count; i++)
            {
                SpaceBySpaceLighting currentZoneLighting = zoneL[i];
                ProcessLoads prl = zoneE[i];
                // Skips zones already absorbed into an earlier group, so each zone is counted
                // once.
                if (found.Contains(currentZoneLighting)) continue;
                found.Add(currentZoneLighting);
                double combinedZoneFloorArea = currentZoneLighting.zoneFloorArea;
                double combinedZonePeakLightPower = currentZoneLighting.peakLightPower;
                double combinedZonePeakEquipmentGain = prl.peakEquipmentGain;
                for (int i2 = i+1; i2< zoneL.Count;i2++)
                {
                    SpaceBySpaceLighting currentZone2Lighting = zoneL[i2];
                    ProcessLoads prl2 = zoneE[i2];
                    if (found.Contains(currentZone2Lighting)) continue;
                    // Casting to object forces reference comparison, so only zones holding the
                    // same schedule instance merge. Two zones with null schedules also compare
                    // equal.
                    if ((object)currentZoneLighting.schedule != (object)currentZone2Lighting.schedule) continue;
                    // v4 compares the 2010 space type and uses v4 sheet strings. Otherwise the
                    // 2007 type and the 2009 strings are used.
                    if (isV4())
                    {
                        if (currentZoneLighting.spaceWrapper.spaceType2010 != currentZone2Lighting.spaceWrapper.spaceType2010) continue;
                    } else
                    {
                        if (currentZoneLighting.spaceWrapper.spaceType2007 != currentZone2Lighting.spaceWrapper.spaceType2007) continue;
                    }
                    combinedZoneFloorArea += currentZone2Lighting.zoneFloorArea;
                    combinedZonePeakLightPower += currentZone2Lighting.peakLightPower;
                    combinedZonePeakEquipmentGain += prl2.peakEquipmentGain;
                    found.Add(currentZone2Lighting);
                }
                proposedLightingCount++;
                string spaceTypeName = "";
                if (isV4()) spaceTypeName = Misc.LightingSpaceTypeEnumToExcelString_v4(currentZoneLighting.spaceWrapper.spaceType2010);
                else spaceTypeName = Misc.LightingSpaceTypeEnumToExcelString_2009(currentZoneLighting.spaceWrapper.spaceType2007);
                entLI.Add(new SpreadsheetEntry(3, row + proposedLightingCount, spaceTypeName, Conversion.ConversionType.NoConversion, "Lighting Space Type " + proposedLightingCount));
                entLI.Add(new SpreadsheetEntry(4, row + proposedLightingCount, combinedZoneFloorArea, Conversion.ConversionType.m2_ft2, "Lighting Space Type Area " + proposedLightingCount));
                // Density is the group's summed peak lighting divided by its summed area. This
                // entry gives columns 9 and 13 as its column pair.
                entLI.Add(new SpreadsheetEntry(9, 13, row + proposedLightingCount, row + proposedLightingCount, combinedZonePeakLightPower / combinedZoneFloorArea, Conversion.ConversionType.per_m2_per_ft2, "Lighting Power Density " + proposedLightingCount));
                // Reads the schedule's name when the zone has a schedule. A zone with a null
                // schedule gets the space type name alone.
                entLI.Add(new SpreadsheetEntry(30, row + proposedLightingCount, (currentZoneLighting.schedule != null ? currentZoneLighting.schedule.name + " - " : "") + spaceTypeName, Conversion.ConversionType.NoConversion, "Lighting Space Type Description " + proposedLightingCount));

                proposedEquipmentCount++;
                entPRLO.Add(new SpreadsheetEntry(3, row2 + proposedEquipmentCount, spaceTypeName, Conversion.ConversionType.NoConversion, "Equipment Space Type " + proposedEquipmentCount));
                entPRLO.Add(new SpreadsheetEntry(5, row2 + proposedEquipmentCount, combinedZoneFloorArea, Conversion.ConversionType.m2_ft2, "Equipment Space Type Area " + proposedEquipmentCount));
                entPRLO.Add(new SpreadsheetEntry(6, row2 + proposedEquipmentCount, combinedZonePeakEquipmentGain / combinedZoneFloorArea, Conversion.ConversionType.per_m2_per_ft2, "Equipment Power Density " + proposedEquipmentCount));
                entPRLO.Add(new SpreadsheetEntry(7, row2 + proposedEquipmentCount, combinedZonePeakEquipmentGain, Conversion.ConversionType.NoConversion, "Total Equipment Gain " + proposedEquipmentCount));
                entPRLO.Add(new SpreadsheetEntry(true, 8, row2 + proposedEquipmentCount, "Yes", Conversion.ConversionType.NoConversion, "Equipment Same in PR and BL equip " + proposedEquipmentCount));

                // Building totals add up group sums, so each zone contributes once. The building
                // equipment density below divides by this same lighting area.
                lightingArea += combinedZoneFloorArea;
                lightingPower += combinedZonePeakLightPower;
                equipmentPower += combinedZonePeakEquipmentGain;
            }

            // Building totals go one row below the "A" marker of each sheet, while group rows go
            // below the "B" marker.
            row = locateLetter("A", workbook().Worksheets["Lighting"]) + 1;

            // Write Lighting Space Type Data
            //set Lightig Building Type
            entLI.Add(new SpreadsheetEntry(3, row, buildingType.ToString(), Conversion.ConversionType.NoConversion, "Lighting Building Type"));
            entLI.Add(new SpreadsheetEntry(4, row, lightingArea, Conversion.ConversionType.m2_ft2, "Lighting Building Area"));
            entLI.Add(new SpreadsheetEntry(8, row, lightingPower / lightingArea, Conversion.ConversionType.per_m2_per_ft2, "Lighting Building Power Density"));
            entLI.Add(new SpreadsheetEntry(true, 16, 8, "Yes", Conversion.ConversionType.NoConversion, "Lighting schedules identical in PR and BL"));

            row2 = locateLetter("A", workbook().Worksheets["Process Loads"]) + 1;
            entPRLO.Add(new SpreadsheetEntry(4, row2, buildingType.ToString(), Conversion.ConversionType.NoConversion, "Equipment Building Type"));
            entPRLO.Add(new SpreadsheetEntry(5, row2, lightingArea, Conversion.ConversionType.m2_ft2, "Equipment Total Area"));
            entPRLO.Add(new SpreadsheetEntry(6, row2, equipmentPower / lightingArea, Conversion.ConversionType.per_m2_per_ft2, "Equipment Power Density"));
            entPRLO.Add(new SpreadsheetEntry(7, row2, equipmentPower, Conversion.ConversionType.NoConversion, "Equipment Power Total"));
            entPRLO.Add(new SpreadsheetEntry(8, row2, "Yes", Conversion.ConversionType.NoConversion, "Equipment identical in PR and BL"));
        }
        #endregion

        #region Service Water Heating
        /// <summary>
        /// Steps through the array two at a time, pairing items j and j + 1, so the length must be
        /// even. The two-item array from getServiceWaterHeating gives one pass and one count. Each
        /// pass reads eight values from each system in a fixed order.
        /// </summary>
        public void addServiceWaterHeating(HotWater[] systems)
        {
            int row = locateLetter("B", workbook().Worksheets["Service Water Heating"]);
            for (int j = 0; j < systems.Length; j += 2)
            {
                proposedHotWaterSystems++;
                for (int i = 0; i < 2; i++)
                {
                    Array va = new object[]
                    {
                        systems[j + i].inputRating,
                        systems[j + i].efficiency,
                        systems[j + i].storageVolume,
                        systems[j + i].storageTemperature,
                        systems[j + i].peakHotWaterDemand,
                        systems[j + i].heatRecovery,
                        systems[j + i].pumpCount,
                        systems[j + i].pumpPower
                    };
                }
            }
        }
        #endregion

        #region Baseline HVAC

        /// <summary>
        /// Fills the General HVAC rows for the baseline systems, then adds assumption entries for
        /// the system types present. With one baseline type, a single column says "All". Otherwise
        /// the primary column is followed by one column each for a secondary and a no-cooling type
        /// when their values are greater than zero. Example: with both present, the no-cooling
        /// entries land at 29 and 32 and BLSystemTypesCount is 3.
        /// </summary>
        public void AddBaselineGeneralHVAC(TPDImporter BLTI)
        {
            //baseline system definition
            if (BLTI.SingleBaselineType())
            {
                entBLGEHVAC.Add(new SpreadsheetEntry(3, 3, 27, 30, "All", Conversion.ConversionType.NoConversion, "baseline hvac main system parameter"));
                entBLGEHVAC.Add(new SpreadsheetEntry(4, 4, 27, 30, Misc.BaselineSystemTypeToString(BLTI.primaryBLtype), Conversion.ConversionType.NoConversion, "baseline hvac main system type"));
                entBLGEHVAC.Add(new SpreadsheetEntry(6, 6, 27, 30, "All spaces", Conversion.ConversionType.NoConversion, "baseline hvac main system spaces modelled"));
                this.BLSystemTypesCount = 1;
            } else
            {
                int addCol = 0;
                entBLGEHVAC.Add(new SpreadsheetEntry(3, 3, 27, 30, "Primary HVAC System", Conversion.ConversionType.NoConversion, "baseline hvac main system parameter"));
                entBLGEHVAC.Add(new SpreadsheetEntry(4, 4, 27, 30, Misc.BaselineSystemTypeToString(BLTI.primaryBLtype), Conversion.ConversionType.NoConversion, "baseline hvac main system type"));
                if (BLTI.secondaryBLtype > 0)
                {
                    addCol++;
                    entBLGEHVAC.Add(new SpreadsheetEntry(3, 3, 27 + addCol, 30 + addCol, "Other HVAC System", Conversion.ConversionType.NoConversion, "baseline hvac secondary system parameter"));
                    entBLGEHVAC.Add(new SpreadsheetEntry(4, 4, 27 + addCol, 30 + addCol, Misc.BaselineSystemTypeToString(BLTI.secondaryBLtype), Conversion.ConversionType.NoConversion, "baseline hvac secondary system type"));
                    
                }
                if (BLTI.nocoolBLtype > 0)
                {
                    addCol++;
                    entBLGEHVAC.Add(new SpreadsheetEntry(3, 3, 27 + addCol, 30 + addCol, "Other HVAC System", Conversion.ConversionType.NoConversion, "baseline hvac no cooling system parameter"));
                    entBLGEHVAC.Add(new SpreadsheetEntry(4, 4, 27 + addCol, 30 + addCol, Misc.BaselineSystemTypeToString(BLTI.nocoolBLtype), Conversion.ConversionType.NoConversion, "baseline hvac no cooling system type"));
                }
                this.BLSystemTypesCount = addCol+1;
            }

            //known assumptions
            entBLGEHVAC.Add(new SpreadsheetEntry(true, 6, 6, 47, 50, "Yes", Conversion.ConversionType.NoConversion, "Cooling oversize 15pc"));
            // Every assumption entry keeps its two row numbers three apart, matching the 27 and 30
            // pair of the system rows above. A new entry should follow that offset.
            entBLGEHVAC.Add(new SpreadsheetEntry(true, 6, 6, 48, 51, "Yes", Conversion.ConversionType.NoConversion, "Heating oversize 25pc"));
            entBLGEHVAC.Add(new SpreadsheetEntry(true, 6, 6, 50, 53, "Yes", Conversion.ConversionType.NoConversion, "Fans as per G3.1.2.5"));
            entBLGEHVAC.Add(new SpreadsheetEntry(true, 6, 6, 52, 55, "Yes", Conversion.ConversionType.NoConversion, "Fresh air rates match in PR and BL"));

            // Each block is added only when the importer's IncludesSystemType check passes for the
            // listed numbers. The checks are independent, so one baseline can add several blocks.
            if (BLTI.IncludesSystemType(1,4)) entBLGEHVAC.Add(new SpreadsheetEntry(true, 6, 6, 42, 45, "Yes", Conversion.ConversionType.NoConversion, "One system per zone BL 1-4"));
            if (BLTI.IncludesSystemType(5,8)) {
                entBLGEHVAC.Add(new SpreadsheetEntry(true, 6, 6, 43, 46, "Yes", Conversion.ConversionType.NoConversion, "One system per storey BL 5-8"));
                entBLGEHVAC.Add(new SpreadsheetEntry(true, 6, 6, 57, 60, "Yes", Conversion.ConversionType.NoConversion, "VAV temp reset"));
                entBLGEHVAC.Add(new SpreadsheetEntry(true, 6, 6, 60, 63, "Yes", Conversion.ConversionType.NoConversion, "VAV fan part load"));
            }
            if (BLTI.IncludesSystemType(1,8))
            {
                entBLGEHVAC.Add(new SpreadsheetEntry(true, 6, 6, 54, 57, "Yes", Conversion.ConversionType.NoConversion, "Flow size on dT 20F"));
            }
            if (BLTI.IncludesSystemType(9,10)) entBLGEHVAC.Add(new SpreadsheetEntry(true, 6, 6, 55, 58, "Yes", Conversion.ConversionType.NoConversion, "BL 9 and 10 air rate sizing"));
            if (BLTI.IncludesSystemType(2)||BLTI.IncludesSystemType(4)) entBLGEHVAC.Add(new SpreadsheetEntry(true, 6, 6, 56, 59, "Yes", Conversion.ConversionType.NoConversion, "BL 2 and 4 electric heating below 40F"));
            if (BLTI.IncludesSystemType(1) || BLTI.IncludesSystemType(5) || BLTI.IncludesSystemType(7))
            {
                entBLGEHVAC.Add(new SpreadsheetEntry(true, 6, 6, 63, 66, "Yes", Conversion.ConversionType.NoConversion, "Boilers natural draft"));
                entBLGEHVAC.Add(new SpreadsheetEntry(true, 6, 6, 64, 67, "Yes", Conversion.ConversionType.NoConversion, "Hot water supply temp and return temp"));
                entBLGEHVAC.Add(new SpreadsheetEntry(true, 6, 6, 65, 68, "Yes", Conversion.ConversionType.NoConversion, "Hot water supply temp reset with ODB"));
                entBLGEHVAC.Add(new SpreadsheetEntry(true, 6, 6, 66, 69, "Yes", Conversion.ConversionType.NoConversion, "Hot water pump power"));
            }

            if (BLTI.IncludesSystemType(1) || BLTI.IncludesSystemType(5) || BLTI.IncludesSystemType(7) || BLTI.IncludesSystemType(8))
            {
                entBLGEHVAC.Add(new SpreadsheetEntry(true, 6, 6, 67, 70, "Yes", Conversion.ConversionType.NoConversion, "No piping losses modelled"));
            }

            if (BLTI.IncludesSystemType(7) || BLTI.IncludesSystemType(8))
            {
                entBLGEHVAC.Add(new SpreadsheetEntry(true, 6, 6, 68, 71, "Yes", Conversion.ConversionType.NoConversion, "BL chiller quantity and type"));
                entBLGEHVAC.Add(new SpreadsheetEntry(true, 6, 6, 69, 72, "Yes", Conversion.ConversionType.NoConversion, "BL chilled water supply temp"));
                entBLGEHVAC.Add(new SpreadsheetEntry(true, 6, 6, 70, 73, "Yes", Conversion.ConversionType.NoConversion, "BL chilled water supply temp reset"));
                entBLGEHVAC.Add(new SpreadsheetEntry(true, 6, 6, 71, 74, "Yes", Conversion.ConversionType.NoConversion, "BL chilled water pump power"));
                entBLGEHVAC.Add(new SpreadsheetEntry(true, 6, 6, 72, 75, "Yes", Conversion.ConversionType.NoConversion, "BL cooling tower fans"));
                entBLGEHVAC.Add(new SpreadsheetEntry(true, 6, 6, 73, 76, "Yes", Conversion.ConversionType.NoConversion, "BL heat rejection setpoint"));
                entBLGEHVAC.Add(new SpreadsheetEntry(true, 6, 6, 74, 77, "Yes", Conversion.ConversionType.NoConversion, "BL heat rejection reset"));
                entBLGEHVAC.Add(new SpreadsheetEntry(true, 6, 6, 75, 78, "Yes", Conversion.ConversionType.NoConversion, "BL heat rejection pump power"));
            }

        }
        #endregion

        #region Other

        /// <summary>
        /// Scans column A from row 1 and returns the first row whose value equals the given text,
        /// or 0 when none does. Rows.Count covers the whole sheet, so a missing marker costs a full
        /// scan through COM. Every add method repeats this search.
        /// </summary>
        private int locateLetter(string strValue, Microsoft.Office.Interop.Excel.Worksheet wrkSheet)
        {
            for (int row = 1; row <= wrkSheet.Rows.Count; row++)
            {
                // Cell values arrive as dynamic objects. An empty cell gives null, which never
                // equals the text.
                if (wrkSheet.Cells[row, "A"].Value == strValue)
                {
                    return row;
                }
            }
            // When 0 is returned, callers' row offsets count from zero.
            return 0;
        }
        #endregion
    }
}
