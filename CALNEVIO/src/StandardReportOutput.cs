/*
 * The screen of a standard (special) report of the quick analysis, such as the EARS-Net report
 * that modScanData.ScanEARS_NetDataFile fills; the report type names the report and its window.
 */
using System.Windows.Forms;

namespace CALNEVIO
{
    internal class StandardReportOutput : Form
    {
        internal static class SpecialReportTypes
        {
            internal class SpecialReportType
            {
                internal string ReportName { get; }
                internal int ReportNumber { get; }

                internal SpecialReportType(string reportName, int reportNumber)
                {
                    ReportName = reportName;
                    ReportNumber = reportNumber;
                }
            }

            internal static SpecialReportType EARSNet { get; } = new SpecialReportType("EARS-Net", 1);
        }

        internal SpecialReportTypes.SpecialReportType ReportType { get; }

        internal StandardReportOutput(SpecialReportTypes.SpecialReportType reportType)
        {
            ReportType = reportType;
            Text = reportType.ReportName;
        }
    }
}
