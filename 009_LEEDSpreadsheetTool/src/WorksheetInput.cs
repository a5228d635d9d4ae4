/*
 * Fills named worksheets of an open Excel workbook with data held by the import controller, using
 * Excel interop and macros stored in the workbook. writeCheckedTopics is the entry point: it first
 * grows each table by running the workbook's row and column macros, with the needed size found by
 * counting blank rows under a marker cell. It then writes each selected topic cell by cell and
 * finishes with a few fixed cells. The controller's isV4 flag picks one of two cell layouts
 * throughout. Every step appends a line to a shared log list and raises MessageLogged.
 */
using Microsoft.Office.Interop.Excel;
using System;
using System.Collections.Generic;
using Excel = Microsoft.Office.Interop.Excel;

namespace LEEDSpreadsheetTool
{
    public class WorksheetInput
    {
        /// <summary>
        /// Taken from Misc.TheBook when the object is built, so every write goes to whichever
        /// workbook that property held at that moment.
        /// </summary>
        private Microsoft.Office.Interop.Excel.Workbook wkBook;
        private TasImportController controller;
        /// <summary>
        /// Keeps every logged line in order for getSummaryStrings; some lines carry a "HH:mm:ss - "
        /// prefix and the per-topic "Wrote ..." lines do not.
        /// </summary>
        private List<string> summaryStrings;

        public event MessageLoggedEventHandler MessageLogged;

        public WorksheetInput(TasImportController tic)
        {
            this.wkBook = Misc.TheBook;
            this.controller = tic;
            this.summaryStrings = new List<string>();
        }

        /// <summary>
        /// Sets the lighting method selector on the Lighting sheet, column 26, at row 24 for the v4
        /// layout and row 21 otherwise. Space-by-space writes 2 and any other method writes 1. It
        /// also fills two fixed cells on Process Loads.
        /// </summary>
        private void MiscInputs()
        {
            int miscRow = controller.isV4() ? 24 : 21;
            if (controller.lightingCalculationmethod == NPOData.LightingMethod.SpaceBySpaceMethod)
            {
                this.wkBook.Worksheets["Lighting"].Cells[miscRow, 26] = 2;
            }
            else
            {
                this.wkBook.Worksheets["Lighting"].Cells[miscRow, 26] = 1;
            }
            this.wkBook.Worksheets["Process Loads"].Cells[16, 13] = "FALSE";
            this.wkBook.Worksheets["Process Loads"].Cells[16, 14] = "TRUE";
        }

        /// <summary>
        /// Records the message and forwards the same text to subscribers, if there are any.
        /// </summary>
        private void LogMessage(String message)
        {
            this.summaryStrings.Add(message);
            if (MessageLogged != null)
            {
                this.MessageLogged(message);
            }
        }

