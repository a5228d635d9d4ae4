/*
 * Names the optimization algorithms a configuration can choose; each IAlgorithm reports one
 * through its AlgorithmType property.
 */
namespace TasGenOpt.GenConfigFile
{
    public enum AlgorithmType
    {
        /// <summary>
        /// The members have no explicit values, so GPSHookeJeeves is zero and therefore the
        /// default.
        /// </summary>
        GPSHookeJeeves,
        MultiStartGPS,
        DiscreteArmijoGradient,
        ParticleSwarmIntertia,
        ParticleSwarmConstriction,
        ParticleSwarmMesh,
        HybridGeneralizedPSPO,
        NelderMeadONeill,
        GoldenSection,
        FibonacciDivision,
        Parametric,
        Mesh
    }
}
