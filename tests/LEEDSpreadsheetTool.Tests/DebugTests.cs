using System.Collections.Generic;
using System.IO;
using Xunit;
namespace LEEDSpreadsheetTool.Tests
{
    public class DebugTests
    {
        [Fact]
        public void Debug()
        {
            var dir = Inputs.NewDir();
            var npo = Inputs.MakeProject(dir);
            LEEDSpreadsheetTool.Properties.Settings.Default.v2009path = Inputs.Template();
            var wizard = new Wizard();
            var iuc = (ImportUserControl)wizard.wizardControls[1];
            var c = new TasImportController(npo, 0, 0, Path.Combine(dir, "o.xlsm"));
            var messages = new List<string>();
            bool ok = false;
            Inputs.Run(() => {
            try { ok = c.fullImport(iuc); }
            catch (System.Exception e) { System.Console.WriteLine("DEBUG " + e); }
            }, messages);
            System.Console.WriteLine("DEBUG " + ok + " " + string.Join(" / ", messages));
        }
    }
}
