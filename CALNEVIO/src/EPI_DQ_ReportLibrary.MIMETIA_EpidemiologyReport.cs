/*
 * The saved analysis report that the MIMETIA (Papua New Guinea) epidemiology report runs, in the
 * standard reports folder, and the two contamination items of its quality assurance section. Like
 * the other charts and tables of that section ("[Adult blood culture volume chart]"), they are
 * bracketed placeholders that the draft leaves to be completed by hand.
 */
using DocumentFormat.OpenXml.Packaging;

namespace CALNEVIO
{
    internal partial class EPI_DQ_ReportLibrary : WordReportLibrary
    {
        public partial class MIMETIA_EpidemiologyReport
        {
            public static string ReportFileName { get; private set; } = "7. MIMETIA epidemiology report (Word).rpt";

            private static void AddOverallContaminationRateChart(WordprocessingDocument wordDoc)
            {
                AddParagraph(wordDoc, "[Overall blood culture contamination rate chart]", "Normal", true);
            }

            private static void AddContaminationByWardTable(WordprocessingDocument wordDoc)
            {
                AddParagraph(wordDoc, "[Table for blood culture contamination rate by ward]", "Normal", true);
            }
        }
    }
}
