/*
 * Checks the text files written for the GenOpt optimiser and how its output lines are parsed.
 * CommandFileWriter lays out the variables, the optimisation settings and the algorithm block.
 * IniWriter and ConfigFile name the files and the program the optimiser works with.
 * GenOptOutputRow turns one tab-separated output line into a result and variable values, and gives
 * null for a line that is not yet complete.
 */
using System;
using System.Collections.Generic;
using System.IO;
using TasGenComm;
using TasGenOpt.GenConfigFile;
using TasGenOpt.GenOpt;
using TasGenOpt.GenIniFile;
using Xunit;

namespace TasGenOpt.Tests
{
    public class GenOptFileTests
    {
        /// <summary>
        /// A GUID in the name keeps tests from writing to the same file.
        /// </summary>
        static string TempFile() => Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".txt");

        [Fact]
        public void CommandFileHoldsTheVariablesSettingsAndAlgorithm()
        {
            var file = new CommandFileWriter();
            file.AlgorithmSettings = AlgorithmType.NelderMeadONeill.GetAlgorithmInstance();
            file.OptimisationSettings.MaxIterations = 2000;
            file.AddVariable(new TasVariable("Glazing", 2, 1, 3, 0.5));
            string path = TempFile();

            file.WriteToFile(path);

            string text = File.ReadAllText(path);
            Assert.Contains("Name = Glazing;", text);
            Assert.Contains("Max =  3;", text);
            // Only the number is matched; the key it is written under is not checked here.
            Assert.Contains("2000", text);
            Assert.Contains("Main = NelderMeadONeill;", text);
            // The Vary block has to come before the Algorithm block in the file.
            Assert.True(text.IndexOf("Vary {") < text.IndexOf("Algorithm{"));
        }

        [Fact]
        public void CommandFileNamesTheInertiaWeightsAsTheOptimiserReadsThem()
        {
            var file = new CommandFileWriter();
            file.AlgorithmSettings = AlgorithmType.ParticleSwarmIntertia.GetAlgorithmInstance();
            file.AddVariable(new TasVariable("Glazing", 2, 1, 3, 0.5));
            string path = TempFile();

            file.WriteToFile(path);

            string text = File.ReadAllText(path);
            // The enum value is written under the name PSOIW, and both weights must appear under
            // exactly these keys.
            Assert.Contains("Main = PSOIW;", text);
            Assert.Contains("InitialInertiaWeight = ", text);
            Assert.Contains("FinalInertiaWeight = ", text);
        }

        [Fact]
        public void OutputLineStillBeingWrittenIsNoRowYet()
        {
            // Maps each variable name to its column in the tab-separated line: x at index 5 and y
            // at index 6.
            var columns = new Dictionary<string, int> { { "x", 5 }, { "y", 6 } };
            string line = "12\t1\t2\t1\t7.5\t-0.25\t0.5\tComputed results written";

            // Cut just before 0.5, the line ends in a tab and y has no field yet, so Create
            // returns null.
            Assert.Null(GenOptOutputRow.Create(line.Substring(0, line.IndexOf("0.5")), columns)); // y not written
            // Cut one character before the tab that precedes Computed, the line leaves y as "0."
            // with no trailing text, and Create still gives no row.
            Assert.Null(GenOptOutputRow.Create(line.Substring(0, line.IndexOf("\tComputed") - 1), columns)); // y cut short
            // The full line, ending in the Computed results text, gives y as 0.5.
            Assert.Equal(0.5, GenOptOutputRow.Create(line, columns).VariableValues["y"]);
        }

        [Fact]
        public void IniFileNamesTheFilesTasGenExecuteWrites()
        {
            string path = TempFile();

            IniWriter.WriteContent(path, new List<string> { "Energy" });

            string text = File.ReadAllText(path);
            Assert.Contains("Error.txt", text);  // the log GenOpt searches for its error message
            Assert.Contains("Output.txt", text); // the script's result
            Assert.Contains("Energy", text);
        }

        [Fact]
        public void ConfigFileStartsTasGenExecuteOnTheProject()
        {
            string path = TempFile();

            ConfigFile.WriteFile(path, "proj");

            string text = File.ReadAllText(path);
            Assert.Contains("ErrorMessage = \"Error\";", text);
            Assert.Contains("TasGenExecute.exe", text);
            // The project folder passed to WriteFile has to appear in the file next to the
            // executable name.
            Assert.Contains("proj", text);
        }
    }
}
