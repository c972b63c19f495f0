/*
 * What the output to a file needs to know of the analysis: its name (the worksheet caption and
 * the base name of a table) and whether charts go with it. The data-found flags start false and
 * are set from the disk and MIC columns that hold data (the %RIS zone and MIC columns are exported
 * by them).
 */
using TorroTec;

namespace CALNEVIO
{
    internal static partial class modAnalysisRoutines
    {
        internal static string GetAnalysisInfo(ref int theAnalysisPart, ref DataField[] theDatabaseFields, ref bool[] theColumnHasData, ref bool diskDataFound, ref bool micDataFound,
            ref bool micHalfDilutionsFound, ref bool makeCharts)
        {
            diskDataFound = false;
            micDataFound = false;
            micHalfDilutionsFound = false;
            modDatabaseTools.LookForDiskMicData(ref theDatabaseFields, ref theColumnHasData, ref diskDataFound, ref micDataFound, ref micHalfDilutionsFound);
            makeCharts = Globals.Analysis.Study == AnalysisStudyTypes.RIS || Globals.Analysis.Study == AnalysisStudyTypes.MRIS
                || Globals.Analysis.Study == AnalysisStudyTypes.ScatterplotSameTestMethod || Globals.Analysis.Study == AnalysisStudyTypes.ScatterplotDifferentTestMethod;
            return GetAnalysisDescription(false);
        }
    }
}
