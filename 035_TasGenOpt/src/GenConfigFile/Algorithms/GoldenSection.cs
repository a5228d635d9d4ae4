/*
 * Writes the Algorithm{ block for the golden-section search, with AbsDiffFunction as its one
 * setting.
 */
using System.CodeDom.Compiler;
using System.Text;
using TasGenOpt.GenCommandFile;

namespace TasGenOpt.GenConfigFile.Algorithms
{
    public class GoldenSection : IAlgorithm
    {
        public string AlgorithmName { get { return "GoldenSection"; } }

        public AlgorithmType AlgorithmType
        {
            get { return AlgorithmType.GoldenSection; }
        }

        public double AbsDiffFunction { get; set; }

        public void WriteAlgorithm(StringBuilder b)
        {
            b.AppendLine("Algorithm{");
            b.AppendLine("Main = " + AlgorithmName + ";");
            // The value goes through FormatStrings, so 0.001 prints as 0.001 with a point and no
            // scientific notation.
            b.AppendLine("AbsDiffFunction = " + AbsDiffFunction.ToString(FormatStrings.DoubleFixedPoint, FormatStrings.NumFormInfo) + ";");
            b.AppendLine("}\r\n");
        }

    }
}