        /// <summary>
        /// Rows and columns must exist before data is written, so a failure there stops the run
        /// before any cell is touched. Topics are then written in the order given. Names not
        /// matched by the switch are skipped without a message. The first topic that fails returns
        /// false, which leaves the later topics and MiscInputs unwritten.
        /// </summary>
        public bool writeCheckedTopics(List<String> checkedItems)
        {
            this.LogMessage(this.getMessageSummaryString("Starting to write data to workbook."));
            if (!this.addAllAdditionalRowsAndColumns())
                return false;
            // Runs the workbook's unlocksheets macro so the topic writes below can change the
            // sheets.
            this.wkBook.Application.Run("unlocksheets");
            foreach (string item in checkedItems)
            {
                switch (item)
                {
                    case "General Information":
                        if (!this.WriteGeneralInformation())
                            return false;
                        break;
                    case "Schedules":
                        if (!this.writeTopic("Schedules", this.controller.entSC, "Schedules"))
                            return false;
                        break;
                    case "Proposed Opaque Assemblies":
                        if (!this.writeTopic("Opaque Assemblies", this.controller.entPROPAS, "Proposed Opaque Assemblies"))
                            return false;
                        break;
                    case "Baseline Opaque Assemblies":
                        if (!this.writeTopic("Opaque Assemblies", this.controller.entBLOPAS, "Baseline Opaque Assemblies"))
                            return false;
                        break;
                    case "Proposed Fenestration":
                        if (!this.writeTopic("Shading and Fenestration", this.controller.entPRFE, "Proposed Fenestration"))
                            return false;
                        break;
                    case "Baseline Fenestration":
                        if (!this.writeTopic("Shading and Fenestration", this.controller.entBLFE, "Baseline Fenestration"))
                            return false;
                        break;
                    case "Lighting":
                        if (!this.writeTopic("Lighting", this.controller.entLI, "Lighting"))
                            return false;
                        break;
                    case "Process Loads":
                        if (!this.writeTopic("Process Loads", this.controller.entPRLO, "Process Loads"))
                            return false;
                        break;
                    case "Baseline General HVAC":
                        if (!this.writeTopic("General HVAC", this.controller.entBLGEHVAC, "Baseline General HVAC"))
                            return false;
                        break;
                    case "Baseline Airside HVAC":
                        // The log text differs from the checked item name here and below, for
                        // example "Baseline Air Side HVAC" for the item "Baseline Airside HVAC".
                        if (!this.writeTopic("Air-Side HVAC", this.controller.entBLASHVAC, "Baseline Air Side HVAC"))
                            return false;
                        break;
                    case "Baseline Waterside HVAC":
                        if (!this.writeTopic("Water-Side HVAC", this.controller.entBLWSHVAC, "Baseline Water Side HVAC"))
                            return false;
                        break;
                    case "Performance Outputs":
                        if (!this.writeTopic("Performance_Outputs_1", this.controller.entPEOU, "Performance Outputs"))
                            return false;
                        break;
                }
            }
            this.MiscInputs();
            this.LogMessage(this.getMessageSummaryString("Finished writing data to workbook."));
            return true;
        }

        /// <summary>
        /// Each entry holds two cell positions, one for each layout. Entries marked as assumptions
        /// are skipped unless the controller includes assumptions. The value is formatted by the
        /// entry for SI or IP units. A "Wrote" line is logged whenever the list is non-empty, even
        /// if every entry was skipped. The method returns true once the loop ends.
        /// </summary>
        public bool writeTopic(string sheetString, List<SpreadsheetEntry> entries, string reptMsg)
        {
            Excel.Worksheet wrkSheet = this.wkBook.Worksheets[sheetString] as Excel.Worksheet;
            foreach (var entry in entries)
            {
                if (entry.isAssumption && !this.controller.includeAssumptions) continue;

                if (this.controller.isV4())
                {
                    wrkSheet.Cells[entry.rowv4, entry.columnv4] = entry.getWriteValue(this.controller.SIunits());
                }
                else
                {
                    wrkSheet.Cells[entry.rowv2009, entry.columnv2009] = entry.getWriteValue(this.controller.SIunits());
                }
            }

            if (entries.Count > 0)
            {
                this.LogMessage("Wrote " + reptMsg);
            }

            return true;
        }

        /// <summary>
        /// Turns the climate zone enum into the code written to the workbook, such as CZ4A giving
        /// "4A" and CZ8 giving "8". Any other value gives an empty string.
        /// </summary>
        private string ClimateZoneToString(NPOData.ClimateZone cz)
        {
            switch (cz)
            {
                case NPOData.ClimateZone.CZ1A:
                    return ("1A");
                case NPOData.ClimateZone.CZ1B:
                    return ("1B");
                case NPOData.ClimateZone.CZ2A:
                    return ("2A");
                case NPOData.ClimateZone.CZ2B:
                    return ("2B");
                case NPOData.ClimateZone.CZ3A:
                    return ("3A");
                case NPOData.ClimateZone.CZ3B:
                    return ("3B");
                case NPOData.ClimateZone.CZ3C:
                    return ("3C");
                case NPOData.ClimateZone.CZ4A:
                    return ("4A");
                case NPOData.ClimateZone.CZ4B:
                    return ("4B");
                case NPOData.ClimateZone.CZ4C:
                    return ("4C");
                case NPOData.ClimateZone.CZ5A:
                    return ("5A");
                case NPOData.ClimateZone.CZ5B:
                    return ("5B");
                case NPOData.ClimateZone.CZ5C:
                    return ("5C");
                case NPOData.ClimateZone.CZ6A:
                    return ("6A");
                case NPOData.ClimateZone.CZ6B:
                    return ("6B");
                case NPOData.ClimateZone.CZ7A:
                    return ("7A");
                case NPOData.ClimateZone.CZ7B:
                    return ("7B");
                case NPOData.ClimateZone.CZ8:
                    return ("8");
                default:
                    return ("");
            }
        }

