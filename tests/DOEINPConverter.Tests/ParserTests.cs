/*
 * Checks the INP import from raw text to the project's classes: splitting a file into statements,
 * tokenising a statement, the coded errors for unknown input, unit conversion, SET-DEFAULT
 * inheritance, interior-wall typing and the material and glass library look-ups. Each test writes
 * its INP text to a file, reads it with modData.ReadINPFileToArray, and passes the statements to
 * modLoadDOE.DOEtoClasses on a fresh clsProjectManager. Steps that run after parsing, such as the
 * construction passes or the library look-ups, are called directly on that manager, in the order
 * the test lists them. Failures are checked by the code at the end of the exception message.
 */
using System;
using System.IO;
using System.Linq;
using DOE_INP_Converter;
using DOE_INP_Converter.Classes;
using Xunit;

namespace DOEINPConverter.Tests
{
    /// <summary>The rules of the INP reader and the library look-ups the import rests on.</summary>
    public class ParserTests
    {
        /// <summary>
        /// Writes the text to model.inp in the folder ConversionTests.NewFolder returns and gives
        /// back the full path, since the reader takes a path rather than a string.
        /// </summary>
        static string WriteInp(string text)
        {
            string path = Path.Combine(ConversionTests.NewFolder(), "model.inp");
            File.WriteAllText(path, text);
            return path;
        }

        /// <summary>Reads an INP text the way the import does: to statements, then to the classes.</summary>
        static clsProjectManager Parse(string text)
        {
            // LibFolderPath is set before parsing, so any library look-up made for this manager
            // reads the test data's lib folder.
            var pm = new clsProjectManager { INP = new clsINPData { LibFolderPath = ConversionTests.Data("lib") } };
            modLoadDOE.DOEtoClasses(pm, modData.ReadINPFileToArray(WriteInp(text)));
            return pm;
        }

        /// <summary>
        /// Comment lines, inline comments after "$" and blank lines are dropped, and ".." ends a
        /// statement; the test trims and drops empty entries, so only the content of the two
        /// statements is compared.
        /// </summary>
        [Fact]
        public void FileIsSplitIntoStatementsWithoutComments()
        {
            string path = WriteInp("$ heading\n## note\n\"M1\" = MATERIAL $ inline\n  THICKNESS = 1\n  ..\n\n\"L1\" = LAYERS ..\n");
            var statements = modData.ReadINPFileToArray(path).Select(s => s.Trim()).Where(s => s != "").ToArray();
            // The lines of the first statement are joined with the spacing shown, two spaces
            // between MATERIAL and THICKNESS.
            Assert.Equal(new[] { "\"M1\" = MATERIAL  THICKNESS = 1", "\"L1\" = LAYERS" }, statements);
        }

        /// <summary>
        /// ProcessString2016 edits the line in place through ref.
        /// </summary>
        [Fact]
        public void SpacesOutsideQuotesAndBracketsBecomeSeparators()
        {
            string line = "\"My Wall\" = LAYERS MATERIAL = ( \"A B\", *C D* )";
            modData.ProcessString2016(ref line);
            // Quoted names and the bracketed list keep their inner spaces, a name between
            // asterisks comes out in double quotes, and two separators stand between "=" and "(".
            Assert.Equal("\"My Wall\"$=$LAYERS$MATERIAL$=$$( \"A B\", \"C D\" )", line);
        }

        /// <summary>
        /// The cases are an unknown command type, a keyword with no name, an unknown INPUT-UNITS
        /// value, a SET-DEFAULT for an unknown type and an unknown INT-WALL-TYPE value.
        /// </summary>
        [Theory]
        [InlineData("\"X\" = WIDGET\n  ..\n", "171032")]
        [InlineData("LONELY\n  ..\n", "171028")]
        [InlineData("INPUT LOADS INPUT-UNITS = FURLONGS ..\n", "171030")]
        [InlineData("SET-DEFAULT FOR GADGET X = 1 ..\n", "171031")]
        [InlineData("\"W\" = INTERIOR-WALL INT-WALL-TYPE = GLASS ..\n", "171118")]
        public void UnknownInputStopsTheImportWithItsCode(string text, string code)
        {
            // "END .." is appended so each case ends like a complete file, and any failure comes
            // from the statement under test.
            var ex = Assert.ThrowsAny<Exception>(() => Parse(text + "END ..\n"));
            Assert.EndsWith(code, ex.Message);
        }

