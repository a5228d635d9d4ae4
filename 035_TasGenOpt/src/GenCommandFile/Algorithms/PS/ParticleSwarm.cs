/*
 * Holds the settings shared by the swarm-based algorithm writers and prints them as key = value;
 * lines. It writes no header or closing brace of its own. Subclasses call WriteContent between
 * their Main line and their own keys, and the output only forms a valid block inside that frame.
 */
using System.CodeDom.Compiler;
using System.Text;
using TasGenOpt.GenConfigFile;

namespace TasGenOpt.GenCommandFile.Algorithms.PS
{
    public abstract class ParticleSwarm
    {
        /// <summary>
        /// string.Format writes the enum value by its member name, so renaming a member changes the
        /// text the optimiser reads.
        /// </summary>
        public NeighborhoodTopology NeighborhoodTopology { get; set; }
        public int NeighborhoodSize { get; set; }
        public int NumberOfParticle { get; set; }
        public int NumberOfGeneration { get; set; }
        public int Seed { get; set; }
        public double CognitiveAcceleration { get; set; }
        public double SocialAcceleration { get; set; }
        public double MaxVelocityGainContinuous { get; set; }
        /// <summary>
        /// The four doubles go through FormatStrings, so 1.5 prints as 1.5 on any machine culture,
        /// never as 1,5.
        /// </summary>
        public double MaxVelocityDiscrete { get; set; }

        /// <summary>
        /// Protected, so only subclasses call it; the order of lines here is the order they appear
        /// in the file.
        /// </summary>
        protected void WriteContent(StringBuilder b)
        {
            b.AppendLine(string.Format("NeighborhoodTopology = {0};", NeighborhoodTopology));
            b.AppendLine(string.Format("NeighborhoodSize = {0};", NeighborhoodSize));
            b.AppendLine(string.Format("NumberOfParticle = {0};", NumberOfParticle));
            b.AppendLine(string.Format("NumberOfGeneration = {0};", NumberOfGeneration));
            b.AppendLine(string.Format("Seed = {0};", Seed));
            b.AppendLine("CognitiveAcceleration = " + CognitiveAcceleration.ToString(FormatStrings.DoubleFixedPoint, FormatStrings.NumFormInfo) + ";");
            b.AppendLine("SocialAcceleration = " + SocialAcceleration.ToString(FormatStrings.DoubleFixedPoint, FormatStrings.NumFormInfo) + ";");
            b.AppendLine("MaxVelocityGainContinuous = " + MaxVelocityGainContinuous.ToString(FormatStrings.DoubleFixedPoint, FormatStrings.NumFormInfo) + ";");
            b.AppendLine("MaxVelocityDiscrete = " + MaxVelocityDiscrete.ToString(FormatStrings.DoubleFixedPoint, FormatStrings.NumFormInfo) + ";");

        }

    }
}
