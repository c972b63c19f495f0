/*
 * The pieces of the SaTScan routines that their files call and that no file held: the isolate
 * counts per location code and day of the prospective run, and the thresholds a signal must pass.
 */
using System.Collections.Generic;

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
    }
}
