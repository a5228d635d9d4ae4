/*
 * Holds the settings for one optimiser algorithm and writes them into a shared StringBuilder as an
 * Algorithm{ block when IAlgorithm.WriteAlgorithm is called. The block opens with a Main line
 * naming the algorithm, then gives each setting as a key = value; line. Doubles are written in
 * invariant fixed-point form and integers through plain string.Format.
 */
using System.CodeDom.Compiler;
using System.Text;
using TasGenOpt.GenConfigFile;

namespace TasGenOpt.GenCommandFile.Algorithms
{
    /// <summary>
    /// AlgorithmName is the text written after Main =, while AlgorithmType is the enum value that
    /// AlgorithmTypeExtensions maps back to this class.
    /// </summary>
    public class DiscreteArmijoGradient : IAlgorithm
    {
        public string AlgorithmName { get { return "DiscreteArmijoGradient"; } }
        public AlgorithmType AlgorithmType { get { return AlgorithmType.DiscreteArmijoGradient; } }

        public double Alpha { get; set; }
        public double Beta { get; set; }
        public double Gamma { get; set; }
        public int K0 { get; set; }
        public int KStar { get; set; }
        /// <summary>
        /// LMax is written together with K0, KStar and Kappa as an integer setting.
        /// </summary>
        public int LMax { get; set; }
        public int Kappa { get; set; }
        public double EpsilonM { get; set; }
        public double EpsilonX { get; set; }

        /// <summary>
        /// Explicit interface implementation, so it can only be called through an IAlgorithm
        /// reference such as CommandFileWriter.AlgorithmSettings.
        /// </summary>
        void IAlgorithm.WriteAlgorithm(StringBuilder b)
        {
            b.AppendLine("Algorithm{");
            b.AppendLine("Main = " + AlgorithmName + ";");
            // FormatStrings keeps doubles culture-independent: 0.5 prints as 0.5 and 2.0 as 2,
            // with no exponent.
            b.AppendLine("Alpha = " + Alpha.ToString(FormatStrings.DoubleFixedPoint, FormatStrings.NumFormInfo) + ";");
            b.AppendLine("Beta = " + Beta.ToString(FormatStrings.DoubleFixedPoint, FormatStrings.NumFormInfo) + ";");
            b.AppendLine("Gamma = " + Gamma.ToString(FormatStrings.DoubleFixedPoint, FormatStrings.NumFormInfo) + ";");
            b.AppendLine(string.Format("K0 = {0};", K0));
            b.AppendLine(string.Format("KStar = {0};", KStar));
            b.AppendLine(string.Format("LMax = {0};", LMax));
            b.AppendLine(string.Format("Kappa = {0};", Kappa));
            b.AppendLine("EpsilonM = " + EpsilonM.ToString(FormatStrings.DoubleFixedPoint, FormatStrings.NumFormInfo) + ";");
            b.AppendLine("EpsilonX = " + EpsilonX.ToString(FormatStrings.DoubleFixedPoint, FormatStrings.NumFormInfo) + ";");
            // The brace is followed by a line break and then AppendLine's own newline, leaving a
            // blank line before the next block.
            b.AppendLine("}\r\n");
        }
    }
}