        /// <summary>
        /// Writes the project header cells. Areas come from the controller in square metres and are
        /// written as they are in SI mode; in IP mode they are converted to square feet. The
        /// standard name in cell (44, 3) follows the layout flag. Any exception is caught and
        /// reported as false with no log line.
        /// </summary>
        public bool WriteGeneralInformation()
        {
            try
            {
                Excel.Worksheet wrkSheet = this.wkBook.Worksheets["General Information"] as Excel.Worksheet;
                String standardName = "";
                wrkSheet.Cells[8, 5] = controller.GetProjectName();
                wrkSheet.Cells[46, 3] = controller.weatherFileName;
                wrkSheet.Cells[42, 3] = "Other";
                wrkSheet.Cells[42, 17] = "EDSL Tas v9.5.7 (www.edsl.net)";
                wrkSheet.Cells[48, 3] = ClimateZoneToString(controller.ClimateZone);
                if (controller.SIunits())
                {
                    wrkSheet.Cells[12, 6] = "SI units";
                    wrkSheet.Cells[23, 6] = controller.GetConditionedArea() as object;
                    wrkSheet.Cells[25, 6] = controller.GetUnconditionedArea() as object;
                }
                else
                {
                    wrkSheet.Cells[12, 6] = "IP units";
                    wrkSheet.Cells[23, 6] = Conversion.Convert(controller.GetConditionedArea(), Conversion.ConversionType.m2_ft2);
                    wrkSheet.Cells[25, 6] = Conversion.Convert(controller.GetUnconditionedArea(), Conversion.ConversionType.m2_ft2);
                }
                if (controller.isV4())
                {
                    standardName = "ASHRAE 90.1 2010 Appendix G";
                }
                else
                {
                    standardName = "ASHRAE 90.1 2007 Appendix G";
                }
                wrkSheet.Cells[44, 3] = standardName;
                this.LogMessage("Wrote General Information");
                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }

        /// <summary>
        /// Scans column A from row 1 up to row 10000 at most, looking for the first cell equal to
        /// strValue. It then counts the run of empty cells directly below. For example, a marker in
        /// row 3 with rows 4 and 5 empty and row 6 filled gives 2. If the marker is not found, the
        /// result is 0.
        /// </summary>
        public int countRows(String strValue, Microsoft.Office.Interop.Excel.Worksheet wrkSheet)
        {
            int rowCount = 0;
            int totalRows = wrkSheet.Rows.Count;
            if (totalRows > 10000)
            {
                totalRows = 10000;
            }

            for (int i = 1; i <= totalRows; i++)
            {
                if (wrkSheet.Cells[i, "A"].Value == strValue)
                {
                    while (wrkSheet.Cells[i + rowCount + 1, "A"].Value == null)
                    {
                        rowCount++;
                    }
                    return rowCount;
                }
            }
            return 0;
        }

        /// <summary>
        /// Only positive counts do anything. The sheet is activated, and the workbook's addRow
        /// macro receives the marker text and the count.
        /// </summary>
        public void addRows(String strValue, long numberOfRows, Microsoft.Office.Interop.Excel.Worksheet wrkSheet)
        {
            if (numberOfRows > 0)
            {
                this.LogMessage(this.getAddRowSummaryString(numberOfRows, wrkSheet.Name));
                wrkSheet.Activate();
                Misc.ExcelApp.Run("addRow", strValue, numberOfRows); //add the rows after the correct string.
                // Runs again after each macro call so the sheets stay unlocked and the screen
                // frozen for the writes that follow.
                this.lockScreen();
            }
        }

        /// <summary>
        /// Adds only the shortfall between the rows needed and the blank rows already under the
        /// marker. For example, needing 5 rows with 3 blank ones present adds 2. If 3 rows are
        /// needed and 4 exist, the difference is negative and addRows does nothing. A need of zero
        /// or less returns before the sheet is scanned.
        /// </summary>
        private void AddSomeRows(int intRowsToAdd, string strToFind, string strWorksheetName)
        {
            if (intRowsToAdd <= 0) return;
            this.addRows(strToFind, intRowsToAdd - countRows(strToFind, wkBook.Worksheets[strWorksheetName]), wkBook.Worksheets[strWorksheetName]);
        }

        public Boolean addAllAdditionalRowsAndColumns()
        {
            this.LogMessage(this.getMessageSummaryString("Starting to add additional rows and columns."));
            try
            {

                // The schedule table is sized to three fewer than the number of schedules, so 5
                // schedules ask for 2 rows.
                AddSomeRows(controller.scheduleCount.Length - 3, "A", "Schedules");
                AddSomeRows(controller.proposedRoofConstructionCount, "A", "Opaque Assemblies");
                // On Opaque Assemblies the markers "A" to "F" in column A mark separate tables,
                // one for each construction type.
                AddSomeRows(controller.proposedExternalWallConstructionCount, "B", "Opaque Assemblies");
                AddSomeRows(controller.proposedBelowGradeConstructionCount, "C", "Opaque Assemblies");
                AddSomeRows(controller.proposedExposedFloorConstructionCount, "D", "Opaque Assemblies");
                AddSomeRows(controller.proposedSlabOnGradeConstructionCount, "E", "Opaque Assemblies");
                AddSomeRows(controller.proposedOpaqueDoorsConstructionCount, "F", "Opaque Assemblies");
                AddSomeRows(controller.proposedVerticalGlazingStatisticsCount, "A", "Shading and Fenestration");
                AddSomeRows(controller.proposedHorizontalGlazingStatisticsCount, "B", "Shading and Fenestration");
                AddSomeRows(controller.proposedLightingCount, "B", "Lighting");
                AddSomeRows(controller.proposedEquipmentCount, "B", "Process Loads");
                // The sheet is activated first so it is the active sheet when the AddSpaceBaseline
                // macro runs. The macro is run twice, which is logged as 2 columns.
                this.wkBook.Worksheets["Air-Side HVAC"].Activate();
                this.wkBook.Application.Run("AddSpaceBaseline");
                this.wkBook.Application.Run("AddSpaceBaseline");
                this.LogMessage(this.getAddColumnSummaryString(2, "Air-Side HVAC"));
                this.lockScreen();
            }
            catch (Exception)
            {
                return (false);
            }
            return (true);
        }

        /// <summary>
        /// Unlocks the sheets, then turns off user input, screen redraw, alert dialogs and event
        /// handlers so macros and writes run without prompts.
        /// </summary>
        public void lockScreen()
        {
            this.wkBook.Application.Run("unlocksheets");
            this.wkBook.Application.Interactive = false;
            this.wkBook.Application.ScreenUpdating = false;
            this.wkBook.Application.DisplayAlerts = false;
            this.wkBook.Application.EnableEvents = false;
        }

        /// <summary>
        /// Reverses lockScreen in the opposite order, restoring the four application settings and
        /// then running the locksheets macro.
        /// </summary>
        public void unlockScreen()
        {
            this.wkBook.Application.Interactive = true;
            this.wkBook.Application.ScreenUpdating = true;
            this.wkBook.Application.DisplayAlerts = true;
            this.wkBook.Application.EnableEvents = true;
            this.wkBook.Application.Run("locksheets");
        }

        /// <summary>
        /// Returns a new array, so later log lines do not appear in an array already handed out.
        /// </summary>
        public String[] getSummaryStrings()
        {
            return this.summaryStrings.ToArray();
        }

        /// <summary>
        /// Builds a log line with a 24-hour timestamp, for example "14:05:09 - Added 2 rows to
        /// Sheet - Lighting.".
        /// </summary>
        public String getAddRowSummaryString(long number, String name)
        {
            return (System.DateTime.Now.ToString("HH:mm:ss") + " - Added " + number.ToString() + " rows to Sheet - " + name + ".");
        }

        public String getAddColumnSummaryString(long number, String name)
        {
            return (System.DateTime.Now.ToString("HH:mm:ss") + " - Added " + number.ToString() + " columns to Sheet - " + name + ".");
        }

        /// <summary>
        /// Adds only the 24-hour timestamp and a dash to the message, as in "14:05:09 - Starting to
        /// write data to workbook.".
        /// </summary>
        public String getMessageSummaryString(String message)
        {
            return (System.DateTime.Now.ToString("HH:mm:ss") + " - " + message);
        }
    }
}
