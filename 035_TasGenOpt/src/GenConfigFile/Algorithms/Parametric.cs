/*
 * Writes the Algorithm{ block for the Parametric algorithm, whose single setting is the
 * StopAtError flag.
 */
using System.Text;

namespace TasGenOpt.GenConfigFile.Algorithms
{
    public class Parametric : IAlgorithm
    {
        public string AlgorithmName { get { return "Parametric"; } }
        public AlgorithmType AlgorithmType
        {
            get { return AlgorithmType.Parametric; }
        }
        public bool StopAtError { get; set; }

        public void WriteAlgorithm(StringBuilder b)
        {
            b.AppendLine("Algorithm{");
            b.AppendLine("Main = " + AlgorithmName + ";");
            // Written as lowercase true or false rather than bool.ToString's capitalised True or
            // False.
            string sae = StopAtError ? "true" : "false";
            b.AppendLine("StopAtError = " + sae + ";");
            b.AppendLine("}\r\n");
        }
    }
}
