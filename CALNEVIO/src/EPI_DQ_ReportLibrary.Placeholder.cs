/*
 * The placeholder database that the standard Word report analyses write as scratch output
 * ("{SessionKey}_Placeholder.sqlite", see MacroProcessReport).
 */
namespace CALNEVIO
{
    internal partial class EPI_DQ_ReportLibrary : WordReportLibrary
    {
        protected partial class AnalysisOutputFiles
        {
            public partial class Tables
            {
                public static SessionFile Placeholder { get; private set; } = new SessionFile("Placeholder.sqlite");
            }
        }
    }
}
