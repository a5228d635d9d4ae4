/*
 * Runs the spreadsheet import on projects built by the Inputs helper and checks the entry lists of
 * the import controller taken from the wizard's second page. The first three tests go through
 * Inputs.Import with a list that collects what the import reports. The last test opens a
 * glazing-only building file directly with TBDImporter. Value finds one entry by its description
 * and returns the value the import would write.
 */
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Xunit;

namespace LEEDSpreadsheetTool.Tests
{
    /// <summary>The rules and error paths the import rests on.</summary>
    public class RuleTests
    {
        /// <summary>
        /// Single throws when no entry or more than one has the description, so a missing or
        /// duplicated row also fails the test. With true the value comes back in the units of the
        /// 150 m2 area check; false gives the IP figure, as the square-feet check shows.
        /// </summary>
        private static object Value(List<SpreadsheetEntry> entries, string description)
        {
            return entries.Single(e => e.description == description).getWriteValue(true);
        }

        [Fact]
        public void Import_MissingLinkedFile_IsNamedAndNextRefused()
        {
            var dir = Inputs.NewDir();
            var npo = Inputs.MakeProject(dir);
            // MakeProject writes this linked file, so deleting it leaves the project pointing at a
            // file that is no longer there.
            File.Delete(Path.Combine(dir, "baseline90.tpd"));
            var messages = new List<string>();

            var wizard = Inputs.Import(npo, Path.Combine(dir, "out.xlsm"), messages);

            Assert.Contains(messages, m => m.Contains("baseline90.tpd not found."));
            // A failed import leaves the page without a controller, and that is what stops the
            // wizard going on.
            Assert.Null(((ImportUserControl)wizard.wizardControls[1]).getTasImportController());
            Inputs.Run(() => wizard.wizardForm1.PerformNext(), messages);
            // The index is still 1 after Next, so the page refused to leave; the message checked
            // next says why.
            Assert.Equal(1, wizard.wizardForm1.PageIndex);
            Assert.Contains(messages, m => m.Contains("No data has been imported yet."));
            wizard.Close();
        }

        [Fact]
        public void Import_SingleSmallSystemBaseline_PromotedToPrimaryWithClimateEconomiserLimit()
        {
            var dir = Inputs.NewDir();
            var npo = Inputs.MakeProject(dir);
            Inputs.MakeBaselineTpd(Path.Combine(dir, "baseline0.tpd"), 9000, true, 3);
            var messages = new List<string>();

            var wizard = Inputs.Import(npo, Path.Combine(dir, "out.xlsm"), messages);

            var c = ((ImportUserControl)wizard.wizardControls[1]).getTasImportController();
            Assert.Equal(1, c.BLSystemTypesCount);
            Assert.Equal("All", Value(c.entBLGEHVAC, "baseline hvac main system parameter"));
            Assert.Equal("System 3 - PSZ-AC", Value(c.entBLASHVAC, "system type"));
            Assert.Equal("70", Value(c.entBLASHVAC, "Economiser high-limit shutoff - value"));     // climate zone 5A
            Assert.Equal("Constant Volume", Value(c.entBLASHVAC, "fan control"));
            Assert.Contains(c.entBLGEHVAC, e => e.description == "One system per zone BL 1-4");
            Assert.DoesNotContain(c.entBLGEHVAC, e => e.description == "VAV temp reset");
            wizard.Close();
        }

        [Fact]
        public void Import_ZonesOfTwoSpaceTypes_TwoLightingRowsAndAreasBySpaceType()
        {
            var dir = Inputs.NewDir();
            var npo = Inputs.MakeProject(dir, twoZones: true);
            var messages = new List<string>();

            var wizard = Inputs.Import(npo, Path.Combine(dir, "out.xlsm"), messages, units: 1);

            var c = ((ImportUserControl)wizard.wizardControls[1]).getTasImportController();
            Assert.Equal(2, c.proposedLightingCount);
            Assert.Equal("Active Storage", Value(c.entLI, "Lighting Space Type 2"));
            // 100 conditioned (office) plus 50 unconditioned (store) gives 150.
            Assert.Equal(150.0, (double)Value(c.entLI, "Lighting Building Area"));
            // 2000 W over 150 m2
            Assert.Equal(2000.0 / 150, (double)Value(c.entLI, "Lighting Building Power Density"), 6);
            // IP: square feet and W per square foot
            var area = c.entLI.Single(e => e.description == "Lighting Building Area");
            // 150 m2 times 10.7639104 square feet per m2 is about 1614.59.
            Assert.Equal(150 * 10.7639104, (double)area.getWriteValue(false), 3);
            // office conditioned, store unconditioned
            Assert.Equal(100.0, c.GetConditionedArea());
            Assert.Equal(50.0, c.GetUnconditionedArea());
            // Only the store is unconditioned, which fills the unconditioned block range; there is
            // no semi-heated zone, so that range stays empty.
            Assert.Equal("1 to 5", Value(c.entBLFE, "range unconditioned thermal blocks"));
            Assert.Equal("", Value(c.entBLFE, "range semi-heated thermal blocks"));
            Assert.Equal("Yes", Value(c.entBLOPAS, "Assemblies between conditioned and unconditioned or semiheated"));
            wizard.Close();
        }

        [Fact]
        public void VerticalGlazing_FirstBuildingElement_IsListed()
        {
            var file = Path.Combine(Inputs.NewDir(), "glazed.tbd");
            var doc = new TBD.TBDDocument();
            doc.create(file);
            var glass = doc.Building.AddConstruction(null);
            glass.name = "Glass con";
            glass.AddMaterial().width = 0.01f;
            var be = doc.Building.AddBuildingElement();
            be.name = "Window-pane"; be.BEType = (int)TBD.BuildingElementType.GLAZING;
            be.AssignConstruction(glass);
            // Saved and closed before TBDImporter opens the same file from disk.
            doc.save(); doc.close();
            var tbd = new TBDImporter(file);
            Assert.True(tbd.TBDImport());

            // Assert.Single demands exactly one glazing row, whose name joins the element name and
            // its construction's name with a newline.
            Assert.Equal("Window-pane\nConstruction:Glass con", Assert.Single(tbd.getVerticalGlazingValues()).buildingElementName);
        }
    }
}
