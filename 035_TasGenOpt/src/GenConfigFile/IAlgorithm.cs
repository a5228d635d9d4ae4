/*
 * Defines an algorithm that has a name and a type, and appends its settings to a caller-supplied
 * StringBuilder.
 */
using System.Text;

namespace TasGenOpt.GenConfigFile
{
    #region Interface
    public interface IAlgorithm
    {
        string AlgorithmName { get; }
        void WriteAlgorithm(StringBuilder b);
        AlgorithmType AlgorithmType { get; }
    }
    #endregion
}
