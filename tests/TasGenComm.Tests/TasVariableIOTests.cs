/*
 * Writes and reads back the variable and output files through TasVariableIO. Each variable is one
 * comma-separated line of name, value, min, max, step and type name. The template form puts a
 * %name% placeholder where the value goes. The outputs list always holds the cost function Result.
 */
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Xunit;

namespace TasGenComm.Tests
{
    public class TasVariableIOTests
    {
        [Fact]
        public void VariablesWrittenAreReadBack()
        {
            string file = Path.Combine(TestDir.Make(), "Variables.txt");
            TasVariableIO.WriteVariables(file, new List<TasVariable>
            {
                new TasVariable("width", 2.5, 1.0, 4.0, 0.25),
                new TasVariable("count", 3, 0, 10, 1),
            });

            var read = TasVariableIO.ReadVariables(file);

            // Numbers are written in their shortest form, so 1.0 appears as 1 and 4.0 as 4,
            // followed by the full name of the value's type.
            Assert.Equal("width,2.5,1,4,0.25,System.Double", File.ReadAllLines(file)[0]);
            // Variables are read back in the order they appear in the file.
            Assert.Equal(new[] { "width", "count" }, read.Select(v => v.VariableName));
            Assert.Equal(2.5, read[0].VariableValue);
            Assert.Equal(0.25, read[0].Step);
            // count was built from integers, but its MaxValue reads back as the double 10.0.
            Assert.Equal(10.0, read[1].MaxValue);
        }

        [Fact]
        public void LineWithoutBoundsReadsAZeroRange()
        {
            string file = Path.Combine(TestDir.Make(), "Variables.txt");
            // Empty min, max and step fields are accepted and read as zero.
            File.WriteAllText(file, "z,1.5,,,,System.Double\n");

            var z = TasVariableIO.ReadVariables(file)[0];

            Assert.Equal(1.5, z.VariableValue);
            Assert.Equal(new[] { 0.0, 0.0, 0.0 }, new[] { z.MinValue, z.MaxValue, z.Step });
        }

        [Fact]
        public void TemplateFileHoldsPlaceholdersAndMissingFileReadsNull()
        {
            string dir = TestDir.Make();
            string file = Path.Combine(dir, "Template.txt");

            TasVariableIO.WriteAsTemplateFile(file, new List<TasVariable> { new TasVariable("width", 2.5, 1.0, 4.0, 0.25) });

            Assert.Equal("width,%width%,1,4,0.25,System.Double", File.ReadAllLines(file)[0]);
            // A file that does not exist reads as null rather than throwing.
            Assert.Null(TasVariableIO.ReadVariables(Path.Combine(dir, "none.txt")));
        }

        [Fact]
        public void OutputsAlwaysHoldTheCostFunction()
        {
            string dir = TestDir.Make();
            string file = Path.Combine(dir, "TasOutputs.txt");

            // Even when the outputs file is missing, the list comes back holding Result alone.
            Assert.Equal(new List<string> { "Result" }, TasVariableIO.ReadTasOutputs(Path.Combine(dir, "none.txt")));

            TasVariableIO.WriteTasOutputs(file, new List<string> { "Heating", "Cooling" });
            // When the written list lacks Result, it is put at the front.
            Assert.Equal(new List<string> { "Result", "Heating", "Cooling" }, TasVariableIO.ReadTasOutputs(file));

            TasVariableIO.WriteTasOutputs(file, new List<string> { "Heating", "Result" });
            // A list that already names Result is read back exactly as written, with Result in its
            // own position and no second copy.
            Assert.Equal(new List<string> { "Heating", "Result" }, TasVariableIO.ReadTasOutputs(file));
        }
    }
}
