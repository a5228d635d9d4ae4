/*
 * Runs the optimiser's file writing and reading under the de-DE culture, whose decimal separator
 * is a comma. The numbers in the command file and in parsed output rows must still use a point.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Threading;
using TasGenComm;
using TasGenOpt.GenConfigFile;
using TasGenOpt.GenOpt;
using Xunit;

namespace TasGenOpt.Tests
{
    /// <summary>A machine whose culture writes a comma for the decimal point; the optimiser's files use a point.</summary>
    public class CommaCultureTests
    {
        /// <summary>
        /// UnderGerman sets the thread culture only while job runs and puts the earlier culture
        /// back even when job throws.
        /// </summary>
        static T UnderGerman<T>(Func<T> job)
        {
            CultureInfo old = Thread.CurrentThread.CurrentCulture;
            Thread.CurrentThread.CurrentCulture = new CultureInfo("de-DE");
            try { return job(); }
            finally { Thread.CurrentThread.CurrentCulture = old; }
        }

        [Fact]
        public void CommandFileWritesFractionalLimitsWithAPoint()
        {
            string path = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".txt");
            var file = new CommandFileWriter { AlgorithmSettings = AlgorithmType.NelderMeadONeill.GetAlgorithmInstance() };
            file.AddVariable(new TasVariable("Glazing", 1.5, 0.5, 2.5, 0.25));
            // The lambda returns 0 only because UnderGerman needs a result type.
            UnderGerman(() => { file.WriteToFile(path); return 0; });

            string text = File.ReadAllText(path);
            // The two spaces after the equals sign are part of the writer's output format and must
            // be matched exactly.
            Assert.Contains("Min =  0.5;", text);
            Assert.Contains("Step =  0.25;", text);
        }

        [Fact]
        public void OutputRowReadsTheOptimisersPointDecimals()
        {
            // The fields are separated by tabs. The value 2.25 at index 4 comes back as Result,
            // and index 5, mapped to x, gives 0.5.
            var row = UnderGerman(() => GenOptOutputRow.Create("7\t1\t2\t1\t2.25\t0.5\tComputed results", new Dictionary<string, int> { { "x", 5 } }));

            Assert.Equal(2.25, row.Result);
            Assert.Equal(0.5, row.VariableValues["x"]);
        }
    }
}
