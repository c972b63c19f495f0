/*
 * The pieces of the SaTScan routines that their files call and that no file held: the isolate
 * counts per location code and day of the prospective run, the thresholds a signal must pass and
 * the cluster locations SaTScan reports.
 */
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;

namespace CALNEVIO
{
    internal static partial class modSatScanRoutines
    {
        // SaTScan: the row (1-based) of each location/organism code, and its isolate count per day
        internal static Dictionary<string, int> s_saTScanCodesDictionary = new Dictionary<string, int>();
        internal static int[,] s_saTScanNumIsolatesByCodeByDay = new int[1, 1];

        /// <summary>A retrospective signal is kept when its p-value is at most the run's threshold.</summary>
        private static bool IsRetrospectiveSignalCompliantWithThreshold(double thePValue)
        {
            return thePValue <= Globals.s_analysisClusterDetectionOptions.ThresholdPvalue;
        }

        /// <summary>A prospective signal is kept when its recurrence interval is at least the run's threshold.</summary>
        private static bool IsProspectiveSignalCompliantWithThreshold(double theRecurrenceInterval)
        {
            return theRecurrenceInterval >= Globals.s_analysisClusterDetectionOptions.ThresholdRecurrenceInterval;
        }

        /// <summary>
        /// The locations of the clusters SaTScan found, from its location file (.gis.txt) in the
        /// temporary files folder: one entry per line after the header (columns found by name,
        /// separated by runs of spaces), from index 1. No file (no cluster) leaves only slot 0.
        /// </summary>
        private static void RetrieveSaTScanGISLocations(ref SaTScanSignal[] theSaTScanLocations)
        {
            var locations = new List<SaTScanSignal> { new SaTScanSignal() };
            string gisFile = Globals.TemporaryFilesPath + Globals.TempFileSaTScanGisFile;
            if (File.Exists(gisFile))
            {
                var culture = CultureInfo.CreateSpecificCulture("en-US");
                var headers = new Dictionary<string, int>();
                foreach (string line in File.ReadLines(gisFile))
                {
                    var values = new List<string> { string.Empty };
                    values.AddRange(line.Split(' ').Where(value => !string.IsNullOrWhiteSpace(value)));
                    if (headers.Count == 0)
                    {
                        for (int i = 1; i < values.Count; i++) headers[values[i]] = i;
                        continue;
                    }
                    string Value(string name) => headers.TryGetValue(name, out int index) && index < values.Count ? values[index] : string.Empty;
                    int.TryParse(Value("CLUSTER"), NumberStyles.Integer, culture, out int clusterNumber);
                    int.TryParse(Value("LOC_OBS"), NumberStyles.Integer, culture, out int observed);
                    float.TryParse(Value("LOC_EXP"), NumberStyles.Any, culture, out float expected);
                    double.TryParse(Value("RECURR_INT"), NumberStyles.Any, culture, out double recurrence);
                    double.TryParse(Value("P_VALUE"), NumberStyles.Any, culture, out double pValue);
                    locations.Add(new SaTScanSignal { Location = Value("LOC_ID"), ClusterNum = clusterNumber, ObservedCasesLocation = observed, ExpectedCasesLocation = expected, RecurrenceInterval = recurrence, pvalue = pValue });
                }
            }
            theSaTScanLocations = locations.ToArray();
        }
    }
}
