/*
 * Shows that a type library override for one extension replaces only that extension's interop.
 * With the current directory switched to a folder holding an Interop.TPD.dll, the compiled
 * references include both the TBD override and that default TPD interop.
 */
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Microsoft.CodeAnalysis;
using TasGenComm.RefImportManager;
using TasGenComm.TasFiles;
using Xunit;

namespace TasGenComm.Tests
{
    public class TypeLibraryOverrideTests
    {
        [Fact]
        public void AnOverrideForOneExtensionKeepsTheDefaultInteropOfTheOthers()
        {
            string dir = TestDir.Make();
            string tpdInterop = Path.Combine(dir, "Interop.TPD.dll");
            // Any real assembly copied under the interop name is enough, since the test checks
            // only its file path.
            File.Copy(typeof(ScriptArgs).Assembly.Location, tpdInterop);
            string before = Directory.GetCurrentDirectory();
            // The default interop is looked up in the current directory, so the test switches to
            // this folder and switches back in the finally block for the tests that follow.
            Directory.SetCurrentDirectory(dir);
            try
            {
                var manager = ReferenceImportManager.Create();
                manager.AddReference(RefImportType.TasTLBOverride, new KeyValuePair<TasExtension, string>(TasExtension.TBD, typeof(ScriptArgs).Assembly.Location));

                List<string> files = manager.CompileMetadataReferences().Select(r => ((PortableExecutableReference)r).FilePath).ToList();

                Assert.Contains(typeof(ScriptArgs).Assembly.Location, files);
                Assert.Contains(tpdInterop, files);
            }
            finally
            {
                Directory.SetCurrentDirectory(before);
            }
        }
    }
}
