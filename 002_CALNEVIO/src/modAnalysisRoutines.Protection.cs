/*
 * The ENCRYPT command-line job: a protected copy of a data file, made with the protection
 * settings of the laboratory (encrypted, deleted and shifted fields), as the data filter makes a
 * copy: an isolate listing of every record written to a new CALNEVIO SQLite file.
 */
using TorroTec;

namespace CALNEVIO
{
    internal static partial class modAnalysisRoutines
    {
        internal static void ProtectDataFileWithUserSettings(string theInputFilePath, string theInputFileName, string theOutputFilePath, string theOutputFileName)
        {
            Globals.s_analysisOptions.EncryptPatientInfo = true;
            QuickAnalysisFiltering.FilterDataFiles(new[] { null, new FileNameInfo(theInputFileName, theInputFilePath) }, theOutputFilePath, theOutputFileName);
        }
    }
}
