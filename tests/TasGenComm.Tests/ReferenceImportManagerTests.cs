/*
 * Checks the list of references and imports that ReferenceImportManager keeps for scripts. A list
 * saved and read back through Load must keep both its built-in defaults and the entries added to
 * it. A cleared list must drop its imports but keep the files added from disk. getReferences
 * returns each category as its own collection type, so the casts match what the manager stores for
 * that category.
 */
using System;
using System.Collections.Generic;
using System.IO;
using TasGenComm.RefImportManager;
using TasGenComm.TasFiles;
using Xunit;

namespace TasGenComm.Tests
{
    public class ReferenceImportManagerTests
    {
        [Fact]
        public void SavedListLoadsBackFromJson()
        {
            // TestDir gives the test a folder of its own, so the saved file cannot clash with one
            // from another test.
            string file = Path.Combine(TestDir.Make(), "ReferencesAndImports.txt");
            var manager = ReferenceImportManager.Create();
            manager.AddReference(RefImportType.AssemblyName, "System.Xml");
            manager.AddReference(RefImportType.oType, typeof(Uri));
            manager.AddReference(RefImportType.TasTLBOverride, new KeyValuePair<TasExtension, string>(TasExtension.TSD, "/x/Interop.TSD.dll"));

            manager.Save(file);
            var loaded = ReferenceImportManager.Load(file);

            // The test adds nothing to Import or LibNamesCurFolder, so the values checked here and
            // on the next line are the defaults that Create sets up and that Save writes out.
            Assert.Equal(new List<string> { "System", "System.IO", "System.Collections.Generic", "TasGenComm" },
                (List<string>)loaded.getReferences(RefImportType.Import));
            Assert.Equal(new List<string> { "TasGenComm.dll" }, (List<string>)loaded.getReferences(RefImportType.LibNamesCurFolder));
            Assert.Equal(new List<string> { "System.Xml" }, (List<string>)loaded.getReferences(RefImportType.AssemblyName));
            Assert.Equal(new List<Type> { typeof(Uri) }, (List<Type>)loaded.getReferences(RefImportType.oType));
            Assert.Equal("/x/Interop.TSD.dll", ((Dictionary<TasExtension, string>)loaded.getReferences(RefImportType.TasTLBOverride))[TasExtension.TSD]);
            // Nothing was added under AdditionalFromFile, so the loaded manager returns null for
            // it, not an empty list.
            Assert.Null(loaded.getReferences(RefImportType.AdditionalFromFile));
        }

        [Fact]
        public void OverrideMustBeAPairAndClearingKeepsExtraFiles()
        {
            var manager = ReferenceImportManager.Create();
            // The override category takes only a KeyValuePair of extension and path, and a bare
            // string is rejected with ArrayTypeMismatchException.
            Assert.Throws<ArrayTypeMismatchException>(() => manager.AddReference(RefImportType.TasTLBOverride, "/x/Interop.TBD.dll"));

            manager.AddReference(RefImportType.AdditionalFromFile, "/x/extra.dll");
            manager.ClearAllReferences();

            Assert.Null(manager.getReferences(RefImportType.Import));
            // Passing true as the second argument gives an empty collection where the plain call
            // returns null.
            Assert.Empty(manager.getReferences(RefImportType.Import, true));
            Assert.Equal(new List<string> { "/x/extra.dll" }, (List<string>)manager.getReferences(RefImportType.AdditionalFromFile));
        }
    }
}
