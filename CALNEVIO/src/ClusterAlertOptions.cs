/*
 * Settings of cluster detection: the method and kind of analysis, the dates, the thresholds and the
 * SaTScan geography files.
 */
using System;

namespace CALNEVIO
{
    /// <summary>
    /// A value type with no logic of its own: assigning or passing it copies every field, so
    /// changing a copy leaves the original as it was.
    /// </summary>
    internal struct ClusterAlertOptions
    {
        /// <summary>
        /// A struct created without setting this gets SpaceTimePermutation, the zero value;
        /// AnalysisType likewise starts as Retrospective.
        /// </summary>
        public ClusterAnalysisMethod AnalysisMethod;
        public ClusterAnalysisType AnalysisType;
        public string AnalysisTimeUnit;
        public bool IncludePurelyTemporal;

        /// <summary>
        /// The date types are plain ints, and the struct itself gives their values no meaning.
        /// </summary>
        public int StartDateType;
        public DateTime StartDate;
        public int EndDateType;
        public DateTime EndDate;
        public int NumberOfBaselineDays;
        public int MaxClusterLength;

        public int NumMonteCarloSimulations;
        public int MinimumNumberOfCases;
        public decimal MaxSpatialSizeInPopulationAtRisk;
        public int SpaceNeighborDistance;
        public float ThresholdPvalue;
        public double ThresholdRecurrenceInterval;
        public float ThresholdTestStatistic;
        public float ThresholdStandardDeviations;

        /// <summary>
        /// Each geography file has an int type, a folder path and a file name, kept in separate
        /// fields; all three groups follow this pattern.
        /// </summary>
        public int GeoFileType;
        public string GeoFileLatitudeLongitudeFilePath;
        public string GeoFileLatitudeLongitudeFileName;
        public int GeoFileNeighborsType;
        public string GeoFileNeighborsFilePath;
        public string GeoFileNeighborsFileName;
        public int GeoFileMetaLocationsType;
        public string GeoFileMetaLocationsFilePath;
        public string GeoFileMetaLocationsFileName;

        public string RenamedUnitsFile;
        public string ClusterInputDatabase;
        public string ClusterOutputFile;
        public string ClusterOutputType;
    }
}
