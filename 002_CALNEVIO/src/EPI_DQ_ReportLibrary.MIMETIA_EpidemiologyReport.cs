/*
 * The saved analysis report that the MIMETIA (Papua New Guinea) epidemiology report runs, in the
 * standard reports folder.
 */
namespace CALNEVIO
{
    internal partial class EPI_DQ_ReportLibrary : WordReportLibrary
    {
        public partial class MIMETIA_EpidemiologyReport
        {
            public static string ReportFileName { get; private set; } = "MIMETIA epidemiology report (Word).rpt";
        }
    }
}
