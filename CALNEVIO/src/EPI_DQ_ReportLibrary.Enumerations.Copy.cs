/*
 * Declares a three-member enumeration and two callback delegate signatures, one taking a flag,
 * message and row count, the other only a message.
 */
using System.Windows.Forms;
using TorroTec;
using TorroTec.DataManipulation;

namespace CALNEVIO
{
    partial class EPI_DQ_ReportLibrary : WordReportLibrary
    {
        #region Enumerations
        enum GPL_Modes
        {
            Resistant, Intermediate, NonSusceptible
        }
		public delegate void ReportProgressEventHandler(bool analyzingData, string progressMessage, long rowCount);
            public delegate void ReportSummaryProgressMessageEventHandler(string progressMessage);
        #endregion
    }
}
