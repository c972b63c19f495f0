/*
 * The two files of the WHO GLASS export (GLASS.Output.RunExport) that a report has written into
 * the temporary files folder: the RIS file and the sample file.
 */
namespace CALNEVIO
{
    public partial class WordReportLibrary
    {
        public class GLASS_AnalysisOutputFiles
        {
            public static SessionFile RIS { get; private set; } = new SessionFile("GLASS RIS.txt");
            public static SessionFile Samples { get; private set; } = new SessionFile("GLASS Samples.txt");
        }
    }
}
