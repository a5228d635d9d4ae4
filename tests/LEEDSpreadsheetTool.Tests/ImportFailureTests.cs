/*
 * An import whose baseline90 TPD cannot be read must end with the Import button enabled again, no
 * import controller kept, and the page's Validate returning false so Next is refused.
 */
using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;
using Xunit;

namespace LEEDSpreadsheetTool.Tests
{
    public class ImportFailureTests
    {
        [Fact]
        public void Import_RotatedBaselineThatCannotBeRead_EndsWithTheControlsBackAndNextRefused()
        {
            var dir = Inputs.NewDir();
            var npo = Inputs.MakeProject(dir);
            // Plain text written over the TPD of baseline90 makes reading that document fail.
            File.WriteAllText(Path.Combine(dir, "baseline90.tpd"), "not a systems document");
            var messages = new List<string>();

            var wizard = Inputs.Import(npo, Path.Combine(dir, "out.xlsm"), messages);

            var iuc = (ImportUserControl)wizard.wizardControls[1];
            Assert.True(Inputs.Field<Button>(iuc, "importButton").Enabled);
            Assert.Null(iuc.getTasImportController());
            Assert.False(iuc.Validate());
            wizard.Close();
        }
    }
}
