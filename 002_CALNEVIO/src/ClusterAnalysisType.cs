/*
 * Kinds of cluster analysis (SaTScan's analysis types).
 */
namespace CALNEVIO
{
    internal enum ClusterAnalysisType
    {
        Retrospective,
        Prospective,
        SimulatedProspective,
        PurelySpatial,
    }
}
