/*
 * Kinds of cluster analysis (SaTScan's analysis types).
 */
namespace CALNEVIO
{
    public enum ClusterAnalysisType
    {
        Retrospective,
        Prospective,
        SimulatedProspective,
        PurelySpatial,
    }
}
