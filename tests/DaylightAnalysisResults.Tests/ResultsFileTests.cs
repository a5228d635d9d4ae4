/*
 * Checks the saving and loading of the daylight results document, a single shared
 * DAResultDocument.data that each test resets with ForceClose. FillDocument builds the Office zone
 * of a Model.Make model, runs a daylight factor calculation on it and puts zone data, a daylight
 * factor set and a VSC set into the shared document. The tests save to a .tda path under a new
 * GUID, close, load and compare fields. SaveAs copies the file and moves the open document to the
 * new path, and bad paths or contents end in InvalidFileException.
 */
using System;
using System.IO;
using System.Linq;
using DaylightAnalysis;
using DaylightAnalysis.Tests;
using DaylightAnalysisResults.data;
using DaylightAnalysisResults.data.Exceptions;
using Xunit;

namespace DaylightAnalysisResults.Tests
{
    public class ResultsFileTests
    {
        /// <summary>Results of the Office zone of a model made with the stand-in, put into the open results document
        /// as the wizard hands them over: its zone data, a daylight factor result and a VSC result.</summary>
        internal static void FillDocument()
        {
            // The document is static and shared by every test, so earlier content is cleared
            // before filling.
            DAResultDocument.ForceClose();
            T3DDocument model = T3DDocument.open(Model.Make(), T3DType.Existing);
            Zone office = model.getZone("Office");
            office.RoomUse = "RU_Office";
            var settings = new DaylightCalculationSettings(CalculationTypes.DaylightFactor);
            settings.addZone(office, CalculationTypes.DaylightFactor);
            // The grid is read straight after this call, so with false the run has finished by the
            // time it returns.
            model.startDaylightAnalysis(settings, false);

            var zd = new ZoneData(office);
            DAResultDocument.data.ZoneData.Add(zd.Name, zd);
            var df = new resDaylightFactor(office.Name);
            // The same settings and the same grid stand for both the existing and the proposed
            // result.
            df.CalcSettings = new wrDaylightSettings(settings);
            df.ExistingLuxGrid = new wrLuxGrid(office.DaylightResults.DaylightFactorGrid);
            df.ProposedLuxGrid = new wrLuxGrid(office.DaylightResults.DaylightFactorGrid);
            var dfSet = new resDaylightFactorSet();
            dfSet.Results.Add(office.Name, df);
            DAResultDocument.data.setResultsSet(CalculationType.DaylightFactor, dfSet);
            var vscSet = new resVSCSet();
            foreach (Window win in office.Windows.Values)
            {
                zd.Windows.Add(new wrWindow(win));
                // Each Office window adds one wrWindow to the zone data and one VSC result tied to
                // it by WindowReference, so two windows give two results.
                vscSet.Results.Add(new resVSC(office.Name) { VSCExisting = 39.6f, VSCProposed = 27f, ExistingWindowReference = win.WindowReference });
            }
            DAResultDocument.data.setResultsSet(CalculationType.VSC, vscSet);
            DAResultDocument.data.FileInfo.ExistingT3D = new t3dFileInfo(model);
            DAResultDocument.data.FileInfo.Notes = "first run";
        }

        [Fact]
        public void ResultsSavedToATdaFileAreReadBackWhenItIsOpened()
        {
            FillDocument();
            // A GUID name with the document's own extension gives each test a fresh file.
            string path = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + DAResultDocument.docExtension);
            DAResultDocument.data.Save(path);
            DAResultDocument.ForceClose();

            DAResultDocument.data.Load(path);

            DAResultDocument doc = DAResultDocument.data;
            Assert.Equal("first run", doc.FileInfo.Notes);
            Assert.Equal(path, doc.FileInfo.FullPath);
            // NumUsedZones counts both zones of the model, though only Office has results.
            Assert.Equal(2, doc.FileInfo.ExistingT3D.NumUsedZones);
            Assert.Equal("RU_Office", doc.ZoneData["Office"].RoomUseProp);
            Assert.Equal(20, doc.ZoneData["Office"].FloorArea, 3);
            var df = ((resDaylightFactorSet)doc.getResultSet(CalculationType.DaylightFactor)).Results["Office"];
            Assert.True(df.ExistingLuxGrid.V.Length > 1);
            // The daylight factor read back is 2, and the working plane height comes from the
            // grid's 0.85.
            Assert.Equal(2, df.ExistingDaylightFactor, 3);
            Assert.Equal(0.85f, df.WorkingPlaneHeight, 3);
            Assert.Equal("RU_Office", df.RoomUse);
            var vsc = ((resVSCSet)doc.getResultSet(CalculationType.VSC)).Results;
            Assert.Equal(2, vsc.Count);
            Assert.Equal(27f, vsc[0].VSCProposed);
            Assert.Equal(180, doc.getWindow("1.2.1").Orientation);
            // No APSH set was given, so none is read back.
            Assert.Null(doc.getResultSet(CalculationType.APSH));
        }
    
        [Fact]
        public void SaveAsCopiesTheOpenFileAndKeepsItOpenUnderTheNewName()
        {
            FillDocument();
            string first = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + DAResultDocument.docExtension);
            string second = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + DAResultDocument.docExtension);
            DAResultDocument.data.Save(first);
            DAResultDocument.ForceClose();
            DAResultDocument.data.Load(first);

            // After SaveAs the document stays loaded and reports the new path.
            DAResultDocument.data.SaveAs(second);

            Assert.Equal(second, DAResultDocument.data.FileInfo.FullPath);
            Assert.True(DAResultDocument.data.ZoneData.ContainsKey("Office"));
            DAResultDocument.ForceClose();
            // Loading the copy proves that the VSC results and notes were written to it.
            DAResultDocument.data.Load(second);
            Assert.Equal(2, ((resVSCSet)DAResultDocument.data.getResultSet(CalculationType.VSC)).Results.Count);
            Assert.Equal("first run", DAResultDocument.data.FileInfo.Notes);
        }

        [Fact]
        public void OpeningAMissingPathOrAFileThatIsNotATdaEndsInInvalidFileException()
        {
            DAResultDocument.ForceClose();
            string dir = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())).FullName;
            string missing = Path.Combine(dir, "missing" + DAResultDocument.docExtension);
            string text = Path.Combine(dir, "notes.txt");
            File.WriteAllText(text, "not a results file");
            string empty = Path.Combine(dir, "empty" + DAResultDocument.docExtension);
            File.WriteAllBytes(empty, new byte[0]);

            // A missing path is reported with the path in the message, and Load does not create
            // the file.
            var ex = Assert.Throws<InvalidFileException>(() => DAResultDocument.data.Load(missing));
            Assert.Contains(missing, ex.Message);
            Assert.False(File.Exists(missing));
            Assert.Throws<InvalidFileException>(() => DAResultDocument.data.Load(text));
            // A text file is rejected and left unchanged.
            Assert.Equal("not a results file", File.ReadAllText(text));
            // an empty file opens as a database, but it holds no document information
            Assert.Throws<InvalidFileException>(() => DAResultDocument.data.Load(empty));
        }
    }
}
