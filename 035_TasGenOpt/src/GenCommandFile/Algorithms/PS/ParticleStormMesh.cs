/*
 * Writes the Algorithm{ block for the swarm variant named PSOCCMesh: the shared swarm lines, then
 * a constriction gain and two integer mesh settings. It uses the same fixed order as the other
 * swarm writers: header, Main, shared content, own keys, closing brace.
 */
using System.CodeDom.Compiler;
using System.Text;
using TasGenOpt.GenCommandFile.Algorithms.PS;
using TasGenOpt.GenConfigFile;

namespace TasGenOpt.GenCommandFile.Algorithms.PS
{
    public class ParticleStormMesh : ParticleSwarm, IAlgorithm
    {
        public string AlgorithmName { get { return "PSOCCMesh"; } }
        public AlgorithmType AlgorithmType { get { return AlgorithmType.ParticleSwarmMesh; } }

        public double ConstrictionGain { get; set; }
        public int MeshSizeDivider { get; set; }
        public int InitialMeshSizeExponent { get; set; }

        void IAlgorithm.WriteAlgorithm(StringBuilder b)
        {
            b.AppendLine("Algorithm{");
            b.AppendLine("Main = " + AlgorithmName + ";");
            WriteContent(b);
            b.AppendLine("ConstrictionGain = " + ConstrictionGain.ToString(FormatStrings.DoubleFixedPoint, FormatStrings.NumFormInfo) + ";");
            // The mesh settings are integers, so they use plain string.Format rather than the
            // double format.
            b.AppendLine(string.Format("MeshSizeDivider = {0};", MeshSizeDivider));
            b.AppendLine(string.Format("InitialMeshSizeExponent = {0};", InitialMeshSizeExponent));
            // The closing brace plus the extra line break separate this block from anything
            // appended later.
            b.AppendLine("}\r\n");
        }


    }
}
