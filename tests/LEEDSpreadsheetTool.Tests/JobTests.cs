/*
 * Each test builds a project and its documents in a fresh temporary folder with
 * Inputs.MakeProject, then drives the wizard through Inputs.Import and, for writing, Inputs.Write,
 * with message boxes closed and their text collected in messages. Import results are checked on
 * the entry lists of the import page's controller, and written results on cells of the saved
 * workbook read back with ClosedXML.
 */
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using ClosedXML.Excel;
using Xunit;

namespace LEEDSpreadsheetTool.Tests
{
    /// <summary>Each job once from the wizard, on a project and documents made here.</summary>
    public class JobTests
    {
        /// <summary>
        /// Single throws unless exactly one entry has the description, so a missing or duplicated
        /// entry fails the test.
        /// </summary>
        private static object Value(List<SpreadsheetEntry> entries, string description)
        {
            return entries.Single(e => e.description == description).getWriteValue(true);
        }

        [Fact]
        public void Import_FillsTheEntriesFromProjectModelsAndResults()
        {
            var dir = Inputs.NewDir();
            var npo = Inputs.MakeProject(dir);
            var messages = new List<string>();

            var wizard = Inputs.Import(npo, Path.Combine(dir, "out.xlsm"), messages);

            Assert.Empty(messages);
            Assert.True(wizard.wizardControls[1].Validate());
            var c = ((ImportUserControl)wizard.wizardControls[1]).getTasImportController();
            Assert.Equal("Office-Enclosed", Value(c.entLI, "Lighting Space Type 1"));
            Assert.Equal(100.0, (double)Value(c.entLI, "Lighting Space Type Area 1"));
            // The 1000 W lighting gain from MakeTsd over the 100 m2 floor gives 10 W/m2, compared
            // to six decimal places.
            Assert.Equal(10.0, (double)Value(c.entLI, "Lighting Power Density 1"), 6);
            Assert.Equal("Office IC", Value(c.entSC, "Schedule 1 Name"));
            // Lighting is on from 8 to 18 h, 10 hours on each of the 365 days in 8760 hours: 10 ×
            // 365 = 3650.
            Assert.Equal(3650.0, (double)Value(c.entSC, "Schedule 1 Interior Lighting"), 6);
            Assert.Equal(40.0, (double)Value(c.entPRFE, "Above Grade Wall Area South"));   // wall and window
            Assert.Equal(10.0, (double)Value(c.entPRFE, "Proposed Vertical Glazing Area South"));
            // Only baseline0's TPD is full, and it stores system type 5 under AshraeSystemType for
            // AHU-1.
            Assert.Equal("System 5 - Packaged VAV with Reheat", Value(c.entBLGEHVAC, "baseline hvac main system type"));
            // The proposed TPD is given 8760 kWh of lighting, which Consumption spreads as 1 kWh
            // per hour.
            Assert.Equal(8760.0, (double)Value(c.entPEOU, "Proposed Lighting"), 3);
            // Baselines 90, 180 and 270 get 9100, 9200 and 9300 kWh of lighting, so baseline 180
            // reads 9200.
            Assert.Equal(9200.0, (double)Value(c.entPEOU, "Baseline 180 Lighting"), 3);
            wizard.Close();
        }
    
