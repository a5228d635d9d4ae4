/*
 * Lists the neighborhood topologies a particle swarm algorithm can select, numbered from zero.
 */
namespace TasGenOpt.GenCommandFile.Algorithms.PS
{
    public enum NeighborhoodTopology
    {
        gbest = 0,
        lbest = 1,
        vonNeumann = 2
    }
}
