/*
 * Declares the progress-callback signatures and the private category selector for the data-quality
 * report library, which extends the Word report base.
 */
using TorroTec;
using TorroTec.DataManipulation;
using TorroTec.TorroTec_Resources;
using static CALNEVIO.Summary_TAT_Report.CriticalResistanceOrganismCategory;
using CALNEVIO;
using static CALNEVIO.THOR_Report.YLabelRow;
using AMRIE.Library;
using CALNEVIO.BL.Reports;
using TorroTec.Reports;

namespace CALNEVIO
{
    internal partial class EPI_DQ_ReportLibrary : WordReportLibrary
    {
        /// <summary>
        /// The row count is a long, so counts above the int range can still be reported.
        /// </summary>
        public delegate void ReportProgressEventHandler(bool analyzingData, string progressMessage, long rowCount);

        public delegate void ReportSummaryProgressMessageEventHandler(string progressMessage);

        /// <summary>
        /// Private, so the category choice stays inside this library.
        /// </summary>
        private enum GPL_Modes
        {
            Resistant,
            Intermediate,
            NonSusceptible
        }
    }
}
