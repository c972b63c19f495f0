/*
 * Starts a plain-text line listing of the given data files: it validates each file, writes the
 * listing options into the shared analysis globals, names the single export file and calls
 * BeginAnalysis, which reads everything from those globals. Globals set here stay set after the
 * call returns.
 */
using System.IO;
using Microsoft.VisualBasic;
using TorroTec;

namespace CALNEVIO
{
    public class TextExport
    {
        public static void RunExport(FileNameInfo[] datafiles, string outputFilePath, string outputFileName, bool encryptPatientInformation, bool horizontalAntimicrobialResults, bool useTestInterpretations, bool enforceCodeLists)
        {
            var m_dataFileNum = new string[Information.UBound(datafiles) + 1];     // this dimension will not be used in this sub

            // make sure to make a valid data file names
            for (int i = 1; i <= Information.UBound(datafiles); i++)
            {
                FileNameInfo dFile = datafiles[i];
                modDatabaseTools.CheckValidDataFile(dFile.FilePath, dFile.FileName, ref m_dataFileNum[i]);
            }

            Globals.Analysis.Study = AnalysisStudyTypes.IsolateListing;
            Globals.Analysis.LineListingAndSummary = false;

            Globals.Analysis.OutputMode = OutputModes.File;

            Globals.Analysis.ListingSummaryColumnVariable = 1;
            Globals.Analysis.ProfileSummaryColumnVariable = 1;

            Globals.s_analysisOptions.EncryptPatientInfo = encryptPatientInformation;
            Globals.s_analysisOptions.HorizontalAntimicrobialResults = horizontalAntimicrobialResults;
            Globals.s_analysisOptions.LineListTestInterpretations = useTestInterpretations;

            // If the organism list holds only slot 0 or its first entry has no code, it is
            // replaced by a single entry "ALL" at index 1.
            if (Information.UBound(Globals.s_analysisOrganisms) == 0 || string.IsNullOrEmpty(Globals.s_analysisOrganisms[1].Code))
            {
                Globals.s_analysisOrganisms = new Organism[2];
                Globals.s_analysisOrganisms[1].Code = "ALL";
            }

            Globals.s_analysisFiles = new FileNameInfo[Information.UBound(datafiles) + 1];
            for (int file = 1, loopTo1 = Information.UBound(Globals.s_analysisFiles); file <= loopTo1; file++)
                Globals.s_analysisFiles[file] = datafiles[file];

            Globals.s_analysisExportFiles.OutputFileFormat = DataFileFormats.Text;
            Globals.s_analysisExportFiles.NumExportFiles = 1;
            // The output location is given as a separate path and file name, stored as passed
            // without checks.
            Globals.s_analysisExportFiles.FirstExportFilePath = outputFilePath;
            Globals.s_analysisExportFiles.FirstExportFileName = outputFileName;

            int currentCalcSetPositionNum = 0;
            bool updateRank = false, updateAMR_Rates = false, updateR_R_Rates = false, updateProfiles = false, writeCALNEVIOLog = false, writeGISStats = false;
            // enforceCodeLists goes through as a named argument; the by-reference flags start
            // false and the counter at zero, and are not read afterwards.
            modAnalysisRoutines.BeginAnalysis(ref currentCalcSetPositionNum, ref updateRank, ref updateAMR_Rates, ref updateR_R_Rates, ref updateProfiles, ref writeCALNEVIOLog, ref writeGISStats, enforceCodeLists: enforceCodeLists);
        }
    }
}