        /// <summary>
        /// THICKNESS = 0.5 is read as feet and stored in metres unless an INPUT LOADS statement
        /// sets METRIC before it.
        /// </summary>
        [Fact]
        public void LengthsAreFeetUnlessInputUnitsAreMetric()
        {
            const string material = "\"M1\" = MATERIAL\n  TYPE = PROPERTIES\n  THICKNESS = 0.5\n  CONDUCTIVITY = 1\n  ..\nEND ..\n";
            // 0.5 ft × 0.3048 m/ft = 0.1524 m.
            Assert.Equal(0.1524f, Parse(material).INP.Materials.Single(m => m.Name == "M1").Thickness, 5);
            Assert.Equal(0.5f, Parse("INPUT LOADS INPUT-UNITS = METRIC ..\n" + material).INP.Materials.Single(m => m.Name == "M1").Thickness, 5);
        }

        /// <summary>
        /// The SET-DEFAULT block adds no surface of its own, so the one wall is the named one: it
        /// takes the default CONSTRUCTION and keeps its own OUTSIDE-EMISS in place of the default
        /// 0.5.
        /// </summary>
        [Fact]
        public void DefaultExteriorWallIsCopiedIntoLaterWalls()
        {
            var pm = Parse("SET-DEFAULT FOR EXTERIOR-WALL\n  CONSTRUCTION = \"Wall Cons\"\n  OUTSIDE-EMISS = 0.5\n  ..\n" +
                           "\"S1\" = SPACE ..\n" +
                           "\"Own\" = EXTERIOR-WALL\n  OUTSIDE-EMISS = 0.8\n  ..\nEND ..\n");
            var wall = pm.INP.Surfaces.Single();
            Assert.Equal("Own", wall.Name);
            Assert.Equal("Wall Cons", wall.ConstructionName);
            Assert.Equal(0.8f, wall.OutsideEmiss);
        }

        [Fact]
        public void InteriorWallsWithoutATypeAreStandardUnlessTheirUValueIsHigh()
        {
            var pm = Parse("\"Layered\" = CONSTRUCTION TYPE = LAYERS ..\n" +
                           "\"Glass-like\" = CONSTRUCTION TYPE = U-VALUE U-VALUE = 1.5 ..\n" +
                           "\"S1\" = SPACE ..\n" +
                           "\"Solid\" = INTERIOR-WALL CONSTRUCTION = \"Layered\" ..\n" +
                           "\"Open\" = INTERIOR-WALL CONSTRUCTION = \"Glass-like\" ..\n" +
                           "\"Kept\" = INTERIOR-WALL INT-WALL-TYPE = ADIABATIC CONSTRUCTION = \"Layered\" ..\nEND ..\n");
            // Construction names are resolved to indices first; the next pass then types each
            // interior wall from the construction it points to.
            modConstructions.SurfaceConstructionNamesToIndices(pm);
            modConstructions.NonNullIWsToStandard(pm);
            // A wall on a layered construction becomes Standard, one on a U-value construction of
            // 1.5 becomes Air, and an explicit ADIABATIC type is kept whatever its construction.
            Assert.Equal(new[] { modEnums.IntWallType.Standard, modEnums.IntWallType.Air, modEnums.IntWallType.Adiabatic },
                         pm.INP.Surfaces.Select(w => w.IntWallType).ToArray());
        }

