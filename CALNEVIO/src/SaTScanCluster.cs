/*
 * One cluster read from SaTScan's results, with the isolates and organisms it covers.
 */
using System;

namespace CALNEVIO
{
    /// <summary>
    /// Being a struct, an instance is copied on assignment, so changing a field on a copy, such as
    /// one read from a list, leaves the stored value as it was.
    /// </summary>
    internal struct SaTScanCluster
    {
        public int ClusterNum;
        public string FirstClusterCode;
        public string AllClusterCodes;
        public int NumberOfLocations;
        public double CoordinatesX;
        public double CoordinatesY;
        public double Radius;
        /// <summary>
        /// In a default instance both dates are DateTime.MinValue and every string field is null.
        /// </summary>
        public DateTime TimeFrameStart;
        public DateTime TimeFrameEnd;
        public string TimeFrameTotal;
        public int ObservedCasesCluster;
        public float ExpectedCasesCluster;
        public float ObservedOverExpectedCluster;
        public float LogLikelihoodRatio;
        public float TestStatistics;
        public double pvalue;
        public double RecurrenceInterval;
        public string GiniCluster;
        public string Organisms;
        public string Isolates;
        public string MacroName;
        public string ReportName;
    }
}
