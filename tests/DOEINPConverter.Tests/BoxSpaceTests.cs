/*
 * Checks that a SPACE given as SHAPE = BOX with its width W and depth D in feet is read into a
 * polygon named "BOX S1" whose corner coordinates are in metres. The test writes a minimal INP
 * file into a fresh temporary folder, loads it with the library folder from the test data, and
 * reads the corners back through WallCoords.
 */
using System.IO;
using System.Linq;
using DOE_INP_Converter;
using DOE_INP_Converter.Classes;
using Xunit;

namespace DOEINPConverter.Tests
{
    /// <summary>A space given as a box by its width and depth.</summary>
    public class BoxSpaceTests
    {
        [Fact]
        public void BoxSpaceInFeetBecomesAPolygonInMetres()
        {
            // NewFolder gives each run its own folder, so the INP file written here cannot clash
            // with another test's output.
            string path = Path.Combine(ConversionTests.NewFolder(), "box.inp");
            File.WriteAllText(path, "\"S1\" = SPACE\n  SHAPE = BOX\n  W = 10\n  D = 20\n  HEIGHT = 10\n  ..\nEND ..\n");
            var pm = new clsProjectManager { INP = new clsINPData { LibFolderPath = ConversionTests.Data("lib") } };
            modLoadDOE.DOEtoClasses(pm, modData.ReadINPFileToArray(path));

            float[,] corners = pm.INP.Polygons.Single(p => p.Name == "BOX S1").WallCoords();
            // W = 10 ft gives 10 × 0.3048 = 3.048 m and D = 20 ft gives 20 × 0.3048 = 6.096 m; the
            // test expects these at [0, 2] and [1, 2] of WallCoords, to four decimal places.
            Assert.Equal(3.048f, corners[0, 2], 4);
            Assert.Equal(6.096f, corners[1, 2], 4);
        }
    }
}
