/*
 * Writes the Algorithm{ block for the swarm variant named PSOCC. It gives Main, then the shared
 * swarm lines from ParticleSwarm.WriteContent, then ConstrictionGain as an invariant fixed-point
 * double.
 */
using System.CodeDom.Compiler;
using System.Text;
using TasGenOpt.GenCommandFile.Algorithms.PS;
using TasGenOpt.GenConfigFile;

namespace TasGenOpt.GenCommandFile.Algorithms.PS
{
    public class ParticleStormConstriction : ParticleSwarm, IAlgorithm
    {
        public string AlgorithmName { get { return "PSOCC"; } }
        public AlgorithmType AlgorithmType { get { return AlgorithmType.ParticleSwarmConstriction; } }

        public double ConstrictionGain { get; set; }

        void IAlgorithm.WriteAlgorithm(StringBuilder b)
        {
            b.AppendLine("Algorithm{");
            b.AppendLine("Main = " + AlgorithmName + ";");
            WriteContent(b);
            // Appended after the shared lines so it stays inside the same block, before the
            // closing brace.
            b.AppendLine("ConstrictionGain = " + ConstrictionGain.ToString(FormatStrings.DoubleFixedPoint, FormatStrings.NumFormInfo) + ";");
            b.AppendLine("}\r\n");
        }


    }
}
