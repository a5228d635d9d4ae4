/*
 * Writes the settings of the hybrid algorithm that the optimiser calls GPSPSOCCHJ, all inside one
 * Algorithm{ block. The order is fixed: header, Main, the swarm lines inherited from
 * ParticleSwarm.WriteContent, then a constriction gain and four integer mesh settings.
 */
using System.CodeDom.Compiler;
using System.Text;
using TasGenOpt.GenConfigFile;

namespace TasGenOpt.GenCommandFile.Algorithms
{
    public class HybridGeneralizedPSPO : TasGenOpt.GenCommandFile.Algorithms.PS.ParticleSwarm, IAlgorithm
    {
        public string AlgorithmName { get { return "GPSPSOCCHJ"; } }
        public AlgorithmType AlgorithmType { get { return AlgorithmType.HybridGeneralizedPSPO; } }

        public double ConstrictionGain { get; set; }
        public int MeshSizeDivider { get; set; }
        public int InitialMeshSizeExponent { get; set; }
        public int MeshSizeExponentIncrement { get; set; }
        public int NumberOfStepReduction { get; set; }

        void IAlgorithm.WriteAlgorithm(StringBuilder b)
        {
            b.AppendLine("Algorithm{");
            b.AppendLine("Main = " + AlgorithmName + ";");
            // WriteContent must run after Main and before this class's own keys, so the swarm
            // settings land inside the same block.
            WriteContent(b);
            // A gain of 0.729 prints as 0.729 whatever the machine's decimal separator.
            b.AppendLine("ConstrictionGain = " + ConstrictionGain.ToString(FormatStrings.DoubleFixedPoint, FormatStrings.NumFormInfo) + ";");
            b.AppendLine(string.Format("MeshSizeDivider = {0};", MeshSizeDivider));
            b.AppendLine(string.Format("InitialMeshSizeExponent = {0};", InitialMeshSizeExponent));
            b.AppendLine(string.Format("MeshSizeExponentIncrement = {0};", MeshSizeExponentIncrement));
            b.AppendLine(string.Format("NumberOfStepReduction = {0};", NumberOfStepReduction));
            b.AppendLine("}\r\n");
        }
    }
}
