/*
 * Builds an Excel workbook with SpreadsheetLight from zone and window report results and saves it
 * to a path. Zone results go into the workbook's default sheet, which is renamed. A second sheet
 * is then added for window results. Each sheet has a heading row at the top and one row per result
 * beneath it. Rows are filled left to right through a cell reference passed by ref to the
 * writeNextValue overloads, so the order of the calls fixes the column layout and must match the
 * heading order.
 */
using SpreadsheetLight;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using WindowSunDurationCalculator.Report;

namespace WindowSunDurationCalculator.Export
{
    static class ExcelExporter
    {
        public static void WriteToSpreadsheet(string path, IEnumerable<rptWindowResult> windowResults, IEnumerable<rptZoneResult> zoneResults)
        {
            SLDocument doc = new SLDocument();
            // The zone writes land in the default sheet only because it is still the selected
            // sheet here; if WriteWindowResults ran first, the added window sheet would be
            // selected and the zone rows would go into it.
            WriteZoneResults(doc, zoneResults);
            WriteWindowResults(doc, windowResults);
            // Adding the window sheet left that sheet selected, so the first sheet, the renamed
            // Zone Results one, is selected again before saving.
            doc.SelectWorksheet(doc.GetWorksheetNames().First());
            doc.SaveAs(path);
        }

        private static void WriteWindowResults(SLDocument doc, IEnumerable<rptWindowResult> windowResults)
        {
            // AddWorksheet leaves the new sheet selected, so the heading and value writes that
            // follow go into it.
            doc.AddWorksheet("Window Results");
            WriteWindowResultsHeadings(doc);
            WriteWindowResultValues(doc, windowResults);
        }

        private static void WriteWindowResultValues(SLDocument doc, IEnumerable<rptWindowResult> windowResults)
        {
            // Values start one line below the top-left heading cell, so the first result fills row
            // 2 and each later result fills the next row down.
            var curCell = NineDigit.SpreadsheetLightExtensions.CellReference.TopLeft.NextLine();
            foreach (var result in windowResults)
            {
                WriteWindowResult(doc, ref curCell, result);
                // Once a result has used its columns, the reference moves back to the first column
                // of the following row; after nine window values the cursor sits in column ten,
                // and it is reset to column one of the next row.
                curCell = curCell.StartOfNextLine();
            }
        }

        private static void WriteWindowResult(SLDocument doc, ref NineDigit.SpreadsheetLightExtensions.CellReference curCell, rptWindowResult result)
        {
            // The nine values fill columns one to nine in the same order as
            // WriteWindowResultsHeadings, and each property's compile-time type picks the string,
            // float or double overload.
            writeNextValue(doc, ref curCell, result.Reference);            //Window Reference;
            writeNextValue(doc, ref curCell, result.TypeName);             //Window Name;
            writeNextValue(doc, ref curCell, result.ZoneName);             //Zone name;
            writeNextValue(doc, ref curCell, result.Area);               //Area;
            writeNextValue(doc, ref curCell, result.Orientation);        //Orientation;
            writeNextValue(doc, ref curCell, result.Inclination);        //Inclination;
            writeNextValue(doc, ref curCell, result.Height);             //Height;
            writeNextValue(doc, ref curCell, result.Level);              //Level;
            writeNextValue(doc, ref curCell, result.SunnyHours);         //Sunny Hours; 
        }

        private static void WriteWindowResultsHeadings(SLDocument doc)
        {
            // Headings begin at the top-left cell and use only row 1; the value rows start below
            // it.
            var curCell = NineDigit.SpreadsheetLightExtensions.CellReference.TopLeft;
            writeNextValue(doc, ref curCell, "Window Reference");
            writeNextValue(doc, ref curCell, "Window Name");
            writeNextValue(doc, ref curCell, "Zone Name");
            writeNextValue(doc, ref curCell, "Area (m²)");       //Area;
            writeNextValue(doc, ref curCell, "Orientation °");   //Orientation;
            writeNextValue(doc, ref curCell, "Inclination °");   //Inclination;
            writeNextValue(doc, ref curCell, "Height");        //Height;
            writeNextValue(doc, ref curCell, "Level");         //Level;
            writeNextValue(doc, ref curCell, "Sunny Hours");   //Sunny Hours;  
        }

