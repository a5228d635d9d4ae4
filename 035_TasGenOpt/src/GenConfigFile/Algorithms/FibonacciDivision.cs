/*
 * Writes the Algorithm{ block for the Fibonacci division search, whose only setting is
 * IntervalReduction.
 */
using System.CodeDom.Compiler;
using System.Text;
using TasGenOpt.GenCommandFile;

namespace TasGenOpt.GenConfigFile.Algorithms
{
    public class FibonacciDivision : IAlgorithm
    {
        public string AlgorithmName { get { return "Fibonacci"; } }
        public AlgorithmType AlgorithmType
        {
            get { return AlgorithmType.FibonacciDivision; }
        }
        public double IntervalReduction { get; set; }


        /// <summary>
        /// Public as well as the interface member, so it can be called directly; the double prints
        /// in invariant fixed-point form, such as 0.01.
        /// </summary>
        public void WriteAlgorithm(StringBuilder b)
        {
            b.AppendLine("Algorithm{");
            b.AppendLine("Main = " + AlgorithmName + ";");
            b.AppendLine("IntervalReduction = " + IntervalReduction.ToString(FormatStrings.DoubleFixedPoint, FormatStrings.NumFormInfo) + ";");
            b.AppendLine("}\r\n");
        }

    }
}
