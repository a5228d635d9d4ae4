/*
 * Writes the Algorithm{ block for the Mesh algorithm, whose single setting is the StopAtError
 * flag.
 */
using System.Text;

namespace TasGenOpt.GenConfigFile.Algorithms
{
    public class Mesh : IAlgorithm
    {
        public string AlgorithmName { get { return "Mesh"; } }


        public AlgorithmType AlgorithmType
        {
            get { return AlgorithmType.Mesh; }
        }

        public bool StopAtError { get; set; }

        public void WriteAlgorithm(StringBuilder b)
        {
            b.AppendLine("Algorithm{");
            b.AppendLine("Main = " + AlgorithmName + ";");
            // Spelled out in lowercase, since bool.ToString would give True or False.
            string sae = StopAtError ? "true" : "false";
            b.AppendLine("StopAtError = " + sae + ";");
            b.AppendLine("}\r\n");
        }
    }
}