        /// <summary>
        /// The code is the text inside the brackets, with quotes and hyphens removed; a name
        /// without brackets gives an empty string.
        /// </summary>
        [Theory]
        [InlineData("Brick (BK05)", "BK05")]
        [InlineData("\"Foam (AB-12)\"", "AB12")]
        [InlineData("Brick", "")]
        public void LibraryNamesTurnIntoCodes(string name, string code)
        {
            Assert.Equal(code, modLibraries.TurnLibMatNameToCode(name));
        }

        /// <summary>
        /// Each look-up appends one material to INP.Materials, so Last() is the one just added.
        /// </summary>
        [Fact]
        public void LibraryMaterialIsFoundByCodeAndAMissingOneBecomesALoggedPlaceholder()
        {
            var pm = Parse("END ..\n");
            modLibraries.RetrieveMaterialFromLibrary(pm, "IN01");
            Assert.Equal("Mineral Wool (IN01)", pm.INP.Materials.Last().Name);

            // A code the library lacks still adds a material: a Resistance-type placeholder whose
            // name holds the code, and the code is written to the log text.
            modLibraries.RetrieveMaterialFromLibrary(pm, "Unobtainium");
            var placeholder = pm.INP.Materials.Last();
            Assert.Contains("Unobtainium", placeholder.Name);
            Assert.Equal(modEnums.MaterialType.Resistance, placeholder.MType);
            Assert.Contains("Unobtainium", pm.INP.LogFileString);
        }

        [Fact]
        public void MissingLibraryFileStopsTheImport()
        {
            var pm = Parse("END ..\n");
            // Pointing LibFolderPath at a new folder with no library file makes the next look-up
            // throw rather than add a placeholder.
            pm.INP.LibFolderPath = ConversionTests.NewFolder();
            var ex = Assert.ThrowsAny<Exception>(() => modLibraries.RetrieveMaterialFromLibrary(pm, "IN01"));
            Assert.EndsWith("171026", ex.Message);
        }

        [Fact]
        public void GlassTypeCodeMissingFromLibraryBecomesPlaceholder()
        {
            // Both glass types name a code; only the first is in the test library.
            var pm = Parse("\"Known\" = GLASS-TYPE\n  TYPE = GLASS-TYPE-CODE\n  GLASS-TYPE-CODE = \"2000\"\n  ..\n" +
                           "\"Unknown\" = GLASS-TYPE\n  TYPE = GLASS-TYPE-CODE\n  GLASS-TYPE-CODE = \"2999\"\n  ..\nEND ..\n");
            // GlassTypeExtractDetails fills each glass type from the library, or marks it
            // Placeholder when its code is not found.
            modConstructions.GlassTypeExtractDetails(pm);
            Assert.Equal(modEnums.GlassTypeType.GlassTypeCode, pm.INP.GlassTypes.Single(g => g.Name == "Known").GTType);
            // PaneCodes[1] is the first pane code the library lists for code 2000.
            Assert.Equal("1000", pm.INP.GlassTypes.Single(g => g.Name == "Known").PaneCodes[1]);
            Assert.Equal(modEnums.GlassTypeType.Placeholder, pm.INP.GlassTypes.Single(g => g.Name == "Unknown").GTType);
        }

        /// <summary>
        /// ImportINPtoTas runs the whole import; a model with a material but no SPACE stops it with
        /// a coded error before any output file is written.
        /// </summary>
        [Fact]
        public void ModelWithoutSpacesStopsTheImport()
        {
            string dir = ConversionTests.NewFolder();
            var pm = new clsProjectManager { DoTBD = true, PathINP = WriteInp("\"M1\" = MATERIAL THICKNESS = 1 ..\nEND ..\n"), PathTBD = Path.Combine(dir, "x.tbd") };
            var ex = Assert.ThrowsAny<Exception>(() => modMain.ImportINPtoTas(pm, ConversionTests.Data("lib"), false, new[] { "0", "0", "0" }, 0f, true, false, true, false, false, false, ""));
            Assert.EndsWith("171071", ex.Message);
            // No TBD file is left at PathTBD after the failed import.
            Assert.False(File.Exists(pm.PathTBD));
        }
    }
}
