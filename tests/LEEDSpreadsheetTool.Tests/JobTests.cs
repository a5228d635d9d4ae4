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
            Assert.Equal(10.0, (double)Value(c.entLI, "Lighting Power Density 1"), 6);
            Assert.Equal("Office IC", Value(c.entSC, "Schedule 1 Name"));
            Assert.Equal(3650.0, (double)Value(c.entSC, "Schedule 1 Interior Lighting"), 6);
            Assert.Equal(30.0, (double)Value(c.entPRFE, "Above Grade Wall Area South"));
            Assert.Equal(10.0, (double)Value(c.entPRFE, "Proposed Vertical Glazing Area South"));
            Assert.Equal("System 5 - Packaged VAV with Reheat", Value(c.entBLGEHVAC, "baseline hvac main system type"));
            Assert.Equal(8760.0, (double)Value(c.entPEOU, "Proposed Lighting"), 3);
            Assert.Equal(9200.0, (double)Value(c.entPEOU, "Baseline 180 Lighting"), 3);
            wizard.Close();
        }
    }
}
