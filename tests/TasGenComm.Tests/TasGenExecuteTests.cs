/*
 * Starts TasGenExecute.exe under mono as a separate process and checks the three files it leaves
 * behind. Output.txt holds the values the script sets, Info.txt holds progress messages, and
 * Error.txt holds compile or runtime failures. Run splits the input between two folders: the
 * project folder holds Script.txt and one empty model.tbd, and the run folder holds Variables.txt
 * and, when asked for, an interop copy. This shows which files the program reads from which place.
 */
using System.Diagnostics;
using System.IO;
using Xunit;

namespace TasGenComm.Tests
{
    /// <summary>
    /// Runs TasGenExecute.exe as the optimiser does: project folder as argument, message files in
    /// the current directory.
    /// </summary>
    public class TasGenExecuteTests
    {
        /// <summary>
        /// runDir is handed back so that callers can read the message files from the folder the
        /// process ran in. interop names an assembly next to the test binaries, which is copied
        /// into the run folder with the Interop. prefix.
        /// </summary>
        private static string Run(string script, string variables, out string runDir, string interop = null)
        {
            string project = TestDir.Make();
            runDir = TestDir.Make();
            if (interop != null)
                File.Copy(Path.Combine(System.AppDomain.CurrentDomain.BaseDirectory, interop + ".dll"), Path.Combine(runDir, "Interop." + interop + ".dll"));
            File.WriteAllText(Path.Combine(project, "Script.txt"), script);
            // The empty model.tbd gives the project exactly one TBD file, which the first test
            // counts as Models.
            File.WriteAllText(Path.Combine(project, "model.tbd"), "");
            // A null variables argument leaves out Variables.txt altogether, while an empty string
            // writes an empty file.
            if (variables != null)
                File.WriteAllText(Path.Combine(runDir, "Variables.txt"), variables);
            var start = new ProcessStartInfo("mono", "\"" + Path.Combine(System.AppDomain.CurrentDomain.BaseDirectory, "TasGenExecute.exe") + "\" \"" + project + "\"")
            {
                WorkingDirectory = runDir,
                UseShellExecute = false,
                RedirectStandardOutput = true,
            };
            using (var p = Process.Start(start))
            {
                // Standard output is read to its end before the wait, so the child process is
                // never blocked on a full pipe. The wait allows up to two minutes.
                string console = p.StandardOutput.ReadToEnd();
                Assert.True(p.WaitForExit(120000));
                return console;
            }
        }

        private static string Read(string dir, string name) => File.ReadAllText(Path.Combine(dir, name));

        [Fact]
        public void ScriptOfTheProjectRunsWithTheVariables()
        {
            Run("double x = Variables[\"x\"].VariableValue;\n" +
                "ScriptOutput.SetValue(\"Result\", (x - 2) * (x - 2) + Variables[\"y\"].VariableValue);\n" +
                "ScriptOutput.SetValue(\"Models\", TasFiles.getFiles(TasGenComm.TasFiles.TasExtension.TBD).Count);",
                "x,3.5,0,10,0.5,System.Double\ny,1.25,0,5,0.25,System.Double\n", out string dir);

            // Traced: x is 3.5 and y is 1.25, so (3.5 - 2) * (3.5 - 2) + 1.25 = 2.25 + 1.25 = 3.5.
            Assert.Contains("::Result::3.5", Read(dir, "Output.txt"));
            Assert.Contains("Models::1", Read(dir, "Output.txt"));
            Assert.Contains("Execution Sucessful!", Read(dir, "Info.txt"));
            // An empty Error.txt marks a run with no compile or runtime error.
            Assert.Equal("", Read(dir, "Error.txt"));
        }

        [Fact]
        public void ScriptUsesTheInteropFoundInTheRunFolder()
        {
            // no server registered: the TBD stand-in stands in the run folder as the interop
            Run("var doc = new TBD.TBDDocument();\n" +
                "doc.create(System.IO.Path.GetFullPath(\"made.tbd\"));\n" +
                "doc.Building.name = \"x=\" + Variables[\"x\"].VariableValue;\n" +
                "doc.save(); doc.close();\n" +
                "ScriptOutput.SetValue(\"Saved\", System.IO.File.Exists(\"made.tbd\") ? 1 : 0);",
                "x,3.5,0,10,0.5,System.Double\n", out string dir, "TBD");

            Assert.Equal("", Read(dir, "Error.txt"));
            Assert.Contains("::Saved::1", Read(dir, "Output.txt"));
            var doc = new TBD.TBDDocument();
            // The saved model is opened from the run folder because the script built its path from
            // the current directory, which Run set to that folder.
            Assert.True(doc.openReadOnly(Path.Combine(dir, "made.tbd")));
            Assert.Equal("x=3.5", doc.Building.name);
            doc.close();
        }

        [Fact]
        public void CompileErrorGoesToTheErrorFile()
        {
            // An empty string writes an empty Variables.txt, unlike the null used in the last
            // test.
            Run("int a = \"text\";", "", out string dir);

            Assert.Contains("error CS0029", Read(dir, "Error.txt"));
            Assert.Equal("", Read(dir, "Output.txt"));
        }

        [Fact]
        public void WithoutVariableFileTheScriptStillRunsAndItsFailureIsReported()
        {
            // With no variable file, Variables is null inside the script, so the exception it
            // throws is what ends up in Error.txt.
            Run("if (Variables == null) throw new Exception(\"no variables\");", null, out string dir);

            Assert.Contains("Attempting to run script...", Read(dir, "Info.txt"));
            Assert.Contains("-> \"no variables\"", Read(dir, "Error.txt"));
        }
    }
}