        private static void WriteZoneResults(SLDocument doc, IEnumerable<rptZoneResult> zoneResults)
        {
            // A new SLDocument already holds one default sheet, so it is renamed rather than a
            // sheet being added, which leaves the workbook with only the zone and window sheets.
            doc.RenameWorksheet(doc.GetWorksheetNames().First(), "Zone Results");
            WriteZoneResultsHeadings(doc);
            WriteZoneResultValues(doc, zoneResults);
        }

        private static void WriteZoneResultValues(SLDocument doc, IEnumerable<rptZoneResult> zoneResults)
        {
            var curCell = NineDigit.SpreadsheetLightExtensions.CellReference.TopLeft.NextLine();
            foreach (var result in zoneResults)
            {
                WriteZoneResult(doc, ref curCell, result);
                curCell = curCell.StartOfNextLine();
            }
        }

        private static void WriteZoneResult(SLDocument doc, ref NineDigit.SpreadsheetLightExtensions.CellReference curCell, rptZoneResult result)
        {
            // The eight values line up with the eight headings of WriteZoneResultsHeadings, so
            // AreaHorizontal sits under the "Roof (m²)" heading.
            writeNextValue(doc, ref curCell, result.Name);              //Name
            writeNextValue(doc, ref curCell, result.WindowCount);       //Window count
            writeNextValue(doc, ref curCell, result.AreaN);             //Area N
            writeNextValue(doc, ref curCell, result.AreaE);             //Area E
            writeNextValue(doc, ref curCell, result.AreaS);             //Area S
            writeNextValue(doc, ref curCell, result.AreaW);             //Area W
            writeNextValue(doc, ref curCell, result.AreaHorizontal);    //Area Horizontal
            writeNextValue(doc, ref curCell, result.SunnyHours);        //Sunny hours
        }

        private static void WriteZoneResultsHeadings(SLDocument doc)
        {
            var curCell = NineDigit.SpreadsheetLightExtensions.CellReference.TopLeft;
            writeNextValue(doc, ref curCell, "Zone Name");
            writeNextValue(doc, ref curCell, "# Windows");
            writeNextValue(doc, ref curCell, "N (m²)");
            writeNextValue(doc, ref curCell, "E (m²)");
            writeNextValue(doc, ref curCell, "S (m²)");
            writeNextValue(doc, ref curCell, "W (m²)");
            writeNextValue(doc, ref curCell, "Roof (m²)");
            writeNextValue(doc, ref curCell, "Sunny Hours");
        }

        /// <summary>
        /// Each overload writes one value at the current cell and then moves the caller's reference
        /// one column to the right; this is why the reference is passed by ref.
        /// </summary>
        private static void writeNextValue(SLDocument doc, ref NineDigit.SpreadsheetLightExtensions.CellReference curCell, string value) {
            doc.SetCellValue(curCell, value);
            curCell = curCell.NextColumn();
        }
        private static void writeNextValue(SLDocument doc, ref NineDigit.SpreadsheetLightExtensions.CellReference curCell, float value) {
            // Formatting with the invariant culture gives a point as the decimal separator
            // whatever the machine's regional settings, and SetCellValueNumeric stores the text as
            // a numeric cell rather than as text.
            doc.SetCellValueNumeric(curCell, value.ToString(CultureInfo.InvariantCulture));
            curCell = curCell.NextColumn();
        }

        private static void writeNextValue(SLDocument doc, ref NineDigit.SpreadsheetLightExtensions.CellReference curCell, double value) {
            doc.SetCellValueNumeric(curCell, value.ToString(CultureInfo.InvariantCulture));
            curCell = curCell.NextColumn();
        }
    }
}
