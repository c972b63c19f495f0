/*
 * A quick analysis standard report: the report file chosen on the quick analysis screen is run
 * over the screen's data files and output choice, as the user-defined reports are run.
 */
using TorroTec;

namespace CALNEVIO
{
    internal static partial class modAnalysisRoutines
    {
        public partial class QuickAnalysis
        {
            /// <summary>
            /// Runs the report theReportFilePath + theReportFileName with the quick analysis files,
            /// criteria and output; the antibiogram limits go to the report's macros.
            /// </summary>
            public static void QuickAnalysisReport(ref OutputModes theReportOutputChoice, ref AnalysisExportFiles theOutputFileInfo, ref int theRowHeight, ref FileNameInfo[] theQuickAnalysisFiles,
                ref Criteria[] theQuickAnalysisCriteria, ref string theReportFilePath, ref string theReportFileName, int antibiogramMinimumNumberOfIsolates, int antibiogramMinimumPercentageOfIsolates, bool antibiogramUseNonResistantStatistics)
            {
                string callingRoutine = "QUICK_ANALYSIS";
                ReportComponent[] subReportComponents = new ReportComponent[1];
                bool[] subReportComponentsFound = new bool[1];
                bool ifRunReport = true;
                bool ifInitializeCheckSameDataset = false;
                MacroAnalyses.ReadRunReport(ref callingRoutine, ref theReportFilePath, theReportFileName, ref subReportComponents, ref subReportComponentsFound, ref theQuickAnalysisFiles,
                    ref theQuickAnalysisCriteria, ref theReportOutputChoice, ref theOutputFileInfo, ref ifRunReport, ref ifInitializeCheckSameDataset, ref theRowHeight,
                    antibiogramMinimumNumberOfIsolates: antibiogramMinimumNumberOfIsolates, antibiogramMinimumPercentageOfIsolates: antibiogramMinimumPercentageOfIsolates,
                    antibiogramUseNonResistantStatistics: antibiogramUseNonResistantStatistics);
            }
        }
    }
}
