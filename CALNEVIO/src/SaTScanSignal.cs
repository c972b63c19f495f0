/*
 * One location of a SaTScan cluster.
 */
namespace CALNEVIO
{
    /// <summary>
    /// A value type with the same ClusterNum field as SaTScanCluster, and it is copied on
    /// assignment.
    /// </summary>
    internal struct SaTScanSignal
    {
        public int ClusterNum;
        public string Location;
        public int ObservedCasesLocation;
        public float ExpectedCasesLocation;
        public double RecurrenceInterval;
        public double pvalue;
    }
}