        [Fact]
        public void Write_PutsTheEntriesIntoTheCopyOfTheTemplate()
        {
            var dir = Inputs.NewDir();
            var npo = Inputs.MakeProject(dir);
            var messages = new List<string>();
            // The path has no extension, yet the test reads the written workbook back from
            // out.xlsm.
            var wizard = Inputs.Import(npo, Path.Combine(dir, "out"), messages);

            Inputs.Write(wizard, messages);

            using (var wb = new XLWorkbook(Path.Combine(dir, "out.xlsm")))
            {
                // Tower is the name of Tower.npo, and 5A comes from ClimateZone.CZ5A.
                Assert.Equal("Tower", wb.Worksheet("General Information").Cell(8, 5).GetString());
                Assert.Equal("5A", wb.Worksheet("General Information").Cell(48, 3).GetString());
                Assert.Equal(100.0, wb.Worksheet("General Information").Cell(23, 6).GetDouble());
                Assert.Equal(40.0, wb.Worksheet("Shading and Fenestration").Cell(23, 6).GetDouble());   // south wall and window
                Assert.Equal("Office IC", wb.Worksheet("Schedules").Cell(11, 3).GetString());
                Assert.Equal("Office-Enclosed", wb.Worksheet("Lighting").Cell(41, 3).GetString());
                Assert.Equal(2.0, wb.Worksheet("Lighting").Cell(21, 26).GetDouble());        // space-by-space
                // The roof layer's width of 0.2 m shows as 200mm after the construction name.
                Assert.Equal("Roof con, 200mm Roof con layer", wb.Worksheet("Opaque Assemblies").Cell(31, 8).GetString());
                Assert.Equal(8760.0, wb.Worksheet("Performance_Outputs_1").Cell(171, 8).GetDouble(), 3);
                // 9100 is the lighting given to baseline90 alone.
                Assert.Equal(9100.0, wb.Worksheet("Performance_Outputs_1").Cell(97, 8).GetDouble(), 3);
                Assert.Equal("System 5 - Packaged VAV with Reheat", wb.Worksheet("Air-Side HVAC").Cell(11, 11).GetString());
            }
            // the template stays as shipped
            using (var t = new XLWorkbook(Inputs.Template()))
                Assert.True(t.Worksheet("Lighting").Cell(41, 3).IsEmpty());
            wizard.Close();
        }

        [Fact]
        public void Write_ThatThrows_UnlocksTheScreenAndClosesTheWorkbook()
        {
            var dir = Inputs.NewDir();
            var template = Path.Combine(dir, "template.xlsx");
            using (var t = new XLWorkbook(Inputs.Template()))
            {
                t.Worksheet("General HVAC").Delete();   // a workbook without one of the written sheets
                t.SaveAs(template);
            }
            var messages = new List<string>();
            // Import runs on the trimmed copy, and the missing sheet is met when Write fills the
            // workbook.
            var wizard = Inputs.Import(Inputs.MakeProject(dir), Path.Combine(dir, "out.xlsm"), messages, template: template);

            Inputs.Write(wizard, messages);

            // Page 2 is the output page reached by Write's first Next, and the wizard stays there
            // when the second Next fails.
            Assert.Equal(2, wizard.wizardForm1.PageIndex);
            Assert.Contains(messages, m => m.Contains("General HVAC"));   // the error is shown
            // After the failure Excel is interactive again and holds no open workbook.
            Assert.True(Misc.ExcelApp.Interactive);
            Assert.Equal(0, Misc.ExcelApp.Workbooks.Count);
            wizard.Close();
        }

        [Fact]
        public void Summary_ListsWhatWasWritten()
        {
            var dir = Inputs.NewDir();
            var messages = new List<string>();
            var wizard = Inputs.Import(Inputs.MakeProject(dir), Path.Combine(dir, "out.xlsm"), messages);
            Inputs.Write(wizard, messages);

            // Next moves on to the summary when the written workbook could be opened for the user; without a
            // desktop file opener (as here) the page is set up as the wizard's Next would
            if (wizard.wizardForm1.PageIndex != 3)
                typeof(Wizard).GetMethod("InitPage", BindingFlags.NonPublic | BindingFlags.Instance)
                    .Invoke(wizard, new object[] { wizard.wizardForm1.Pages[3] });

            // The summary page's private text box holds what the write reported, one line each.
            var lines = Inputs.Field<System.Windows.Forms.TextBox>(wizard.wizardControls[3], "tbSummary").Lines;
            Assert.Contains("Wrote Lighting", lines);
            Assert.Contains("Wrote Performance Outputs", lines);
            Assert.EndsWith("Finished writing data to workbook.", lines.Last());
            wizard.Close();
        }
    }
}
