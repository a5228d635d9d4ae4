/*
 * Maps each AlgorithmType value to a new writer object for it, so a caller can choose an algorithm
 * by enum and then fill in its settings. Each call returns a fresh instance with default property
 * values, and a value with no case throws NotImplementedException.
 */
using System;
using TasGenOpt.GenCommandFile.Algorithms;
using TasGenOpt.GenCommandFile.Algorithms.PS;
using TasGenOpt.GenConfigFile.Algorithms;

namespace TasGenOpt.GenConfigFile
{
    public static class AlgorithmTypeExtensions
    {
        /// <summary>
        /// Extension method called as type.GetAlgorithmInstance(); the properties of the returned
        /// object start at their defaults, for example 0 or false, until the caller sets them.
        /// </summary>
        public static IAlgorithm GetAlgorithmInstance(this AlgorithmType t)
        {
            switch (t)
            {
                case AlgorithmType.GPSHookeJeeves:
                    return new GPSHookeJeeves();
                case AlgorithmType.MultiStartGPS:
                    return new MultiStartGPS();
                case AlgorithmType.DiscreteArmijoGradient:
                    return new DiscreteArmijoGradient();
                case AlgorithmType.ParticleSwarmIntertia:
                    return new ParticleStormIntertia();
                case AlgorithmType.ParticleSwarmConstriction:
                    return new ParticleStormConstriction();
                case AlgorithmType.ParticleSwarmMesh:
                    return new ParticleStormMesh();
                case AlgorithmType.HybridGeneralizedPSPO:
                    return new HybridGeneralizedPSPO();
                case AlgorithmType.NelderMeadONeill:
                    return new NelderMeadONeillcs();
                case AlgorithmType.GoldenSection:
                    return new GoldenSection();
                case AlgorithmType.FibonacciDivision:
                    return new FibonacciDivision();
                case AlgorithmType.Parametric:
                    return new Parametric();
                case AlgorithmType.Mesh:
                    return new Mesh();
                // Any value not listed above ends here, including an integer cast to AlgorithmType
                // that matches no member.
                default:
                    throw new NotImplementedException();
            }
        }

    }
}
