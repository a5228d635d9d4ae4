/*
 * Tests how scripts are compiled. csScriptFactory builds a Roslyn Script whose globals are a
 * ScriptArgs, ReferenceImportManager supplies the metadata references the script compiles against,
 * and TasTypeLibraries finds the interop assembly for each extension. Running a script shows the
 * globals and the default imports at work, and compiling a bad script reports its errors as
 * diagnostics. The interop path is looked up from a registered server first and from the current
 * folder otherwise.
 */
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Microsoft.CodeAnalysis;
using Microsoft.CodeAnalysis.Scripting;
using Microsoft.Win32;
using TasGenComm.RefImportManager;
using TasGenComm.TasFiles;
using Xunit;

namespace TasGenComm.Tests
{
    public class ScriptFactoryTests
    {
        [Fact]
        public async System.Threading.Tasks.Task ScriptRunsAgainstItsGlobals()
        {
            // The script can use Path without a namespace because System.IO is among the default
            // imports.
            Script script = csScriptFactory.CreateCSSCript(
                "ScriptOutput.SetValue(\"Twice\", Misc * 2);\n" +
                "Path.GetFileName(\"a/b.txt\") + \":\" + (Variables[\"x\"].VariableValue + Misc)");
            var args = new ScriptArgs
            {
                Misc = 1.5,
                Variables = new Dictionary<string, TasVariable> { { "x", new TasVariable("x", 2.0) } }
            };

            // Traced: Misc is 1.5 and x is 2.0, so the script returns "b.txt" + ":" + 3.5, and
            // Twice is set to 1.5 * 2 = 3.0.
            var result = await script.RunAsync(args);

            Assert.Equal("b.txt:3.5", result.ReturnValue);
            // The value is read from ScriptOutput.Instance, the single shared instance, so a value
            // the script set during its run can be seen here afterwards.
            Assert.Equal(3.0, ScriptOutput.Instance.Outputs["Twice"]);
        }

        [Fact]
        public void CompileErrorsAreReportedAsDiagnostics()
        {
            Script script = csScriptFactory.CreateCSSCript("int a = \"text\";");

            var diagnostics = script.Compile();

            // CS0029 is the C# compiler error for an implicit conversion that does not exist, here
            // from string to int.
            Assert.Contains(diagnostics, d => d.Id == "CS0029");
        }

        [Fact]
        public void AnOverrideReplacesEveryDefaultInteropReference()
        {
            // Any existing assembly file will do as the override path, since the test checks only
            // its location.
            string tbd = typeof(ScriptArgs).Assembly.Location;
            var manager = ReferenceImportManager.Create();
            manager.AddReference(RefImportType.TasTLBOverride, new KeyValuePair<TasExtension, string>(TasExtension.TBD, tbd));

            List<MetadataReference> refs = manager.CompileMetadataReferences();

            // the TBD override and TasGenComm.dll beside this assembly; no other extension's interop
            Assert.Equal(2, refs.Count);
            Assert.Equal(tbd, ((PortableExecutableReference)refs[0]).FilePath);
            Assert.Equal("TasGenComm.dll", Path.GetFileName(((PortableExecutableReference)refs[1]).FilePath));
        }

        [Fact]
        public void InteropPathComesFromTheRegisteredServerOrTheCurrentFolder()
        {
            // No server is registered for TPD, so the path falls back to Interop.TPD.dll in the
            // current directory.
            Assert.Equal(Path.Combine(Directory.GetCurrentDirectory(), "Interop.TPD.dll"), TasGenExecute.TasTypeLibraries.GetInteropPath(TasExtension.TPD));

            // as the host's installer would register its server
            string clsid = @"SOFTWARE\Classes\CLSID\{661e4985-c669-4e64-beed-67b8df91c8b1}";
            string dir = TestDir.Make();
            // The server path is written, in quotes, as the default value of LocalServer32, and
            // the interop is then expected in the same folder as the executable it names.
            using (var key = Registry.LocalMachine.CreateSubKey(clsid + @"\LocalServer32"))
                key.SetValue("", "\"" + Path.Combine(dir, "TSD.exe") + "\"");
            try
            {
                Assert.Equal(Path.Combine(dir, "Interop.TSD.dll"), TasGenExecute.TasTypeLibraries.GetInteropPath(TasExtension.TSD));
            }
            finally
            {
                // The key is deleted in the finally block so that a failed assertion does not
                // leave the registration behind for other tests.
                Registry.LocalMachine.DeleteSubKeyTree(clsid);
            }
        }
    }
}
