/*
 * Appends an "Algorithm{" block to the builder: the Main name, then the four settings as one "key
 * = value;" line each, then the closing brace. Doubles are formatted with the shared fixed-point
 * format and number format info. With the defaults, the last two settings read "BlockRestartCheck
 * = 5;" and "ModifyStoppingCriterion = true;".
 */
using System.Text;
using TasGenOpt.GenCommandFile;

namespace TasGenOpt.GenConfigFile.Algorithms
{
    /// <summary>
    /// Simplex search (Nelder and Mead, with O'Neill's restart check) writing its settings into one
    /// Algorithm block.
    /// </summary>
    public class NelderMeadONeillcs : IAlgorithm
    {
        public string AlgorithmName { get { return "NelderMeadONeill"; } }

        public AlgorithmType AlgorithmType
        {
            get { return AlgorithmType.NelderMeadONeill; }
        }

        public double Accuracy { get; set; } = 0.01;
        public double StepSizeFactor { get; set; } = 0.1;
        public int BlockRestartCheck { get; set; } = 5;
        public bool ModifyStoppingCriterion { get; set; } = true;

        public void WriteAlgorithm(StringBuilder b)
        {
            b.AppendLine("Algorithm{");
            b.AppendLine("Main = " + AlgorithmName + ";");
            b.AppendLine("Accuracy = " + Accuracy.ToString(FormatStrings.DoubleFixedPoint, FormatStrings.NumFormInfo) + ";");
            b.AppendLine("StepSizeFactor = " + StepSizeFactor.ToString(FormatStrings.DoubleFixedPoint, FormatStrings.NumFormInfo) + ";");
            b.AppendLine("BlockRestartCheck = " + BlockRestartCheck + ";");
            // bool.ToString gives "True" or "False", which is lowered to "true" or "false".
            b.AppendLine("ModifyStoppingCriterion = " + ModifyStoppingCriterion.ToString().ToLower() + ";");
            // The embedded \r\n plus AppendLine's own newline leaves a blank line after the block.
            b.AppendLine("}\r\n");
        }
    }
}
