/*
 * Checks that TasFileManager indexes the files of a folder by extension, keyed by file name, and
 * that files added later join the index.
 */
using System;
using System.IO;
using System.Linq;
using TasGenComm.TasFiles;
using Xunit;

namespace TasGenComm.Tests
{
    public class TasFileManagerTests
    {
        [Fact]
        public void FilesOfTheFolderAreIndexedByExtension()
        {
            string dir = TestDir.Make();
            // The extension is matched without regard to case but must match in full, so Other.TBD
            // joins model.tbd while model.tbdx and notes.txt are left out.
            foreach (var name in new[] { "model.tbd", "Other.TBD", "results.tsd", "notes.txt", "model.tbdx" })
                File.WriteAllText(Path.Combine(dir, name), "");

            var manager = new TasFileManager(dir);

            Assert.Equal(new[] { "Other.TBD", "model.tbd" }, manager.getFiles(TasExtension.TBD).Keys.OrderBy(k => k, StringComparer.Ordinal));
            Assert.Equal(TasExtension.TSD, manager.getFiles(TasExtension.TSD)["results.tsd"].TasFileType);
            // An extension with no files in the folder gives null, not an empty dictionary.
            Assert.Null(manager.getFiles(TasExtension.T3D));
        }

        [Fact]
        public void AddedFileJoinsItsTypeAndUnknownExtensionThrows()
        {
            var manager = new TasFileManager(TestDir.Make());

            manager.addFile(new TasFile("/x/site.t3d"));

            Assert.Equal("/x/site.t3d", manager.getFiles(TasExtension.T3D)["site.t3d"].FullPath);
            // TasFile itself throws for a path whose extension is not a known TasExtension.
            Assert.Throws<ArgumentException>(() => new TasFile("/x/notes.txt"));
        }
    }
}
