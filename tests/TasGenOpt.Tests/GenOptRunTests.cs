/*
 * Runs a whole optimisation from start to finish. It writes a script whose Result is (x - 2)
 * squared, then writes the template, command, config and ini files. It starts GenOpt through
 * GenOptRunner and collects each row GenOptOutputMonitor reports. After the runner's finish event
 * it waits for the monitor to go quiet. It then checks that each simulation is reported once, that
 * each result matches the script for its x, and that the lowest result falls at x = 2.
 */
using System;
using System.Collections.Concurrent;
using System.IO;
using System.Linq;
using System.Threading;
using TasGenComm;
using TasGenOpt.GenConfigFile;
using TasGenOpt.GenIniFile;
using TasGenOpt.GenOpt;
using TasGenOpt.TabControls.tcSimulate;
using Xunit;

namespace TasGenOpt.Tests
{
    public class GenOptRunTests
    {
        [Fact]
        public void OptimisationRunsTheScriptPerValueAndEndsAtItsMinimum()
        {
            var settings = TasGenCommSettings.Default;
            string dir = Path.Combine(Path.GetTempPath(), "tgo_" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            File.WriteAllText(Path.Combine(dir, settings.ScriptFileName),
                "double x = Variables[\"x\"].VariableValue;\nScriptOutput.SetValue(\"Result\", (x - 2) * (x - 2));");
            TasVariableIO.WriteVariables(Path.Combine(dir, settings.VariableFileName),
                new[] { new TasVariable("x", 0, 0, 5, 1) }.ToList());

            // the files Simulate writes: template and command file, config file, ini file
            var variables = TasVariableIO.ReadVariables(Path.Combine(dir, settings.VariableFileName));
            // The variables read back on the line above feed both the template and the command
            // file, so both use exactly what the variable file holds.
            TasVariableIO.WriteAsTemplateFile(Path.Combine(dir, settings.TemplateFileName), variables);
            // The algorithm is whatever SimulateViewModel selects when loaded for this folder.
            var command = new CommandFileWriter { AlgorithmSettings = SimulateViewModel.LoadOrCreate(dir).SelectedAlgorithm };
            command.OptimisationSettings.MaxIterations = 2000;
            command.OptimisationSettings.MaxEqualResults = 100;
            variables.ForEach(command.AddVariable);
            command.WriteToFile(Path.Combine(dir, settings.CommandFileName));
            ConfigFile.WriteFile(Path.Combine(dir, settings.ConfigFileName), dir);
            IniWriter.WriteContent(Path.Combine(dir, settings.IniFileName),
                TasVariableIO.ReadTasOutputs(Path.Combine(dir, settings.TasOutputsFileName)));

            // A ConcurrentQueue lets the NewResult handler add rows while the test thread counts
            // them.
            var rows = new ConcurrentQueue<GenOptOutputRow>();
            var monitor = new GenOptOutputMonitor(dir);
            monitor.NewResult += rows.Enqueue;
            // Monitoring starts before GenOpt does, so rows written early in the run are still
            // seen.
            monitor.StartMonitoring();
            var finished = new ManualResetEventSlim();
            int finishes = 0; // raised once, when both standard output and standard error have ended
            using (var runner = new GenOptRunner())
            {
                // The handler counts its calls with Interlocked, and the count is later checked to
                // be exactly one.
                runner.SimulationFinished += () => { Interlocked.Increment(ref finishes); finished.Set(); };
                runner.RunGenOpt(Path.Combine(dir, settings.IniFileName), dir);
                Assert.True(finished.Wait(TimeSpan.FromMinutes(5)));
            }
            // Polls once a second, at most 20 times, until the row count stops changing. This
            // collects rows the monitor reports after the process has ended.
            for (int seen = -1, i = 0; i < 20 && seen != rows.Count; i++)
            {
                seen = rows.Count;
                Thread.Sleep(1000);
            }
            monitor.StopMonitoring();
            Assert.Equal(1, finishes);

            Assert.True(rows.Count >= 3);
            Assert.Equal(rows.Count, rows.Select(r => r.SimulationNumber).Distinct().Count()); // each row once
            foreach (var row in rows)
            {
                double x = (double)row.VariableValues["x"];
                // For x = 3 the expected result is (3 - 2) * (3 - 2) = 1. The comparison is exact,
                // so the value parsed from the output must match what the script computed.
                Assert.Equal((x - 2) * (x - 2), row.Result);
            }
            Assert.Equal(2.0, rows.OrderBy(r => r.Result).First().VariableValues["x"]);
        }
    }
}
