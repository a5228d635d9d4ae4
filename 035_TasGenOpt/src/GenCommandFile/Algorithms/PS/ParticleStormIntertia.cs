/*
 * Writes the Algorithm{ block for the swarm variant named PSOIW. An initial and a final weight
 * follow the shared swarm lines from ParticleSwarm.WriteContent, both printed in fixed-point form
 * with a point as decimal separator.
 */
using System.CodeDom.Compiler;
using System.Text;
using TasGenOpt.GenConfigFile;

namespace TasGenOpt.GenCommandFile.Algorithms.PS
{
    public class ParticleStormIntertia : ParticleSwarm, IAlgorithm
    {
        public string AlgorithmName { get { return "PSOIW"; } }
        public AlgorithmType AlgorithmType { get { return AlgorithmType.ParticleSwarmIntertia; } }

        public double InitialIntertiaWeight { get; set; }
        public double FinalIntertiaWeight { get; set; }

        void IAlgorithm.WriteAlgorithm(StringBuilder b)
        {
            b.AppendLine("Algorithm{");
            b.AppendLine("Main = " + AlgorithmName + ";");
            // The shared lines sit between Main and the weights, so all of them fall inside one
            // block.
            WriteContent(b);
            // The keys are the optimiser's own names for the weights.
            b.AppendLine("InitialInertiaWeight = " + InitialIntertiaWeight.ToString(FormatStrings.DoubleFixedPoint, FormatStrings.NumFormInfo) + ";");
            b.AppendLine("FinalInertiaWeight = " + FinalIntertiaWeight.ToString(FormatStrings.DoubleFixedPoint, FormatStrings.NumFormInfo) + ";");
            b.AppendLine("}\r\n");
        }

    }
}
