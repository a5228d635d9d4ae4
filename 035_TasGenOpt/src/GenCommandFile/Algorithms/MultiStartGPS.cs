/*
 * Writes the Algorithm{ block for a coordinate search that starts from several initial points. The
 * multi-start mode is always written as Uniform. The seed, the point count and four integer mesh
 * settings follow in a fixed order after the Main line.
 */
using System.CodeDom.Compiler;
using System.Text;
using TasGenOpt.GenConfigFile;

namespace TasGenOpt.GenCommandFile.Algorithms
{
    public class MultiStartGPS : IAlgorithm
    {
        public string AlgorithmName { get { return "GPSCoordinateSearch"; } }
        public AlgorithmType AlgorithmType { get { return AlgorithmType.MultiStartGPS; } }

        public int Seed { get; set; }
        public const string MultiStart = "Uniform";
        public int NumberOfInitialPoint { get; set; }
        public int MeshSizeDivider { get; set; }
        public int InitialMeshSizeExponent { get; set; }
        public int MeshSizeExponentIncrement { get; set; }
        public int NumberOfStepReduction { get; set; }

        void IAlgorithm.WriteAlgorithm(StringBuilder b)
        {
            b.AppendLine("Algorithm{");
            b.AppendLine("Main = " + AlgorithmName + ";");
            // The mode line is a fixed literal; no property controls it.
            b.AppendLine("MultiStart = Uniform;");
            // The remaining settings are all integers, written in declared order as one key =
            // value; line each, for example Seed = 42;.
            b.AppendLine(string.Format("Seed = {0};", Seed));
            b.AppendLine(string.Format("NumberOfInitialPoint = {0};", NumberOfInitialPoint));
            b.AppendLine(string.Format("MeshSizeDivider = {0};", MeshSizeDivider));
            b.AppendLine(string.Format("InitialMeshSizeExponent = {0};", InitialMeshSizeExponent));
            b.AppendLine(string.Format("MeshSizeExponentIncrement = {0};", MeshSizeExponentIncrement));
            b.AppendLine(string.Format("NumberOfStepReduction = {0};", NumberOfStepReduction));
            b.AppendLine("}\r\n");
        }
    }
}
