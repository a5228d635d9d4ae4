/*
 * Holds the settings for the GPSHookeJeeves algorithm, with defaults set at construction, and
 * appends them to a caller's StringBuilder as a braced "Algorithm" block of "Name = value;" lines.
 */
using System.ComponentModel;
using System.Text;

namespace TasGenOpt.GenConfigFile.Algorithms
{
    public class GPSHookeJeeves : IAlgorithm
    {
        public string AlgorithmName
        {
            get
            {
                // WriteAlgorithm writes this text as the "Main" entry.
                return "GPSHookeJeeves";
            }
        }

        public AlgorithmType AlgorithmType => AlgorithmType.GPSHookeJeeves;

        [Description("This is a placeholder description for MeshSizeDivider")]
        public int MeshSizeDivider { get; set; }

        [Description("This is a placeholder description for InitialMeshSizeExponent")]
        public int InitialMeshSizeExponent { get; set; }

        [Description("This is a placeholder description for MeshSizeExponentIncrement")]
        public int MeshSizeExponentIncrement { get; set; }

        [Description("This is a placeholder description for NumberOfStepReduction")]
        public int NumberOfStepReduction { get; set; }
    
        /// <summary>
        /// These defaults hold until a caller sets the properties, so a fresh instance writes
        /// "MeshSizeDivider = 2;" and "NumberOfStepReduction = 4;".
        /// </summary>
        public GPSHookeJeeves()
        {
            MeshSizeDivider = 2;
            InitialMeshSizeExponent = 0;
            MeshSizeExponentIncrement = 1;
            NumberOfStepReduction = 4;
        }

        /// <summary>
        /// Appends only and never clears the builder, so callers can write other sections before or
        /// after this block.
        /// </summary>
        public void WriteAlgorithm(StringBuilder b)
        {
            b.AppendLine("Algorithm{");
            b.AppendLine("Main = " + AlgorithmName + ";");
            b.AppendLine(string.Format("MeshSizeDivider = {0};", MeshSizeDivider));
            b.AppendLine(string.Format("InitialMeshSizeExponent = {0};", InitialMeshSizeExponent));
            b.AppendLine(string.Format("MeshSizeExponentIncrement = {0};", MeshSizeExponentIncrement));
            b.AppendLine(string.Format("NumberOfStepReduction = {0};", NumberOfStepReduction));
            // The explicit "\r\n" plus AppendLine's own newline leaves a blank line after the
            // closing brace.
            b.AppendLine("}\r\n");
        }
    }
}
