/*
 * The events by which the analysis tells its screen (or the command-line run) how far it is:
 * progress text with a count, the name of the macro being run, the date SaTScan has reached and
 * the final count.
 */
using System;

namespace CALNEVIO
{
    internal static partial class modAnalysisRoutines
    {
        public static event ReportProgressEventHandler ReportProgress;
        public static event ReportCompletionEventHandler ReportCompletion;
        public static event ReportSaTScanProgressEventHandler ReportSaTScanProgress;
        public static event ReportSummaryProgressMessageEventHandler ReportSummaryProgressMessage;

        /// <summary>Progress of the cluster detection, reported like the analysis progress.</summary>
        internal static void SaTScanReportProgress(bool analyzingData, string progressMessage, long progressCount)
        {
            ReportProgress?.Invoke(analyzingData, progressMessage, progressCount);
        }

        /// <summary>The end date of the SaTScan run that has just been made.</summary>
        internal static void PrintSaTScanUpdate(DateTime saTScanEndDate)
        {
            ReportSaTScanProgress?.Invoke(saTScanEndDate);
        }
    }
}
