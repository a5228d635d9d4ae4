/*
 * Covers a newly created project. The default script embedded in the TasGenOpt assembly must build
 * without errors and must run in TasGenExecute to write a Result. The algorithm chosen in
 * SimulateViewModel must survive a save and reload and reach the command file.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using TasGenComm;
using TasGenOpt.GenConfigFile;
using TasGenOpt.TabControls.tcScripting;
using TasGenOpt.TabControls.tcSimulate;
using Xunit;

namespace TasGenOpt.Tests
{
    public class NewProjectTests
    {
        static string DefaultScript()
        {
            // Reads the template from the manifest resource TasGenOpt.Script1Template.txt in the
            // assembly that holds ScriptBuilder. A wrong resource name gives a null stream.
            using (var s = typeof(ScriptBuilder).Assembly.GetManifestResourceStream("TasGenOpt.Script1Template.txt"))
            using (var r = new StreamReader(s))
                return r.ReadToEnd();
        }

        static string NewProject()
        {
            string dir = Path.Combine(Path.GetTempPath(), "tgo_" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            return dir;
        }

        [Fact]
        public void DefaultScriptRunsInTasGenExecuteAndWritesTheObjective()
        {
            string dir = NewProject();
            File.WriteAllText(Path.Combine(dir, TasGenCommSettings.Default.ScriptFileName), DefaultScript());
            // TasGenExecute.exe is expected in the same folder as the TasGenOpt assembly.
            string exe = Path.Combine(Path.GetDirectoryName(typeof(ScriptBuilder).Assembly.Location), "TasGenExecute.exe");
            // Under Mono the program is started through the mono command with the exe path as its
            // first argument; otherwise the exe is run directly. Either way the project folder is
            // the last argument.
            bool mono = Type.GetType("Mono.Runtime") != null;
            var start = new ProcessStartInfo(mono ? "mono" : exe, (mono ? "\"" + exe + "\" " : "") + "\"" + dir + "\"")
            { WorkingDirectory = dir, UseShellExecute = false };
            using (var p = Process.Start(start))
                Assert.True(p.WaitForExit(120000));

            // The project folder is also the working directory here, so Output.txt is read from
            // it.
            Assert.Contains("Result::0", File.ReadAllText(Path.Combine(dir, "Output.txt")));
        }

        [Fact]
        public void BuildReportsNoErrorOnTheDefaultScriptAndOneOnATypo()
        {
            var builder = new ScriptBuilder();

            Assert.Empty(builder.CompileAsync(DefaultScript(), new System.Threading.CancellationTokenSource()).Result.Errors);
            // The default script uses Misc, and the altered copy must fail with exactly one error.
            // The task is waited on synchronously through Result.
            Assert.Single(builder.CompileAsync(DefaultScript().Replace("Misc", "Misk"), new System.Threading.CancellationTokenSource()).Result.Errors);
        }

        [Fact]
        public void ChosenAlgorithmIsChosenAfterReopeningAndReachesTheCommandFile()
        {
            string dir = NewProject();
            var model = SimulateViewModel.LoadOrCreate(dir);
            model.SelectedAlgorithm = model.Algorithms.Single(a => a.AlgorithmType == AlgorithmType.GoldenSection);
            // The view model is saved under the file name from TasGenCommSettings, the same folder
            // that LoadOrCreate reads from on the next line.
            model.Save(Path.Combine(dir, TasGenCommSettings.Default.SimualteViewModelFileName));

            var reopened = SimulateViewModel.LoadOrCreate(dir);
            // Contains compares by equality, so the reloaded selection has to match one of the
            // items in the reloaded Algorithms list.
            Assert.Contains(reopened.SelectedAlgorithm, reopened.Algorithms); // the list shows it as chosen
            var command = new CommandFileWriter { AlgorithmSettings = reopened.SelectedAlgorithm };
            command.AddVariable(new TasVariable("x", 0, 0, 5, 1));
            string path = Path.Combine(dir, TasGenCommSettings.Default.CommandFileName);
            command.WriteToFile(path);
            Assert.Contains("Main = GoldenSection;", File.ReadAllText(path));
        }
    }
}
